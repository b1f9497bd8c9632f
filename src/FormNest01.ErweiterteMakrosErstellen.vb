Imports System.Data.SQLite
Imports VB = Microsoft.VisualBasic

Partial Public Class FormNest01
    Inherits Form

    ''' <summary>
    ''' Replaces the whole macro set with a fixed list of built-in macros. Each macro is made by one
    ''' MakroKetteSave call, followed by one or more BefehlInsert calls that add commands to it. A
    ''' command's entries come from FunArrEnumWert for a command key and may be edited in place
    ''' before the insert. Edits stay in ArrEnumPub until it is reloaded, so the order of the blocks
    ''' matters: moving or removing a block can change what a later macro stores.
    ''' </summary>
    Public Sub ErweiterteMakrosErstellen()
        ' The confirmation, the table clearing and every insert share this one Try. The first
        ' exception anywhere skips all blocks after it and goes straight to the Catch.
        Try
            ' Answering No returns before anything is deleted, so the stored macros stay
            ' untouched.
            If MsgBox("Alle vorhandene Makros löschen und Grundmakros erstellen?", vbYesNo) = vbNo Then Return
            ' The wait cursor is set only after the user has confirmed, so answering No never
            ' leaves it showing.
            Cursor = Cursors.WaitCursor


            ' These are declared as Array, so indexing them below is late-bound and needs Option
            ' Strict Off.
            Dim ArrEnumPub As Array
            Dim ArrEnumWertPub As Array
            Dim ArrTypPub As Array

            '------------------------Löschen der gesamten Tabelle--------------------------------
            DeleteFromTable("tblMakroKetteCommandEnum", "-x-", "-x-", ConnString)
            ' All three tables are emptied before any macro is written, so every run rebuilds the
            ' full set from nothing. If a later step throws, the tables stay emptied and hold only
            ' the macros written up to that point.
            DeleteFromTable("tblMakroKetteCommand", "-x-", "-x-", ConnString)
            ' Each table is cleared by its own call with the same "-x-" arguments and ConnString.
            ' The chain table comes last, after both command tables.
            DeleteFromTable("tblMakroKette", "-x-", "-x-", ConnString)

            '------------------------Anmkerungen bearbeiten ------------------------------------------------

            ArrEnumPub = FunArrEnumWert("Anmerkungen bearbeiten", 0, "ArrEnum")
            ' Each block loads three parallel arrays for the same command key. Only ArrEnumPub is
            ' edited in this method, and the other two are passed on as loaded. Each ArrEnumPub
            ' entry has the form "Name÷Value÷ Text", split on ÷.
            ArrEnumWertPub = FunArrEnumWert("Anmerkungen bearbeiten", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Anmerkungen bearbeiten", 0, "ArrTyp")

            ' The first macro stores the annotation command exactly as loaded, before the loop
            ' below edits entries 1 to 19.
            MakroKetteSave(0, "Anmerkungen löschen - Ungebundene", "No", "No", "Yes", "Blatt", "0")
            ' Commands are inserted under MakroKetteNamePub, not under the macro name literal.
            ' Each insert follows the MakroKetteSave of the macro it belongs to.
            BefehlInsert(MakroKetteNamePub, "Anmerkungen bearbeiten", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' ArrString holds the pieces of one entry split on ÷. It is used only in the
            ' hole-colour loop further down.
            Dim ArrString() As String

            ' Entries 1 to 19 get "Ungebundene" replaced by "False", and entry 0 is left as
            ' loaded. The array must have at least 20 entries. Replace is case-sensitive here, so
            ' only that exact spelling changes.
            For index = 1 To 19
                ' Example: an entry "X÷Ungebundene÷ ." becomes "X÷False÷ .". The edit stays in
                ' ArrEnumPub because the array is not reloaded before the next insert.
                ArrEnumPub(index) = Replace(ArrEnumPub(index), "Ungebundene", "False")
            Next
            ' After the loop, entries 13 and 15 are switched back to True. The second macro
            ' therefore differs from the first only in these two entries and in the replaced ones.
            ' If an entry held no "False", this line leaves it unchanged.
            ArrEnumPub(13) = Replace(ArrEnumPub(13), "False", "True")
            ArrEnumPub(15) = Replace(ArrEnumPub(15), "False", "True")

            ' This second annotation macro is saved only after the edits above, so it takes the
            ' changed entries while the first macro keeps the loaded ones.
            MakroKetteSave(0, "Anmerkungen löschen - Mittelkreuze und Mittellinie - Alle", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Anmerkungen bearbeiten", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Tangentiale Kante einstellen ------------------------------------------------

            ArrEnumPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrTyp")

            ' This is a single macro with one command that uses the loaded entries unchanged.
            MakroKetteSave(0, "Tangentiele Kante", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Tangentiale Kante", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Genauigkeit------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Genauigkeit", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Genauigkeit", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Genauigkeit", 0, "ArrTyp")

            ' This first precision macro stores the loaded entries, and the next one edits the
            ' same array in place.
            MakroKetteSave(0, "Bemassung Genauigkeit - 2-4-3-6", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Genauigkeit", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' The array is not reloaded, so only entries 1 and 2 differ from the first precision
            ' macro.
            ArrEnumPub(1) = "Primary÷0÷ ."
            ArrEnumPub(2) = "Dual÷2÷ ."

            ' It is saved after entries 1 and 2 are changed, so only this macro carries Primary 0
            ' and Dual 2.
            MakroKetteSave(0, "Bemassung Genauigkeit - 0-2-3-6", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Genauigkeit", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Pfeilseite------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrTyp")

            MakroKetteSave(0, "Bemassung Pfeilseite", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Pfeilseite", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Pfeile Typ------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Pfeile Typ", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Pfeile Typ", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Pfeile Typ", 0, "ArrTyp")

            MakroKetteSave(0, "Bemassung Pfeile Typ", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Pfeile Typ", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Text------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Text", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Text", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Text", 0, "ArrTyp")

            ' Bemassung Text, Bemassung Text zentrieren and every tolerance macro pass "Selected"
            ' as the sixth argument, where the macros above pass "Blatt".
            MakroKetteSave(0, "Bemassung Text", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Text", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Text zentrieren------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrTyp")

            MakroKetteSave(0, "Bemassung Text zentrieren", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Text zentrieren", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bemassung Toleranz------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrTyp")

            ' The tolerance block builds three macros from one load. Keine stores the entries as
            ' loaded, and the two variants after it edit the array further without reloading.
            MakroKetteSave(0, "Bemassung Toleranz - Keine", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Toleranz", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' The arrays are reused from "Keine", so entry 0 is the only change here.
            ArrEnumPub(0) = "Toleranz Typ÷4÷ ."
            MakroKetteSave(0, "Bemassung Toleranz ±1", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Toleranz", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' Entry 0 is overwritten again, and entries 3 and 4 get the limits. Example: entry 3
            ' becomes "Min Wert÷0.5÷ ." and entry 4 becomes "Max Wert÷0.8÷ .".
            ArrEnumPub(0) = "Toleranz Typ÷2÷ ."
            ArrEnumPub(3) = "Min Wert÷0.5÷ ."
            ArrEnumPub(4) = "Max Wert÷0.8÷ ."
            ' Entries 1 and 2 are still as loaded here, since only entries 0, 3 and 4 were written
            ' in this block.
            MakroKetteSave(0, "Bemassung Toleranz -0.5 +0.8", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Toleranz", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' ------------ Bohrung -H7 ------------
            ArrEnumPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnum")
            ' The reload discards the limits written into entries 3 and 4, so the H7 macro starts
            ' from the loaded values apart from entries 0 and 1.
            ArrEnumWertPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrTyp")
            ' Both fit macros use the same type value 7 in entry 0. They differ only in where the
            ' fit goes: entry 1 here, and entry 2 for the shaft.
            ArrEnumPub(0) = "Toleranz Typ÷7÷ ."
            ArrEnumPub(1) = "Bohrung÷H7÷ ."
            MakroKetteSave(0, "Bemassung Toleranz Bohrung H7", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Toleranz", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' ------------ Welle -h7 ------------
            ArrEnumPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnum")
            ' Reloading again puts entry 1 back to its loaded value, so the h7 macro does not also
            ' carry the H7 fit.
            ArrEnumWertPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Toleranz", 0, "ArrTyp")
            ArrEnumPub(0) = "Toleranz Typ÷7÷ ."
            ArrEnumPub(2) = "Welle÷h7÷ ."
            MakroKetteSave(0, "Bemassung Toleranz Welle h7", "No", "No", "Yes", "Selected", "0")
            BefehlInsert(MakroKetteNamePub, "Bemassung Toleranz", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Zeichnung meine Einstellungen------------------------------------------------
            MakroKetteSave(0, "Zeichnung meine Einstellungen", "No", "No", "Yes", "Blatt", "0")

            'Tangentiale Kante
            ArrEnumPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrEnum")
            ' The four inserts from here to the Zeichnung Struktur insert all go into the one
            ' macro saved just above, because no MakroKetteSave comes between them. Each of these
            ' command keys also has a macro of its own elsewhere in this method.
            ArrEnumWertPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Tangentiale Kante", 0, "ArrTyp")
            BefehlInsert(MakroKetteNamePub, "Tangentiale Kante", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            'Bemassung Pfeilseite
            ArrEnumPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Pfeilseite", 0, "ArrTyp")
            BefehlInsert(MakroKetteNamePub, "Bemassung Pfeilseite", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            'Bemassung Text zentrieren
            ArrEnumPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bemassung Text zentrieren", 0, "ArrTyp")
            BefehlInsert(MakroKetteNamePub, "Bemassung Text zentrieren", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            'Zeichnung Struktur
            ArrEnumPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrTyp")
            ' This is the last command of Zeichnung meine Einstellungen, and the next
            ' MakroKetteSave starts a new macro.
            BefehlInsert(MakroKetteNamePub, "Zeichnung Struktur", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Anzeigestatus Teile Normal------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Anzeigestatus Normteile", 0, "ArrEnum")
            ' These arrays are loaded once for the four display-state macros up to Anzeigestatus
            ' Teil = AnzSt. Only entries 6 and 7 change between them.
            ArrEnumWertPub = FunArrEnumWert("Anzeigestatus Normteile", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Anzeigestatus Normteile", 0, "ArrTyp")

            ' The first display-state macro stores entries 6 and 7 as loaded.
            MakroKetteSave(0, "Anzeigestatus - Normal", "No", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Anzeigestatus Normteile", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Anzeigestatus Teile ohne Normteile Muster------------------------------------------------
            ArrEnumPub(6) = "Anzeigestatus Aktiv÷2÷ ."
            ArrEnumPub(7) = "Anzeigestatus Teile÷AnzSt2÷ ."

            ' This macro is saved after entries 6 and 7 are set to 2 and AnzSt2.
            MakroKetteSave(0, "Anzeigestatus - ohne Normteile Muster", "No", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Anzeigestatus Normteile", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Anzeigestatus Teile ohne Normteile------------------------------------------------
            ArrEnumPub(6) = "Anzeigestatus Aktiv÷3÷ ."
            ArrEnumPub(7) = "Anzeigestatus Teile÷AnzSt3÷ ."

            MakroKetteSave(0, "Anzeigestatus - ohne Normteile", "No", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Anzeigestatus Normteile", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Anzeigestatus Teil = AnzSt------------------------------------------------
            ArrEnumPub(6) = "Anzeigestatus Aktiv÷3÷ ."
            ' Entry 6 is written with the same 3 as in the macro above, so entry 7 is the only
            ' entry that differs between the two.
            ArrEnumPub(7) = "Anzeigestatus Teile÷AnzSt÷ ."

            ' Its flag arguments are Yes, No, No, where the three display-state macros before it
            ' pass No, Yes, No.
            MakroKetteSave(0, "Anzeigestatus Teil = AnzSt", "Yes", "No", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Anzeigestatus Normteile", ArrEnumPub, ArrEnumWertPub, ArrTypPub)
            '------------------------Einblenden Dokument Alles------------------------------------------------

            ArrEnumPub = FunArrEnumWert("Einblenden Alles", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Einblenden Alles", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Einblenden Alles", 0, "ArrTyp")

            ' Einblenden Alles passes Yes for all three flags and stores entry 0 as loaded.
            MakroKetteSave(0, "Einblenden Alles", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Einblenden Alles", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Dokument Ausblenden Alles------------------------------------------------
            ArrEnumPub(0) = "Einblenden Alles÷False÷ ."
            ' It reuses the Einblenden arrays, so this macro differs from the one before only in
            ' entry 0, which the line above sets to False.
            MakroKetteSave(0, "Dokument Ausblenden Alles", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Einblenden Alles", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Teile einblenden------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Ausblenden einblenden", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Ausblenden einblenden", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Ausblenden einblenden", 0, "ArrTyp")

            ' This is a single macro with the loaded entries of the Ausblenden einblenden key.
            MakroKetteSave(0, "Ausblenden einblenden", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Ausblenden einblenden", ArrEnumPub, ArrEnumWertPub, ArrTypPub)
            '------------------------Zeichnung Struktur------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrEnum")
            ' The same key was inserted into Zeichnung meine Einstellungen. Here it is freshly
            ' loaded and saved as a macro of its own.
            ArrEnumWertPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Zeichnung Struktur", 0, "ArrTyp")

            MakroKetteSave(0, "Zeichnung Struktur", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Zeichnung Struktur", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------ Blatt Einstellung setzen.------------------------------------------------

            ArrEnumPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrTyp")

            ' Sheet size and template size use the same number, and the template text comes from
            ' the matching setting. Example: A2 gives "Blatt Grosse÷2÷ .", "Vorlage Grosse÷2÷ ."
            ' and SetTingsText(setTing.VorlageA2) as the value of entry 3.
            ArrEnumPub(1) = "Blatt Grosse÷0÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷0÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA0) & "÷ ."
            ' A0 is saved after entries 1 to 3 are set, so its command carries size 0 and the A0
            ' template setting.
            MakroKetteSave(0, "A0", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' A1 to A3 edit the same array without reloading. Each one sets entries 1 to 3 again,
            ' so no value from the previous sheet size is left.
            ArrEnumPub(1) = "Blatt Grosse÷1÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷1÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA1) & "÷ ."
            MakroKetteSave(0, "A1", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ArrEnumPub(1) = "Blatt Grosse÷2÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷2÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA2) & "÷ ."
            MakroKetteSave(0, "A2", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ArrEnumPub(1) = "Blatt Grosse÷3÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷3÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA3) & "÷ ."
            MakroKetteSave(0, "A3", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '-----------
            ArrEnumPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnum")
            ' A4_Horizontal and A4_Vertikal each start from a fresh load before entries 1 to 3 are
            ' set.
            ArrEnumWertPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrTyp")

            ArrEnumPub(1) = "Blatt Grosse÷4÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷4÷ ."
            ' The horizontal template setting pairs with size 4, and the vertical one pairs with
            ' size 5 below.
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA4_H) & "÷ ."
            MakroKetteSave(0, "A4_Horizontal", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '-----------
            ArrEnumPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrTyp")

            ArrEnumPub(1) = "Blatt Grosse÷5÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷5÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷" & SetTingsText(setTing.VorlageA4_V) & "÷ ."
            MakroKetteSave(0, "A4_Vertikal", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '-----------
            ArrEnumPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrTyp")

            ' Size 100 is used together with the 0~0 template value and entry 4, and these two
            ' macros differ only in entry 4 (Vergr or Verkl). Entry 5 is set to False in both.
            ArrEnumPub(1) = "Blatt Grosse÷100÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷100÷ ."
            ' The template entry gets the literal 0~0 here instead of a template setting. The same
            ' 0~0 text is also written in the property and hole-colour blocks further down.
            ArrEnumPub(3) = "Blatt Vorlage÷0~0÷ ."
            ArrEnumPub(4) = "Blattmaßstab anpassen÷Vergr÷ ."
            ArrEnumPub(5) = "Ansichtmaßstab anpassen÷False÷ ."
            ' The macro name has two spaces after Blattmaßstab, and that exact text is what gets
            ' saved.
            MakroKetteSave(0, "Blattmaßstab  vergrößern", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '-----------
            ArrEnumPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnum")
            ' Entries 1 to 5 are all written again after this reload, so the verkleinern macro
            ' matches the vergrößern one except for entry 4.
            ArrEnumWertPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Blatt Einstellung", 0, "ArrTyp")

            ArrEnumPub(1) = "Blatt Grosse÷100÷ ."
            ArrEnumPub(2) = "Vorlage Grosse÷100÷ ."
            ArrEnumPub(3) = "Blatt Vorlage÷0~0÷ ."
            ArrEnumPub(4) = "Blattmaßstab anpassen÷Verkl÷ ."
            ArrEnumPub(5) = "Ansichtmaßstab anpassen÷False÷ ."
            MakroKetteSave(0, "Blattmaßstab  verkleinern", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Blatt Einstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' ------------  ExcludeFromCutList -------------------------------------------------------
            ArrEnumPub = FunArrEnumWert("ExcludeFromCutList", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("ExcludeFromCutList", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("ExcludeFromCutList", 0, "ArrTyp")

            ' It is saved with Yes, No, No as the flag arguments and Dokument as the sixth, and
            ' the command entries are used as loaded.
            MakroKetteSave(0, "Blechteile - ExcludeFromCutList", "Yes", "No", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "ExcludeFromCutList", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Zeichnung Erstellung------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Zeichnung Erstellung", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Zeichnung Erstellung", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Zeichnung Erstellung", 0, "ArrTyp")

            ' Zeichnung Erstellen Auto stores entry 1 as loaded, and the three later drawing
            ' macros overwrite it in place without a reload.
            MakroKetteSave(0, "Zeichnung Erstellen Auto", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Zeichnung Erstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' The four drawing-creation macros differ only in entry 1. "Auto" keeps the loaded
            ' value.
            ArrEnumPub(1) = "Erste Ansicht÷Vorderseite÷ ."
            MakroKetteSave(0, "Zeichnung Erstellen Vorne", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Zeichnung Erstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ArrEnumPub(1) = "Erste Ansicht÷Rechts÷ ."
            MakroKetteSave(0, "Zeichnung Erstellen Rechts", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Zeichnung Erstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ArrEnumPub(1) = "Erste Ansicht÷Oben÷ ."
            MakroKetteSave(0, "Zeichnung Erstellen Oben", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Zeichnung Erstellung", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Eigenschaften Name = Benennung------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Eigenschaften", 0, "ArrEnum")
            ' These arrays are loaded once and kept for four property commands under three macros.
            ' A change made for one command stays in the array for the next one unless it is
            ' overwritten.
            ArrEnumWertPub = FunArrEnumWert("Eigenschaften", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Eigenschaften", 0, "ArrTyp")

            ArrEnumPub(6) = "Eigenschaften Name÷Benennung÷ ."
            ' The three leading spaces are part of the Text1 value.
            ArrEnumPub(8) = "Text1÷   Platte t= ÷ ."
            ' Entry 7 is not set for this first command and keeps its loaded value, while each of
            ' the next three commands sets it to 30.
            ArrEnumPub(9) = "Wert1÷Dicke÷ ."
            ' Entries 10, 12 and 13 are set to 0~0 here. They are not reloaded for the following
            ' property commands, so they keep 0~0 there too.
            ArrEnumPub(10) = "Text2÷0~0÷ ."
            ArrEnumPub(12) = "Text3÷0~0÷ ."
            ArrEnumPub(13) = "Wert3÷0~0÷ ."

            ' The macro is saved before the insert below, and its entries 6, 8, 9, 10, 12 and 13
            ' have already been set above.
            MakroKetteSave(0, "Eig: Blechdicke (nur Blechteile)", "Yes", "No", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Eigenschaften", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------------------
            ArrEnumPub(6) = "Eigenschaften Name÷Designation÷ ."
            ' No MakroKetteSave comes before this second insert, so it becomes a second command in
            ' Eig: Blechdicke. It writes Designation with English text, and entries 10, 12 and 13
            ' still hold 0~0.
            ArrEnumPub(7) = "DataTyp÷30÷ ."
            ArrEnumPub(8) = "Text1÷   Plate t= ÷ ."
            ArrEnumPub(9) = "Wert1÷Dicke÷ ."
            BefehlInsert(MakroKetteNamePub, "Eigenschaften", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' MakroKetteSave takes no arrays, so saving the macro before editing the entries does
            ' not affect what is inserted.
            MakroKetteSave(0, "Eig: Werkstoff", "Yes", "No", "No", "Dokument", "0")
            ' Entries 6 to 9 are all overwritten, while the remaining entries carry over from the
            ' commands above.
            ArrEnumPub(6) = "Eigenschaften Name÷Werkstoff÷ ."
            ArrEnumPub(7) = "DataTyp÷30÷ ."
            ' Text1 gets 0~0, which replaces the Plate text left from the previous command.
            ArrEnumPub(8) = "Text1÷0~0÷ ."
            ArrEnumPub(9) = "Wert1÷SW-Material@÷ ."
            BefehlInsert(MakroKetteNamePub, "Eigenschaften", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            MakroKetteSave(0, "Eig: Werkstoff= -ND-", "Yes", "No", "No", "Dokument", "0")
            ' Entries 6 and 7 get the same values as in Eig: Werkstoff, so only entries 8 and 9
            ' change. Text1 becomes -ND- and Wert1 becomes 0~0, the reverse of the previous
            ' command.
            ArrEnumPub(6) = "Eigenschaften Name÷Werkstoff÷ ."
            ArrEnumPub(7) = "DataTyp÷30÷ ."
            ArrEnumPub(8) = "Text1÷-ND-÷ ."
            ArrEnumPub(9) = "Wert1÷0~0÷ ."
            BefehlInsert(MakroKetteNamePub, "Eigenschaften", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Eigenschaften aus Tabelle------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Eigenschaften aus Tabelle", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Eigenschaften aus Tabelle", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Eigenschaften aus Tabelle", 0, "ArrTyp")

            ' It uses Yes, Yes, Yes as flags, with the loaded entries of the table property key.
            MakroKetteSave(0, "Eigenschaften Tabelle A", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Eigenschaften aus Tabelle", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Stückliste------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Stückliste Einfügen", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Stückliste Einfügen", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Stückliste Einfügen", 0, "ArrTyp")

            MakroKetteSave(0, "Stückliste Einfügen", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste Einfügen", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Stückliste mit Ansichten verbinden------------------------------------------------

            ArrEnumPub = FunArrEnumWert("Stückliste mit Ansichten verbinden", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Stückliste mit Ansichten verbinden", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Stückliste mit Ansichten verbinden", 0, "ArrTyp")

            MakroKetteSave(0, "Stückliste mit Ansichten verbinden", "No", "No", "Yes", "Blatt", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste mit Ansichten verbinden", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bohrungsassistent Löcherfarbe------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrTyp")

            ' The first hole-colour macro stores the entries as loaded, and the next one reloads
            ' the same key and blanks them.
            MakroKetteSave(0, "Bohrungsassistent Farbe", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Bohrungsassistent Farbe", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bohrungsassistent Löcherfarbe nicht ändern----------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrEnum")
            ' After this reload, the loop below rewrites entries 0 to 70. Any entries beyond 70,
            ' and the other two arrays, keep their loaded values.
            ArrEnumWertPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bohrungsassistent Farbe", 0, "ArrTyp")

            ' Every entry from 0 to 70 is rewritten, so the array must have at least 71 entries.
            ' Otherwise the index error ends the whole run in the Catch. Only the name part before
            ' the first ÷ is kept. Example: "Name÷X÷ ." becomes "Name÷0~0÷ Farbe nicht Ändern".
            For i = 0 To 70
                ' Split returns an entry without ÷ whole, so in that case ArrString(0) is the full
                ' entry.
                ArrString = Split(ArrEnumPub(i), "÷")
                ' The third part becomes " Farbe nicht Ändern" instead of the " ." that the other
                ' edited entries in this method use.
                ArrEnumPub(i) = ArrString(0) & "÷0~0÷ Farbe nicht Ändern"
            Next

            MakroKetteSave(0, "Bohrungsassistent Farbe nicht aktualisieren", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Bohrungsassistent Farbe", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Bohrungsassistent Löcherfarbe Löschen----------------------------------------------
            ArrEnumPub = FunArrEnumWert("Bohrungsassistent Farbe Löschen", 0, "ArrEnum")
            ' This is a separate key with its own three arrays, so the blanking done above does
            ' not reach this macro.
            ArrEnumWertPub = FunArrEnumWert("Bohrungsassistent Farbe Löschen", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Bohrungsassistent Farbe Löschen", 0, "ArrTyp")

            MakroKetteSave(0, "Bohrungsassistent Farbe Löschen", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Bohrungsassistent Farbe Löschen", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------ Speichern Schliessen Öffnen------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Speichern Schliessen Öffnen", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Speichern Schliessen Öffnen", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Speichern Schliessen Öffnen", 0, "ArrTyp")

            MakroKetteSave(0, "Speichern Schliessen Öffnen", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Speichern Schliessen Öffnen", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' DokumentPath Pfad kopiren--------------------------------------
            ArrEnumPub = FunArrEnumWert("DokumentPath", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("DokumentPath", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("DokumentPath", 0, "ArrTyp")

            ' The first path macro stores entry 1 as loaded, and the next one sets it to Open True
            ' on the same arrays.
            MakroKetteSave(0, "Dokument Ordner in Zwischenablage", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "DokumentPath", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' DokumentPath Pfad öffnen---------------------------------------
            ArrEnumPub(1) = "Open÷True÷ ."
            ' Entry 1 is the only change compared with Dokument Ordner in Zwischenablage.
            MakroKetteSave(0, "Dokument Ordner öffnen", "Yes", "Yes", "Yes", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "DokumentPath", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            '------------------------Anzeigestatus sortieren------------------------------------------------
            ArrEnumPub = FunArrEnumWert("Anzeigestatus sortieren", 0, "ArrEnum")
            ArrEnumWertPub = FunArrEnumWert("Anzeigestatus sortieren", 0, "ArrEnumWert")
            ArrTypPub = FunArrEnumWert("Anzeigestatus sortieren", 0, "ArrTyp")

            ' This is the last macro written, with Yes, Yes, No as its flags.
            MakroKetteSave(0, "Anzeigestatus sortieren", "Yes", "Yes", "No", "Dokument", "0")
            BefehlInsert(MakroKetteNamePub, "Anzeigestatus sortieren", ArrEnumPub, ArrEnumWertPub, ArrTypPub)

            ' This is only reached when every step above succeeded.
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Any exception stops the remaining macros from being created. The method name is put
            ' in front of the message so it is clear which step produced it.
            Cursor = Cursors.Default
            ' Only ex.Message is shown. The exception type and stack trace are neither displayed
            ' nor kept here.
            MessageBox.Show("ErweiterteMakrosErstellen:  " & ex.Message)
        End Try
    End Sub

End Class
