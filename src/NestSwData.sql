-- Schema of NestSwData.db. The build creates an empty database from it beside the program.
-- InsertInTable fills the columns after the first in table order.
CREATE TABLE tblMakroKette (ID INTEGER PRIMARY KEY, MakroKetteName TEXT, MakroKetteText TEXT, SldPrt TEXT, SldAsm TEXT, SldDrw TEXT, Bereich TEXT, Nutzung INTEGER);
CREATE TABLE tblMakroKetteCommand (ID INTEGER PRIMARY KEY, MakroKetteName TEXT, CommandName TEXT, MacCom TEXT, Sort INTEGER);
CREATE TABLE tblMakroKetteCommandEnum (ID INTEGER PRIMARY KEY, MaccComm TEXT, Enum TEXT, EnumWert TEXT, EnumBool TEXT);
CREATE TABLE tblNutzung (ID INTEGER PRIMARY KEY, BenutzerName TEXT, MakroKetteName TEXT, Datum TEXT, CommandName TEXT);
