' Manages macro chains kept in three SQLite tables: the chain in tblMakroKette, its commands in
' tblMakroKetteCommand and each command's enum values in tblMakroKetteCommandEnum. The tables are
' linked by a composite key string of the form "chain÷command÷commandID". New rows are made by
' inserting a temporary value, reading the new ID back by that value, and then filling each column
' with separate per-ID updates, so each lookup depends on the temporary value not already being in
' that column. Two context menus, one for the chain list and one for the tree whose items are
' rebuilt on every right-click from the selected node text, route to the save, insert, delete and
' copy routines; these then reload the tree or the chain list. The shared field MakroKetteNamePub
' carries the current or newly created chain name between these routines.
Imports System.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SldWorks = SolidWorks.Interop.sldworks.SldWorks
Imports SolidWorks.Interop.swpublished
Imports NestSw.ModJig

Imports MakroBox08.basMakroBox08
Imports NestSw.basSwEvents
Imports NestSw.basMakroBox06

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Id 0 creates a new chain; any other value updates the existing row, leaving its name and
    ''' Nutzung untouched.
    ''' </summary>
    Private Sub MakroKetteSave(Id As Long, MakroKetteText As String, SldPrt As String, SldAsm As String,
                               SldDrw As String, strBereich As String, Nutzung As String)
        Me.Cursor = Cursors.WaitCursor
        Try
            If Id = 0 Then
                ' The chain text goes in as a temporary value, and the new ID is found again by
                ' matching MakroKetteName against that same text.
                InsertInTable(ConnString, "tblMakroKette", {MakroKetteText})
                Dim IdIns As Long = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteText,
                                                     "-x-", "-x-", "ID")
                ' The final name is the fixed prefix plus the new ID, e.g. ID 42 gives "MakroKette
                ' 42". The delete paths later check that a name ends with its own ID.
                MakroKetteNamePub = "MakroKette " & IdIns
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "MakroKetteName", MakroKetteNamePub)
                ' The real text is written only after the name column has been overwritten,
                ' because the text served as the lookup key until then.
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "SldDrw", SldDrw)
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "Nutzung", Nutzung)
                TextUpdateId(ConnString, "tblMakroKette", IdIns, "Bereich", strBereich)
            Else
                ' ---- Update 
                TextUpdateId(ConnString, "tblMakroKette", Id, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldDrw", SldDrw)
                TextUpdateId(ConnString, "tblMakroKette", Id, "Bereich", strBereich)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("MakroKetteSave: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one command row to a chain and one enum row per entry of ArEnum, then reloads the tree
    ''' for the current chain.
    ''' </summary>
    Private Sub BefehlInsert(MakroKetteName As String, CommandName As String, ArEnum As Array, ArEnumWert As Array,
                             arTyp As Array)
        Me.Cursor = Cursors.WaitCursor
        Dim stArr(0) As String
        ' User name plus hour, minute and second with no separators (user "ab" at 9:05:07 gives
        ' "ab957"). It is only a temporary key used to find the row just inserted.
        Dim ThisMoment As String = $"{BenutzerName}{Now.Hour}{Now.Minute}{Now.Second}"
        Try
            stArr(0) = ThisMoment
            InsertInTable(ConnString, "tblMakroKetteCommand", stArr)
            Dim idIns As Long
            idIns = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MakroKetteName", ThisMoment, "-x-",
                                     "-x-", "ID")
            ' Composite key that ties enum rows to this command, e.g. "MakroKette 42÷Bohren÷17".
            Dim MaccCom As String = MakroKetteName & "÷" & CommandName & "÷" & idIns
            TextUpdateId(ConnString, "tblMakroKetteCommand", idIns, "MakroKetteName", MakroKetteName)
            TextUpdateId(ConnString, "tblMakroKetteCommand", idIns, "CommandName", CommandName)
            TextUpdateId(ConnString, "tblMakroKetteCommand", idIns, "MacCom", MaccCom)
            ' The list is read after the name update above, so the count includes the new row.
            Dim Arr As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName",
                                              MakroKetteName, "-x-", "-x-", "Sort")
            ' Sort is the row count times 5. If the chain already had two commands, the upper
            ' bound is 2 and the new row gets (2+1)*5 = 15.
            Dim EinSort As String = ((Arr.GetUpperBound(0) + 1) * 5).ToString
            TextUpdateId(ConnString, "tblMakroKetteCommand", idIns, "Sort", EinSort)
            ReDim stArr(3)
            ' The command row is already stored at this point; when either array is missing, only
            ' the tree is reloaded and no enum rows are written.
            If IsNothing(ArEnum) Or IsNothing(ArEnumWert) Then
                MessageBox.Show("Arrays to Insert stimmen nicht!!!")
                MakroKetteTreeView("-x-", "-x-")
                Me.Cursor = Cursors.Default
                Return
            End If
            For n As Integer = 0 To ArEnum.GetUpperBound(0)
                ' Each entry must hold at least three "÷"-separated parts. Fewer parts raise an
                ' index error, which the handler below reports.
                Dim stOne() As String = Split(ArEnum(n), "÷")
                stArr(0) = MaccCom
                stArr(1) = stOne(0)
                stArr(2) = stOne(1)
                stArr(3) = stOne(2)
                InsertInTable(ConnString, "tblMakroKetteCommandEnum", stArr)
            Next
            ' The tree is reloaded for MakroKetteNamePub rather than for the MakroKetteName
            ' parameter.
            MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
            TreeViewMKPub.TopNode.ExpandAll()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("MakroKetteName: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the chain-list menu. Every action acts on the chain named in MakroKetteNamePub.
    ''' </summary>
    Private Sub ContextMenuMakroKette_ItemClicked(ByVal sender As System.Object,
                                                  ByVal e As ToolStripItemClickedEventArgs) _
        Handles ContextMenuMakroKette.ItemClicked
        Me.Cursor = Cursors.WaitCursor
        Try
            Select Case e.ClickedItem.ToString
                Case "Makro entfernen"
                    Dim Id As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName",
                                                         MakroKetteNamePub, "-x-", "-x-", "ID")
                    ' Guards deletion by comparing the name's trailing digits with the looked-up
                    ' ID. With "MakroKette 42" and ID 42, Right gives "42" and the chain is
                    ' deleted. A failed lookup returning 0 compares against "2" and only shows the
                    ' message.
                    If Id = CDbl(Microsoft.VisualBasic.Right(MakroKetteNamePub, Len(CStr(Id)))) Then
                        MakroKetteDelete(MakroKetteNamePub, Id)
                    Else
                        MessageBox.Show("Kein MakroKette ausgewählt!!!")
                    End If
                Case "Makro anpassen"
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                Case "Makro duplizieren"
                    ' Duplication runs without the name/ID check used for removal.
                    Dim Id As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName",
                                                         MakroKetteNamePub, "-x-", "-x-", "ID")
                    MakroKetteCopy(MakroKetteNamePub, Id)
                Case Else
            End Select
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("ContextMenuMakroKette_ItemClicked: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation. On Yes it deletes the chain with all its commands and enum rows, then
    ''' writes each delete's result to lstNestSw.
    ''' </summary>
    Private Sub MakroKetteDelete(MakroKetteName As String, Id As Long)
        Try
            Dim intMsg As MsgBoxResult =
                    MsgBox($"MakroKette: {MakroKetteName}{vbNewLine}MakroKetteText: ", MsgBoxStyle.YesNoCancel,
                           "Löschen? ")
            Select Case intMsg
                Case MsgBoxResult.Yes
                    lstNestSw.Items.Clear()
                    ' Deletion runs from the inside out: enum rows first, then commands, then the
                    ' chain. Enum rows are matched by pattern because their MaccComm value starts
                    ' with the chain name and "÷".
                    lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommandEnum :  " &
                                        DeleteFromTableLike("tblMakroKetteCommandEnum", "MaccComm", MakroKetteName & "÷",
                                                            ConnString))
                    ' Commands and the chain itself are matched by exact name, unlike the pattern
                    ' match used for enum rows.
                    lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommand :  " &
                                        DeleteFromTable("tblMakroKetteCommand", "MakroKetteName", MakroKetteName,
                                                        ConnString))
                    lstNestSw.Items.Add("Gelöscht from tblMakroKette :  " &
                                        DeleteFromTable("tblMakroKette", "MakroKetteName", MakroKetteName,
                                                            ConnString))
                    lstNestSw.Items.Add("  ")
                    ' Selecting the last entry scrolls the log list to the line just added.
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                ' Cancel and No behave the same: nothing is deleted and the chain list is not
                ' reloaded.
                Case MsgBoxResult.Cancel
                    lstNestSw.Items.Add("Keine Änderungen!")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Case MsgBoxResult.No
                    lstNestSw.Items.Add("Keine Änderungen!")
                    Me.Cursor = Cursors.Default
                    Exit Sub
            End Select
            ' Reached only after Yes; reloads the chain list so the deleted chain disappears.
            MakroKetteEin("TsmMakro")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("MakroKetteDelete: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies a chain under a new "MakroKette &lt;ID&gt;" name: first the chain row, then every
    ''' command row, then each command's enum rows via a temporary table. The copy becomes
    ''' MakroKetteNamePub.
    ''' </summary>
    Private Sub MakroKetteCopy(strMakroKetteNameAlt As String, Id As Long)
        Dim cnx As SQLiteConnection = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The copy's text is the old text, the old ID and the time run together. For example,
            ' "Sägen" with ID 42 at 14:05:07 gives "Sägen 42 1457".
            Dim strMacKeText As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "MakroKetteText") & " " &
                                         Id & " " & Now.Hour & Now.Minute & Now.Second
            Dim strSldPrt As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldPrt")
            Dim strSldAsm As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldAsm")
            Dim strSldDrw As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldDrw")
            Dim strBereich As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "Bereich")
            Dim stInsert(0) As String
            ' The user name is the temporary key for finding the new chain row, in the same way
            ' the other routines use a temporary value.
            stInsert(0) = BenutzerName
            InsertInTable(ConnString, "tblMakroKette", stInsert)
            Dim idIns As Long
            idIns = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", BenutzerName, "-x-", "-x-", "ID")
            MakroKetteNamePub = "MakroKette " & idIns
            TextUpdateId(ConnString, "tblMakroKette", idIns, "MakroKetteName", MakroKetteNamePub)
            TextUpdateId(ConnString, "tblMakroKette", idIns, "MakroKetteText", strMacKeText)
            TextUpdateId(ConnString, "tblMakroKette", idIns, "SldPrt", strSldPrt)
            TextUpdateId(ConnString, "tblMakroKette", idIns, "SldAsm", strSldAsm)
            TextUpdateId(ConnString, "tblMakroKette", idIns, "SldDrw", strSldDrw)
            TextUpdateId(ConnString, "tblMakroKette", idIns, "Bereich", strBereich)
            ' The usage counter starts at 0 for the copy instead of taking the source's value.
            TextUpdateId(ConnString, "tblMakroKette", idIns, "Nutzung", 0)

            ' The four arrays are all ordered by ID, so index n refers to the same source command
            ' row in each.
            Dim arrId As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName",
                                                strMakroKetteNameAlt,
                                                "-x-", "-x-", "ID")
            Dim arrCommandName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName",
                                                         "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim arrMacCom As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName",
                                                    strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim arrSort As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName",
                                                  strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim sbQuery As Object
            ' A single open connection serves all enum copies, because the temporary table exists
            ' only within the connection that created it.
            cnx = New SQLiteConnection(ConnString)
            cnx.Open()
            Dim command As SQLiteCommand = cnx.CreateCommand()

            Dim stCommand(3) As String
            Dim stOneDArr() As String
            For n As Integer = 0 To arrId.GetUpperBound(0)
                ' A chain without commands gives one element holding Nothing: nothing to copy.
                If IsNothing(arrId(n)) Then Exit For
                ' stOneDArr grows by one slot per command so it can hold each new composite key.
                ReDim Preserve stOneDArr(n)
                stCommand(0) = MakroKetteNamePub

                stCommand(1) = arrCommandName(n)
                ' The temporary MacCom uses the user name in place of the still unknown ID, so the
                ' new row can be found; it is then replaced by the real key.
                stCommand(2) = MakroKetteNamePub & "÷" & arrCommandName(n) & "÷" & BenutzerName
                ' Copying Sort keeps the commands in their original order in the new chain.
                stCommand(3) = arrSort(n)
                InsertInTable(ConnString, "tblMakroKetteCommand", stCommand)
                idIns = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MacCom", stCommand(2), "-x-", "-x-",
                                         "ID")
                ' Final key built from the real ID, e.g. "MakroKette 43÷Bohren÷58".
                stOneDArr(n) = MakroKetteNamePub & "÷" & arrCommandName(n) & "÷" & CStr(idIns)
                TextUpdateId(ConnString, "tblMakroKetteCommand", idIns, "MacCom", stOneDArr(n))

                'tblMakroKetteCommandEnum
                'Nicht alle Datensätze mit der gleichen MaccCom, .Nämlich die MaccCom, die umbenannt wurde.
                Dim strMacComAlt As String = arrMacCom(n) & ""
                ' Takes only the enum rows whose MaccComm equals the old command's full key, so
                ' each copied command carries exactly its own values.
                sbQuery =
                    "CREATE TEMPORARY TABLE temp_table As SELECT * FROM 'tblMakroKetteCommandEnum' WHERE MaccComm = @MaccAlt;"
                command.CommandText = sbQuery
                command.Parameters.Clear()
                command.Parameters.AddWithValue("@MaccAlt", strMacComAlt)
                command.ExecuteNonQuery()
                ' REPLACE swaps the old key for the new one, e.g. "MakroKette 42÷Bohren÷17"
                ' becomes "MakroKette 43÷Bohren÷58". @MaccAlt is still bound from the CREATE step
                ' because the parameters are cleared only afterwards.
                sbQuery = "UPDATE temp_table SET MaccComm = REPLACE (MaccComm, @MaccAlt, @MaccNeu);"
                command.CommandText = sbQuery
                command.Parameters.AddWithValue("@MaccNeu", stOneDArr(n))
                command.ExecuteNonQuery()
                command.Parameters.Clear()
                ' Clearing ID keeps the copied rows from carrying the source rows' ID values into
                ' the insert.
                command.CommandText = "UPDATE temp_table SET ID = NULL ;"
                command.ExecuteNonQuery()
                command.CommandText = "INSERT INTO 'tblMakroKetteCommandEnum' SELECT * FROM temp_table;"
                command.ExecuteNonQuery()
                ' Dropping the temporary table on every pass lets the next command create it again
                ' under the same name; otherwise that CREATE would fail.
                command.CommandText = "DROP TABLE temp_table;"
                command.ExecuteNonQuery()
            Next
            cnx.Close()
            If cnx IsNot Nothing Then
                If cnx.State = ConnectionState.Open Then cnx.Close()
            End If
            ' Reloads the chain list so the copy appears.
            MakroKetteEin("TsmMakro")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If cnx IsNot Nothing Then cnx.Close()
            Me.Cursor = Cursors.Default
            MessageBox.Show("MakroKetteCopy: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies the right-clicked node by its text and rebuilds the tree menu's items to fit it.
    ''' </summary>
    Private Sub TreViewMouseDown(sender As Object, e As MouseEventArgs)
        Try
            If e.Clicks <> 0 Then
                If e.Button = MouseButtons.Right And Not IsNothing(TreeViewMKPub.SelectedNode) Then
                    ' Node text is split on "÷". Text without a second part makes the stTree(1)
                    ' access below throw, and the handler reports it.
                    Dim stTree() As Object = TreeViewMKPub.SelectedNode.Text.Split("÷"c)
                    Dim strNode As String
                    ' A dot in the first part marks an enum node; otherwise the node is a command.
                    If InStr(CStr(stTree(0)), ".") > 0 Then
                        strNode = "BefehlEnum"
                    Else
                        strNode = "Befehl"
                    End If
                    ' A second part starting with "MakroKette" overrides both and marks a chain
                    ' node.
                    If "MakroKette" = Microsoft.VisualBasic.Left(CStr(stTree(1)), 10) Then
                        strNode = "MakroKette"
                    End If
                    ContextMenuStripTree.Show(System.Windows.Forms.Cursor.Position)
                    ' Items are cleared and added again on every right-click, so the menu always
                    ' matches the node just classified.
                    ContextMenuStripTree.Items.Clear()
                    Select Case strNode
                        Case "MakroKette"
                            ContextMenuStripTree.Items.Add("MakroKette duplizieren")
                            ContextMenuStripTree.Items.Add("MakroKette löschen")
                            ContextMenuStripTree.Items.Add("Befehl einfügen")
                            ContextMenuStripTree.Items.Add("Expand MakroKette")
                            ContextMenuStripTree.Items.Add("Expand Alles")
                        Case "Befehl"
                            ContextMenuStripTree.Items.Add("Befehl duplizieren")
                            ContextMenuStripTree.Items.Add("Befehl löschen")
                            ContextMenuStripTree.Items.Add("Expand Befehl")
                            ContextMenuStripTree.Items.Add("Expand Alles")
                        Case "BefehlEnum"
                            ContextMenuStripTree.Items.Add("Schrumpfen")
                            ContextMenuStripTree.Items.Add("Schrumpfen Alles")
                        Case Else
                    End Select
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TreViewMouseDown:  " & ex.Message)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Carries out the tree menu's actions using the trimmed "÷" parts of the selected node's text.
    ''' The chain name is always the second part.
    ''' </summary>
    Private Sub ContextMenuStripTree_ItemClicked(ByVal sender As System.Object,
                                                 ByVal e As ToolStripItemClickedEventArgs) _
        Handles ContextMenuStripTree.ItemClicked
        Me.Cursor = Cursors.WaitCursor
        Dim itemCliked As String = e.ClickedItem.ToString
        Dim stTree() As String = TreeViewMKPub.SelectedNode.Text.Split("÷"c)
        ' Trimming removes the spaces around the separators, so the chain name matches the stored
        ' MakroKetteName.
        For n As Integer = 0 To stTree.GetUpperBound(0)
            stTree(n) = Trim(stTree(n))
        Next
        Try
            Select Case itemCliked
                Case "MakroKette duplizieren"
                    Dim strMakroKetteNameAlt As String = stTree(1)
                    Dim Id As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strMakroKetteNameAlt,
                                                         "-x-", "-x-", "ID")
                    MakroKetteCopy(strMakroKetteNameAlt, Id)
                Case "MakroKette löschen"
                    Dim MakroKetteNameLk As String = stTree(1)
                    Dim Id As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNameLk,
                                                         "-x-", "-x-", "ID")
                    ' Uses the same name-ends-with-ID check as the chain-list menu before
                    ' deleting.
                    If Id = CDbl(Microsoft.VisualBasic.Right(MakroKetteNameLk, Len(CStr(Id)))) Then
                        MakroKetteDelete(MakroKetteNameLk, Id)
                    Else
                        MessageBox.Show("Keine MakroKette ausgewählt!!!")
                    End If
                Case "Befehl einfügen"
                    ' Rebuilds the FlpMakroKette panel as an entry form for a new command. The
                    ' form has a read-only ID of 0, the current chain name, and a list of commands
                    ' picked by double-click.
                    Dim flp As FlowLayoutPanel = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0),
                                                       FlowLayoutPanel)
                    flp.Controls.Clear()
                    ' Labels take a fifth of the width and boxes four fifths, each less a margin.
                    ' A 500-pixel panel gives 90 and 380.
                    Dim LblBreite As Long = flp.Width / 5 - 10
                    Dim BoxBreite As Long = flp.Width / 5 * 4 - 20
                    AddLabelflpButt(flp, "LblID", "ID", LblBreite, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flp, "ID", "0", BoxBreite, 30, Color.WhiteSmoke, True, "-x-")
                    AddLabelflpButt(flp, "LblMakroKetteName", "MakroKetteName", LblBreite, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flp, "MakroKetteName", MakroKetteNamePub, BoxBreite, 30, Color.WhiteSmoke, True, "-x-")
                    ' The command name list is loaded only when empty and is released after
                    ' filling the list box, so each use reads it fresh.
                    If IsNothing(CommandNameArr) Then CommNameArray(CommandNameArr)
                    AddLabelflpButt(flp, "LblCommandName", "Befehle: (Dbl Click)", LblBreite, 30, Color.White, "-x-")
                    AddLstBoxflpButt(flp, "LstBefehls", "LstBefehls", BoxBreite, CLng(flp.Height * 0.9), Color.White, True,
                                     "LstBoxDblClick", CommandNameArr)
                    If IsNothing(CommandNameArr) = False Then CommandNameArr = Nothing
                Case "Expand MakroKette"
                    TreeViewMKPub.TopNode.Expand()
                Case "Expand Alles"
                    TreeViewMKPub.ExpandAll()
                Case "Befehl duplizieren"
                    MessageBox.Show("Noch nicht!!!")
                Case "Befehl löschen"
                    Dim flp As FlowLayoutPanel =
                            CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
                    ' Reads the selected command's ID and composite key from text boxes on the
                    ' FlpMakroKette panel. A missing box makes Find(...)(0) throw, and the handler
                    ' reports it.
                    Dim tbID As TextBox = flp.Controls.Find("ID", True)(0)
                    Dim Id As Long = tbID.Text
                    Dim tbBefehlName As TextBox = flp.Controls.Find("BefehlName", True)(0)
                    Dim BefehlName As String = tbBefehlName.Text
                    Dim tbMaccCommId As TextBox = flp.Controls.Find("MaccCommId", True)(0)
                    Dim MaccCommId As String = tbMaccCommId.Text
                    ' The enum rows are removed by exact key before the command row itself is
                    ' removed by ID.
                    DeleteFromTable("tblMakroKetteCommandEnum", "MaccComm", MaccCommId, ConnString)
                    DeleteFromTableId("tblMakroKetteCommand", "ID", CInt(Id), ConnString)
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                    TreeViewMKPub.TopNode.ExpandAll()
                Case "Expand Befehl"
                    TreeViewMKPub.SelectedNode.ExpandAll()
                Case "Schrumpfen"
                    TreeViewMKPub.SelectedNode.Collapse()
                Case "Schrumpfen Alles"
                    TreeViewMKPub.CollapseAll()
                Case Else
            End Select
        Catch ex As Exception
            MessageBox.Show("ContextMenuStripTree_ItemClicked:  " & ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rewrites one custom property in the named configuration of IswModel and returns its resolved
    ''' value, or Nothing if any call throws.
    ''' </summary>
    Public Function EigAdd3(EigName As String, FieldType As Integer, EigWert As String, Oe As Integer,
                            KonfName As String) _
        As String
        Dim myValOut As String
        Dim status As Integer
        Dim myValStr As String

        Try

            Dim swConfigMgr As ConfigurationManager
            swConfigMgr = IswModel.ConfigurationManager
            Dim swCustomPropMgr As CustomPropertyManager
            Dim valOut As String = "-x-"
            Dim valStr As String = "-x-"
            swCustomPropMgr = IswModel.Extension.CustomPropertyManager(KonfName)
            ' Deleting first means Add3 never collides with an existing property of the same name.
            swCustomPropMgr.Delete2(EigName)

            status = swCustomPropMgr.Add3(EigName, FieldType, EigWert, Oe)
            ' Get4 with False reads the value without the cache. valStr receives the resolved
            ' value, and that is what the function returns.
            swCustomPropMgr.Get4(EigName, False, valOut, valStr)
            myValOut = "-x- "
            myValStr = valStr
            If status = 0 Then myValOut = "Success"
            If status = 1 Then myValOut = "Failed to add the custom property"
            If status = 2 Then myValOut = "Existing custom property with the same name has a different type"
            If status = 3 Then myValOut = "Specified value of the custom property does Not match the specified type"

            Return myValStr
        Catch ex As Exception
            MessageBox.Show("EigAdd3:  " & ex.Message)
            Return Nothing
        End Try
    End Function

    Private Sub MyForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape asks for confirmation and then ends the whole application, not just this
            ' form.
            If e.KeyCode = Keys.Escape Then
                Dim iMsg As MsgBoxResult = MsgBox("Do you want to exit?", MsgBoxStyle.YesNo)
                If iMsg = MsgBoxResult.Yes Then Application.Exit()
            End If
        Catch ex As Exception
            MessageBox.Show("Form1_keydown:  " & ex.Message)
        End Try
    End Sub

End Class
