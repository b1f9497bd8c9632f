' Runs a stored macro chain against the active SolidWorks document when its button is clicked. The
' clicked button's Name is the key: the chain's command rows are read in Sort order from the
' SQLite table tblMakroKetteCommand, and its Bereich is checked against four allowed values. For
' each command, the enum names, values and flags are loaded from tblMakroKetteCommandEnum and
' handed to the handler that matches both the command name and the active document type. A right
' click opens an edit menu instead. After a run, a usage counter and one usage row per command are
' written, and the form-level state is cleared for the next click: selection arrays, sheets, views
' and the SolidWorks handle.
Option Strict Off
Imports System.Data.SqlClient
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VB = Microsoft.VisualBasic
Imports System.Data.SQLite

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sender's Name is the chain key. The right-click path reads it late-bound, while the
    ''' left-click path casts sender to Button, so only buttons whose Name equals a MakroKetteName
    ''' produce commands.
    ''' </summary>
    Private Sub NeuMakroKette_Code(sender As Object, e As MouseEventArgs)
        ' Declared once per call, not per command, so a True set while checking one drawing
        ' command still holds for the commands that follow it in the same run.
        Dim bolNichtRun As Boolean
        Me.Cursor = Cursors.WaitCursor
        ' Espired compares against the stored month and year fields. When it returns True, nothing
        ' runs, not even the right-click menu.
        bolEspired = Espired(intEspMonth, intEspJahr)
        If bolEspired Then
            MessageBox.Show("Espire Date is: " & CStr(intEspMonth) & "." & CStr(intEspJahr) & "     'support@mail.example'")
            Me.Cursor = Cursors.Default
        Else
            ' A right click with a non-zero click count only opens the menu for editing,
            ' duplicating or removing this chain, then returns before SolidWorks or the database
            ' is touched. MakroKetteNamePub passes the chain name on to whatever handles the menu
            ' items.
            If e.Clicks <> 0 AndAlso e.Button = MouseButtons.Right Then
                ContextMenuMakroKette.Show(Cursor.Position)
                ' The items are cleared and re-added on every right click, so the menu never
                ' collects duplicate entries.
                ContextMenuMakroKette.Items.Clear()
                ContextMenuMakroKette.Items.Add("Makro anpassen")
                ContextMenuMakroKette.Items.Add("Makro duplizieren")
                ContextMenuMakroKette.Items.Add("Makro entfernen")
                MakroKetteNamePub = CStr(sender.name)
                Me.Cursor = Cursors.Default
                Return
            End If
            ' ActivateSolidWorks is followed by a check of SolidWorksDa. When it is False, the
            ' list box flashes red for Wait(1) and the chain does not run.
            ActivateSolidWorks()
            If Not SolidWorksDa Then
                MessageBox.Show("SolidWorks ist nicht aktiviert")
                Me.Cursor = Cursors.Default
                lstNestSw.BackColor = Color.Red
                lstNestSw.Refresh()
                Wait(1)
                lstNestSw.BackColor = Color.White
                lstNestSw.Refresh()
            Else
                ' These arrays start with one empty slot rather than zero length. A chain with no
                ' rows therefore leaves strCommandName(0) as Nothing, which is what the emptiness
                ' test below relies on.
                Dim strCommandName(0) As String
                Dim strMacCom(0) As String
                Dim btn As Button = CType(sender, Button)
                Dim strButtonName As String = btn.Name
                Dim strMakroKetteName As String = strButtonName
                Dim i As Integer = 0
                Dim strSort(0) As String
                Dim cmd As SQLiteCommand
                Dim conn As New SQLiteConnection(ConnString)
                Dim strMacComm As String
                Dim ArrEnumName, ArrEnumWert, ArrEnumBool As Array
                Dim reader As SQLiteDataReader
                Try
                    conn.Open()
                    cmd = conn.CreateCommand()
                    ' Commands execute in the order of the Sort column. The chain name is bound as
                    ' a parameter, not concatenated into the SQL.
                    cmd.CommandText = "SELECT * FROM tblMakroKetteCommand WHERE MakroKetteName = @MakroKetteName ORDER By Sort"
                    cmd.Parameters.AddWithValue("@MakroKetteName", strMakroKetteName)
                    reader = cmd.ExecuteReader()
                    Do While reader.Read()
                        ' The three parallel arrays grow together, so index i names the same row
                        ' in CommandName, MacCom and Sort. For example, three rows leave each
                        ' array with upper bound 2.
                        ReDim Preserve strCommandName(i)
                        ReDim Preserve strMacCom(i)
                        ReDim Preserve strSort(i)
                        strCommandName(i) = CStr(reader("CommandName"))
                        strMacCom(i) = CStr(reader("MacCom"))
                        strSort(i) = CStr(reader("Sort"))
                        i += 1
                    Loop
                    reader.Close()
                    conn.Close()
                    If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then conn.Close()
                    ' When no row was read, the arrays keep their single Nothing slot. The chain
                    ' is then reported as having no commands, and the method returns before any
                    ' document is touched.
                    If IsNothing(strCommandName(0)) Or strCommandName.GetUpperBound(0) < 0 Then
                        lstNestSw.Items.Add("  ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::   ")
                        lstNestSw.Items.Add(" Keine Kommande für dieses MakroKette! ")
                        lstNestSw.Items.Add("  ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::   ")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                        Me.Cursor = Cursors.Default
                        Return
                    End If
                Catch ex As Exception
                    ' Any failure while opening or reading aborts the whole run. The reader is
                    ' closed only if it was already assigned, and the cursor is restored.
                    MessageBox.Show(" NeuMakroKette_Code Date auslesen:   " & vbCrLf & ex.Message)
                    If reader IsNot Nothing Then reader.Close()
                    conn.Close()
                    Me.Cursor = Cursors.Default
                    Return
                End Try

                ' The three branches below select on ActDocTyp. A document type other than
                ' drawing, assembly or part runs no command but still reaches the usage
                ' bookkeeping.
                ActivatedDoc(lstNestSw)
                ' Bereich is read from tblMakroKette for this chain. Only Selected, Ansicht, Blatt
                ' and Dokument pass. Any other value is logged and ends the run before any command
                ' executes.
                strBereichPub = WertStrAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strMakroKetteName, "-x-", "-x-", "Bereich")
                Select Case strBereichPub
                    Case "Selected", "Ansicht", "Blatt", "Dokument"
                    Case Else
                        lstNestSw.Items.Add("  ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::   ")
                        lstNestSw.Items.Add(" Bereich stimmt nicht: " & strBereichPub)
                        lstNestSw.Items.Add("  ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::   ")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                        Me.Cursor = Cursors.Default
                        Return
                End Select

                ' For drawings, IswDrawing takes IswModel, and both selection arrays are cleared
                ' before GetBereich. This way, only what GetBereich fills on this run is seen, not
                ' leftovers from an earlier click.
                If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
                    IswDrawing = IswModel
                    objSelObj = Nothing
                    lngSelectedType = Nothing
                    GetBereich()
                    ' Compacts the two parallel selection arrays, dropping every position where
                    ' either the object or its type is Nothing. For example, entries at 0, 1 and 2
                    ' with index 1 empty become a dense array of two, at 0 and 1. If every entry
                    ' is empty, both arrays stay Nothing, and Selected commands are then blocked
                    ' further down.
                    If Not IsNothing(objSelObj) And Not IsNothing(lngSelectedType) Then
                        Dim objSelObjTemp() As Object = objSelObj
                        Dim lngSelectedTypeTemp() As Long = lngSelectedType
                        objSelObj = Nothing
                        lngSelectedType = Nothing
                        ' Starting at -1 makes the first kept entry land at index 0 after the
                        ' increment.
                        Dim intCount As Integer = -1
                        For i = 0 To objSelObjTemp.GetUpperBound(0)
                            If Not IsNothing(objSelObjTemp(i)) And Not IsNothing(lngSelectedTypeTemp(i)) Then
                                intCount += 1
                                ReDim Preserve objSelObj(intCount)
                                ReDim Preserve lngSelectedType(intCount)
                                objSelObj(intCount) = objSelObjTemp(i)
                                lngSelectedType(intCount) = lngSelectedTypeTemp(i)
                            End If
                        Next
                    End If

                    ' Logs each sheet and view pair. strBlatt is read with the same index as
                    ' ArrViews, so it must have at least as many entries as ArrViews.
                    If Not IsNothing(ArrViews) And Not IsNothing(strBlatt) Then
                        For intView As Integer = 0 To ArrViews.GetUpperBound(0)
                            If Not IsNothing(ArrViews(intView)) And Not IsNothing(strBlatt(intView)) Then
                                lstNestSw.Items.Add("Blatt: " & strBlatt(intView) & "  view: " & ArrViews(intView).Name)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            End If
                        Next
                        lstNestSw.Items.Add("---")
                    End If

                    ' Logs the index and the numeric selection type of each kept object, so the
                    ' user can see what the commands will act on.
                    If Not IsNothing(objSelObj) And Not IsNothing(lngSelectedType) Then
                        For intSel As Integer = 0 To objSelObj.GetUpperBound(0)
                            If Not IsNothing(objSelObj(intSel)) Then
                                lstNestSw.Items.Add("Selected Object: " & CStr(intSel))
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            End If
                            If Not IsNothing(lngSelectedType(intSel)) Then
                                lstNestSw.Items.Add("Selected Object Typ: " & CStr(lngSelectedType(intSel)))
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            End If
                        Next
                        lstNestSw.Items.Add("---")
                    End If

                    ' Each command's enum data is loaded by its MacCom value into three parallel
                    ' arrays. If a command has no enum rows, the whole run stops right there. The
                    ' remaining commands are then skipped, and so are the usage counter and usage
                    ' rows.
                    For i = 0 To strCommandName.GetUpperBound(0)
                        strMacComm = strMacCom(i)
                        ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumBool = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        If ArrEnumName.GetUpperBound(0) < 0 Then
                            MessageBox.Show("Keine Enumeration !!!")
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                        ' These five commands run directly, without the Bereich, selection or
                        ' Nothing checks that guard every other drawing command.
                        Select Case strCommandName(i)
                            Case "Eigenschaften"
                                Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumBool)
                            Case "Eigenschaften aus Tabelle"
                                EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumBool)
                            Case "Stückliste Einfügen"
                                StueckListeEin(ArrEnumName, ArrEnumWert, ArrEnumBool)
                            Case "DokumentPath"
                                DokumentPath(ArrEnumName, ArrEnumWert, ArrEnumBool)
                            Case "Speichern Schliessen Öffnen"
                                SpeichernSchliessenOffnen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                            Case Else
                                Select Case strBereichPub
                                    ' A Selected chain needs a non-empty selection after
                                    ' compaction. Every other Bereich value needs both sheets and
                                    ' views from GetBereich.
                                    Case "Selected"
                                        If IsNothing(objSelObj) Or IsNothing(lngSelectedType) Then
                                            bolNichtRun = True
                                            lstNestSw.Items.Add("NeuMakroKette_Code: Bereich = Selected - kein Objekt selected !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                        End If
                                    Case Else
                                        If IsNothing(strBlatt) Or IsNothing(ArrViews) Then
                                            bolNichtRun = True
                                            lstNestSw.Items.Add("NeuMakroKette_Code: Bereich=  " & strBereichPub & " - kein Objekt selected !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                        End If
                                End Select
                                ' All three enum arrays must also exist, and each missing one is
                                ' logged by name.
                                If IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumBool) Then
                                    bolNichtRun = True
                                    If IsNothing(ArrEnumName) Then lstNestSw.Items.Add("NeuMakroKette_Code: ArrEnumName=Nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                    If IsNothing(ArrEnumWert) Then lstNestSw.Items.Add("NeuMakroKette_Code: ArrEnumWert=Nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                    If IsNothing(ArrEnumBool) Then lstNestSw.Items.Add("NeuMakroKette_Code: ArrEnumBool=Nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                End If
                                ' A blocked command is logged instead of executed. The loop still
                                ' continues with the next command.
                                If bolNichtRun Then
                                    lstNestSw.Items.Add("bolNichtRun = True !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                                    lstNestSw.Items.Add(" ")
                                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                Else
                                    ' The header line is logged first, then the handler with the
                                    ' exact matching name runs. An unrecognised name produces only
                                    ' the header line.
                                    lstNestSw.Items.Add(strCommandName(i) & "------------------------")
                                    If strCommandName(i) = "Anmerkungen bearbeiten" Then AnmerkungBearbeiten(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Tangentiale Kante" Then AnsichtTangentialeKante(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Genauigkeit" Then BemassungGenauigkeit(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Text zentrieren" Then BemassungTextZentrieren(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Pfeilseite" Then BemassungPfeilseiteEinstellen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Pfeile Typ" Then BemassungPfeileTyp(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Text" Then BemassungText(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Bemassung Toleranz" Then BemassungToleranz(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Einblenden Alles" Then DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Ausblenden einblenden" Then SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Einblenden Alles" Then DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Zeichnung Struktur" Then ZeichnungStruktur(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Blatt Einstellung" Then SheetSetup(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                    If strCommandName(i) = "Stückliste mit Ansichten verbinden" Then AnsichteAnStueckliste(ArrEnumName, ArrEnumWert, ArrEnumBool)
                                End If
                        End Select
                    Next
                End If

                ' Assembly commands run without any Bereich or selection check. A name not in this
                ' list is skipped silently, so a drawing-only command in a chain does nothing
                ' here.
                If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then
                    For i = 0 To strCommandName.GetUpperBound(0)
                        strMacComm = strMacCom(i)
                        ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumBool = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ' The same no-enum stop as in the drawing branch: it ends the run without
                        ' updating the usage data.
                        If ArrEnumName.GetUpperBound(0) < 0 Then
                            MessageBox.Show("Keine Enumeration !!!")
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                        If strCommandName(i) = "Anzeigestatus Normteile" Then AnzeigestatusNormteile(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Einblenden Alles" Then DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Ausblenden einblenden" Then SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Eigenschaften" Then Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Eigenschaften aus Tabelle" Then EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Bohrungsassistent Farbe" Then BohrungsassistentFarbe(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Bohrungsassistent Farbe Löschen" Then BohrungsassistentFarbeLoeschen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Speichern Schliessen Öffnen" Then SpeichernSchliessenOffnen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Zeichnung Erstellung" Then ZeichnungAusModell(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "SpeichernAlsNeu" Then SpeichernAlsNeu(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "DokumentPath" Then DokumentPath(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Anzeigestatus sortieren" Then AnzeigestatusSort(ArrEnumName, ArrEnumWert, ArrEnumBool)
                    Next
                End If

                ' Part commands use the assembly set plus ExcludeFromCutList and BlechStepSave.
                ' Names are compared exactly, including spaces and umlauts.
                If ActDocTyp = swDocumentTypes_e.swDocPART Then
                    For i = 0 To strCommandName.GetUpperBound(0)
                        strMacComm = strMacCom(i)
                        ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        ArrEnumBool = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", strMacComm, "-x-", "-x-", "ID")
                        If ArrEnumName.GetUpperBound(0) < 0 Then
                            MessageBox.Show("Keine Enumeration !!!")
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                        If strCommandName(i) = "Anzeigestatus Normteile" Then AnzeigestatusNormteile(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Einblenden Alles" Then DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Ausblenden einblenden" Then SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "ExcludeFromCutList" Then ExcludeFromCutListe(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Eigenschaften" Then Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Eigenschaften aus Tabelle" Then EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Bohrungsassistent Farbe" Then BohrungsassistentFarbe(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Bohrungsassistent Farbe Löschen" Then BohrungsassistentFarbeLoeschen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Speichern Schliessen Öffnen" Then SpeichernSchliessenOffnen(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Zeichnung Erstellung" Then ZeichnungAusModell(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "SpeichernAlsNeu" Then SpeichernAlsNeu(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "DokumentPath" Then DokumentPath(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "BlechStepSave" Then BlechStepSave(ArrEnumName, ArrEnumWert, ArrEnumBool)
                        If strCommandName(i) = "Anzeigestatus sortieren" Then AnzeigestatusSort(ArrEnumName, ArrEnumWert, ArrEnumBool)
                    Next
                End If

                ' The shared Bereich, sheet and view fields are reset before logging. The value
                ' returned by SolidWorksSetNothing is shown in the list before the closing marker.
                strBereichPub = Nothing
                ArrViews = Nothing
                strBlatt = Nothing
                Me.Cursor = Cursors.Default
                lstNestSw.Items.Add("SolidWorksSetNothing = " & CStr(SolidWorksSetNothing()))
                lstNestSw.Items.Add(" ------------ Fertig ------------")
                lstNestSw.Items.Add("  ")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                Try
                    ' Nutzung is stored as text. It is converted, incremented and written back to
                    ' the row found by ID. For example, "7" becomes "8". A missing row or a
                    ' non-numeric value is only logged, because the chain has already run.
                    Dim strNutzung As String = WertStrAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strButtonName, "-x-", "-x-", "Nutzung")
                    Dim intId As Integer = CInt(WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strButtonName, "-x-", "-x-", "ID"))
                    Dim intNutzung As Integer = CInt(strNutzung)
                    intNutzung += 1
                    TextUpdateId(ConnString, "tblMakroKette", intId, "Nutzung", CStr(intNutzung))
                Catch ex As Exception
                    lstNestSw.Items.Add("NeuMakroKette_Code: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
                End Try

                Try
                    For i = 0 To strCommandName.GetUpperBound(0)
                        ' One usage row per executed chain command, holding the user name, chain
                        ' name, date and command name in that order.
                        Dim arrWerte(3) As String
                        arrWerte(0) = BenutzerName
                        arrWerte(1) = strButtonName
                        arrWerte(2) = CStr(Now.Year)
                        arrWerte(3) = strCommandName(i)
                        ' Month and day are zero-padded to two digits so the dates sort as text.
                        ' Month 3 and day 9 append "-03-09"; month 11 and day 25 append "-11-25".
                        If Now.Month < 10 Then
                            arrWerte(2) &= "-0" & CStr(Now.Month)
                        Else
                            arrWerte(2) &= "-" & CStr(Now.Month)
                        End If
                        If Now.Day < 10 Then
                            arrWerte(2) &= "-0" & CStr(Now.Day)
                        Else
                            arrWerte(2) &= "-" & CStr(Now.Day)
                        End If
                        ' Each insertion failure aborts the remaining rows through the surrounding
                        ' Try, and it is only logged.
                        InsertInTable(ConnString, "tblNutzung", arrWerte)
                    Next
                Catch ex As Exception
                    lstNestSw.Items.Add("NeuMakroKette_Code: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
                End Try

                ' Final cleanup releases the SolidWorks handle. CommandInProgress is switched off
                ' first if still set, so SolidWorks is not left in that mode once the reference is
                ' dropped.
                Me.Cursor = Cursors.Default
                SolidWorksSetNothing()
                If Not IsNothing(swApp) Then
                    If swApp.CommandInProgress Then swApp.CommandInProgress = False
                    swApp = Nothing
                End If
                ' Every form-level field that carries data between commands is cleared, so the
                ' next chain starts without stale sheets, BOM names, command lists or selections.
                If Not IsNothing(strBereichPub) Then strBereichPub = Nothing
                If Not IsNothing(ArrViews) Then ArrViews = Nothing
                If Not IsNothing(strBlatt) Then strBlatt = Nothing
                If Not IsNothing(strBlattAkt) Then strBlattAkt = Nothing
                If Not IsNothing(strBomName) Then strBomName = Nothing
                If Not IsNothing(CommandNameArr) Then CommandNameArr = Nothing
                If Not IsNothing(objSelObj) Then objSelObj = Nothing
                If Not IsNothing(lngSelectedType) Then lngSelectedType = Nothing
            End If
        End If
    End Sub

End Class
