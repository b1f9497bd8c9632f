' Handles the macro-chain editor's controls on this form: it fills a tree from parallel arrays,
' creates labels, text boxes and list boxes inside a flow panel, and saves edits from them to
' database rows. Text boxes and list boxes get their event handlers from a code string. The two
' handlers choose a branch by the sender's Name, write the value with TextUpdateId and then
' rebuild the text of the selected tree node. That node text is a list of fields separated by "÷",
' so the handlers split it, replace some fields and join it again. Most branches read the row ID
' from the "ID" box in the "FlpMakroKette" panel inside flpNestSw, so that panel must exist before
' an edit event fires.
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds Key/Txt as a root of TreeViewMKPub when N is Nothing, otherwise as a child of N, and
    ''' then recurses for every entry whose parent key equals Key. NodeNrArr, EbeneNodeArr and
    ''' NodeTxt are parallel arrays. Example: NodeNrArr = {_, "1", "2", "3"} and EbeneNodeArr = {_,
    ''' "0", "1", "1"}; a call with Key "0" adds "1" under it, then adds "2" and "3" under "1".
    ''' </summary>
    Private Sub FillMakroKetteTree(ByVal Key As String, ByVal Txt As String, ByVal N As TreeNode, ByVal BgName As String, ByVal NodeNrArr As Array, ByVal EbeneNodeArr As Array, ByVal NodeTxt As Array)
        Try
            Dim Node As System.Windows.Forms.TreeNode
            If N Is Nothing Then
                Node = TreeViewMKPub.Nodes.Add(Key, Txt)
            Else
                Node = N.Nodes.Add(Key, Txt)
            End If

            ' Index 0 is never read, and each call scans the whole array again, so children appear
            ' in array order.
            For i As Integer = 1 To NodeNrArr.GetUpperBound(0)
                If EbeneNodeArr(i) = Key Then FillMakroKetteTree(NodeNrArr(i), NodeTxt(i), Node, BgName, NodeNrArr, EbeneNodeArr, NodeTxt)
            Next

        Catch ex As Exception
            MessageBox.Show("FillMakroKetteTree:  " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Creates a fixed-size Arial 10 label of size L by H, because AutoSize is off, and adds it to
    ''' the end of the flow panel.
    ''' </summary>
    Private Sub AddLabelflpButt(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Int64, ByVal H As Int64, ByVal frbBack As Color, ByVal strTextAllign As String)
        Try
            Dim LblBe As New Label With {.Name = Name, .Text = Text, .Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point), .ForeColor = Color.Black, .BackColor = frbBack, .Size = New System.Drawing.Size(L, H), .AutoSize = False, .TextAlign = ContentAlignment.MiddleRight}
            FlowPan.Controls.Add(LblBe)
            ' The comparison is exact and case-sensitive; any other value leaves the text aligned
            ' MiddleRight.
            If strTextAllign = "MiddleCenter" Then LblBe.TextAlign = ContentAlignment.MiddleCenter

        Catch ex As Exception
            MessageBox.Show("AddNeuMakroKetteFlow: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The box's Name matters, because TxtSaveAfterChange chooses its branch by Sender.Name.
    ''' </summary>
    Private Sub AddTextBoxflpButt(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Int64, ByVal H As Int64, ByVal frbBack As Color, ByVal bolReadOnly As Boolean, ByVal CodeAdres As String)
        Try
            Dim TxtBe As New System.Windows.Forms.TextBox With {.Name = Name, .Text = Text, .Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point), .ForeColor = Color.Black, .BackColor = frbBack, .Size = New System.Drawing.Size(L, H), .AutoSize = True, .TextAlign = HorizontalAlignment.Center, .ReadOnly = bolReadOnly}
            ' "YesNoDblClick" wires two handlers: a toggle on double-click and a save when the box
            ' loses focus.
            If CodeAdres = "YesNoDblClick" Then AddHandler TxtBe.DoubleClick, AddressOf YesNoDblClick
            If CodeAdres = "YesNoDblClick" Then AddHandler TxtBe.Leave, AddressOf TxtSaveAfterChange
            If CodeAdres = "TrueFalseDblClick" Then AddHandler TxtBe.DoubleClick, AddressOf TrueFalseDblClick
            If CodeAdres = "TxtSaveAfterChange" Then AddHandler TxtBe.Leave, AddressOf TxtSaveAfterChange
            ' With "SelectedBlatDokumentDblClick" the save runs on double-click instead of Leave;
            ' an unknown CodeAdres adds the box with no handler.
            If CodeAdres = "SelectedBlatDokumentDblClick" Then AddHandler TxtBe.DoubleClick, AddressOf TxtSaveAfterChange
            FlowPan.Controls.Add(TxtBe)
        Catch ex As Exception
            MessageBox.Show("AddTextBoxflpButt: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the new list box, or Nothing if creating or filling it threw, so callers must check
    ''' the result; bolReadOnly is assigned to Enabled, so True leaves the list usable.
    ''' </summary>
    Private Function AddLstBoxflpButt(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Int64, ByVal H As Int64, ByVal frbBack As Color, ByVal bolReadOnly As Boolean, ByVal CodeAdres As String, ByVal arrArToIns As Array) As ListBox

        Dim ListBoxNeu As ListBox = Nothing
        Try
            Dim LstBe As New System.Windows.Forms.ListBox With {.Name = Name, .Text = Text, .Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point), .ForeColor = Color.Black, .BackColor = frbBack, .Size = New System.Drawing.Size(L, H), .AutoSize = False, .Enabled = bolReadOnly}
            If CodeAdres = "LstBoxDblClick" Then AddHandler LstBe.DoubleClick, AddressOf LstBoxDblClick
            If CodeAdres = "SettingSave" Then AddHandler LstBe.DoubleClick, AddressOf SettSaveListBox
            FlowPan.Controls.Add(LstBe)
            ' The items are added after the list is placed in the panel; if AddRange throws, the
            ' empty list stays in the panel but Nothing is returned.
            LstBe.Items.AddRange(arrArToIns)
            ListBoxNeu = LstBe
        Catch ex As Exception
            MessageBox.Show("AddLstBoxflpButt: " & ex.Message)
        End Try
        Return ListBoxNeu
    End Function

    ''' <summary>
    ''' Sender.Name and Sender.Text are read late-bound, so any control with these members can raise
    ''' this handler.
    ''' </summary>
    Private Sub LstBoxDblClick(ByVal Sender As Object, ByVal e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim ObjName As String = Sender.Name 'Objekt Name
            Dim ObjTxt As String = Sender.Text 'Objekt Text

            Select Case ObjName
                Case "LstBefehls"
                    ' For a command double-clicked in the list, three descriptive arrays are
                    ' fetched for that command and handed to BefehlInsert for the current chain
                    ' MakroKetteNamePub.
                    Dim arrEnum As Array = FunArrEnumWert(ObjTxt, 0, "ArrEnum")
                    Dim arrEnumWert As Array = FunArrEnumWert(ObjTxt, 0, "ArrEnumWert")
                    Dim arrTyp As Array = FunArrEnumWert(ObjTxt, 0, "ArrTyp")

                    BefehlInsert(MakroKetteNamePub, ObjTxt, arrEnum, arrEnumWert, arrTyp)
                ' A chosen enum value is written to column EnumWert of tblMakroKetteCommandEnum,
                ' and the selected node is updated to show it.
                Case "LstEnumWert"
                    ' Der Makro Befehl als EnumWert
                    ' Abfrage befehl und EnumWert im Textfeld neuer Befehl
                    Dim textBoxes As Array = flpNestSw.Controls.Find("MaccCommId", True)
                    Dim ID As TextBox = CType(textBoxes(0), TextBox)
                    Dim MaccCommIdText As String = ID.Text
                    Dim MaccCommIdString As String() = Split(MaccCommIdText, "÷")
                    Dim EnumTab As String = MaccCommIdString(1)

                    ' selectierter Treenode
                    Dim TreeNodeText As String = TreeViewMKPub.SelectedNode.Text
                    Dim arrText As String() = Split(TreeNodeText, "÷")

                    ' IDMCC aus MakroKette ID
                    Dim arrFlp As Array = flpNestSw.Controls.Find("FlpMakroKette", True)
                    Dim flpMK As FlowLayoutPanel = CType(arrFlp(0), FlowLayoutPanel)
                    Dim IDMK As TextBox = CType(flpMK.Controls.Find("ID", True)(0), TextBox)
                    ' The row updated is the one named by the ID box, which the option panel fills
                    ' with the selected option's row ID. The box must hold an integer or the save
                    ' is skipped.
                    Dim IDMKLong As Int64 = CType(IDMK.Text, Int64)
                    ' Only the text before the first "÷" of the list entry is stored, after
                    ' trimming.
                    Dim arr As String() = Split(ObjTxt, "÷")
                    Dim EnumWert As String = Trim(arr(0))
                    Dim StrTab As String = Strings.Right(EnumWert, 6)
                    ' Prüfen ob im Textfeld "÷" schon vorhanden ist
                    If InStr(EnumWert, "÷") <> 0 Then
                        MessageBox.Show("Zeichnen '÷' ist nicht zulässig!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If

                    TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IDMKLong, "EnumWert", EnumWert)
                    ' Fields 0 to 5 of the node text are kept, field 6 becomes the new value, and
                    ' " +" is appended as a final field. Example: "a÷12÷x÷T÷y÷P÷old÷ +" becomes
                    ' "a÷12÷x÷T÷y÷P÷neu÷ +". The node text needs at least six fields.
                    TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & EnumWert & "÷ +"
                Case "LstEnumBool"

            End Select
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("LstBoxDblClick:    " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the edited value of a text box when it loses focus (or on double-click, depending on
    ''' how it was wired) and mirrors it into the selected tree node; a missing tree ends the
    ''' handler without saving.
    ''' </summary>
    Private Sub TxtSaveAfterChange(ByVal Sender As Object, ByVal e As EventArgs)

        Me.Cursor = Cursors.WaitCursor
        Try
            If IsNothing(TreeViewMKPub) Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim ObjName As String = Sender.Name    'Objekt Name
            Dim ObjTxt As String = Sender.Text 'Objekt Text

            Select Case ObjName
                ' For these boxes the control name is used directly as the column name in
                ' tblMakroKette, so each box name must match a column.
                Case "MakroKetteText", "SldPrt", "SldAsm", "SldDrw"
                    ' textBoxen in flpNestSw  flpMakroKette
                    Dim arrFlp As Array = flpNestSw.Controls.Find("FlpMakroKette", True)
                    Dim flpMK As FlowLayoutPanel = CType(arrFlp(0), FlowLayoutPanel)
                    Dim IDMK As TextBox = CType(flpMK.Controls.Find("ID", True)(0), TextBox)
                    Dim IDMKLong As Int64 = CType(IDMK.Text, Int64)

                    TextUpdateId(ConnString, "tblMakroKette", IDMKLong, ObjName, ObjTxt)
                    ' selectierter Treenode
                    Dim TreeNodeText As String = TreeViewMKPub.SelectedNode.Text
                    Dim arrText As String() = Split(TreeNodeText, "÷")

                    ' The node text is rebuilt from all five panel boxes, not just the sender, so
                    ' it shows every current value.
                    IDMK = CType(flpMK.Controls.Find("MakroKetteText", True)(0), TextBox)
                    Dim MakroKetteText As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("Bereich", True)(0), TextBox)
                    Dim Bereich As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("SldPrt", True)(0), TextBox)
                    Dim SldPrt As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("SldAsm", True)(0), TextBox)
                    Dim SldAsm As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("SldDrw", True)(0), TextBox)
                    Dim SldDrw As String = IDMK.Text
                    ' Fields 2 to 6 come from the panel text boxes, and the old field 7 (Nutzung)
                    ' is kept, so the node text needs at least eight fields.
                    TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & MakroKetteText & "÷" & Bereich & "÷" & SldPrt & "÷" & SldAsm & "÷" & SldDrw & "÷" & arrText(7)
                ' All four boxes write to the single column "Bereich".
                Case "Bereich1", "Bereich2", "Bereich3", "Bereich4"
                    Dim arrFlp As Array = flpNestSw.Controls.Find("FlpMakroKette", True)
                    Dim flpMK As FlowLayoutPanel = CType(arrFlp(0), FlowLayoutPanel)
                    Dim IDMK As TextBox = CType(flpMK.Controls.Find("ID", True)(0), TextBox)
                    Dim IDMKLong As Int64 = CType(IDMK.Text, Int64)

                    TextUpdateId(ConnString, "tblMakroKette", IDMKLong, "Bereich", ObjTxt)
                    ' selectierter Treenode
                    Dim TreeNodeText As String = TreeViewMKPub.SelectedNode.Text
                    Dim arrText As String() = Split(TreeNodeText, "÷")

                    IDMK = CType(flpMK.Controls.Find("MakroKetteText", True)(0), TextBox)
                    Dim MakroKetteText As String = IDMK.Text
                    ' The value of the chosen box is copied into the main "Bereich" box, so the
                    ' panel and the node show the same value.
                    IDMK = CType(flpMK.Controls.Find(ObjName, True)(0), TextBox)
                    Dim Bereich As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("Bereich", True)(0), TextBox)
                    IDMK.Text = Bereich
                    IDMK = CType(flpMK.Controls.Find("SldPrt", True)(0), TextBox)
                    Dim SldPrt As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("SldAsm", True)(0), TextBox)
                    Dim SldAsm As String = IDMK.Text
                    IDMK = CType(flpMK.Controls.Find("SldDrw", True)(0), TextBox)
                    Dim SldDrw As String = IDMK.Text
                    TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & MakroKetteText & "÷" & Bereich & "÷" & SldPrt & "÷" & SldAsm & "÷" & SldDrw & "÷" & arrText(7)
                ' Sort changes a row of tblMakroKetteCommand, and the whole tree is then rebuilt
                ' with MakroKetteTreeView so the new order appears.
                Case "Sort"
                    Dim arrFlp As Array = flpNestSw.Controls.Find("FlpMakroKette", True)
                    Dim flpMK As FlowLayoutPanel = CType(arrFlp(0), FlowLayoutPanel)
                    Dim IDMK As TextBox = CType(flpMK.Controls.Find("ID", True)(0), TextBox)
                    Dim IDMKLong As Int64 = CType(IDMK.Text, Int64)

                    TextUpdateId(ConnString, "tblMakroKetteCommand", IDMKLong, ObjName, ObjTxt)
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                Case "txtEingabe"
                    ' InStr returns positions, and Or combines them bitwise, so the test is true
                    ' when either string occurs. Example: 3 Or 0 gives 3, which counts as True.
                    If InStr(ObjTxt, "÷") Or InStr(ObjTxt, "0~0") Then
                        MessageBox.Show("Zeichnen '÷' und '0~0' sind nicht zulässig!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If

                    Dim TreeNodeText As String = TreeViewMKPub.SelectedNode.Text
                    Dim arrText As String() = Split(TreeNodeText, "÷")
                    ' Here the row ID is taken from field 1 of the node text, not from the ID box.
                    ' Field 5 names the parameter and field 3 is matched against a table name
                    ' further down; a non-numeric field 1 throws and nothing is saved.
                    Dim IdTab As Int64 = CType(arrText(1), Int64)
                    Dim ProbParam As String = arrText(5)
                    Dim ParamTab As String = arrText(3)

                    ' Every group below performs the same update and rebuild; a parameter in none
                    ' of the lists is only saved if the table check below matches.
                    Select Case ProbParam
                        Case "Eigenschaften Name", "Konfigurationen", "Text1", "Text2", "Text3", "Text4", "Anzeigestatus 1", "Anzeigestatus 2", "Anzeigestatus 3", "Anzeigestatus Teile"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IdTab, "EnumWert", ObjTxt)
                            TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & ObjTxt & "÷ +"
                        Case "Anpassung A0", "Anpassung A1", "Anpassung A2", "Anpassung A3", "Anpassung A4", "Nur Text", "Prefix", "Suffix"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IdTab, "EnumWert", ObjTxt)
                            TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & ObjTxt & "÷ +"
                        Case "Text unten", "Text oben"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IdTab, "EnumWert", ObjTxt)
                            TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & ObjTxt & "÷ +"

                        Case "Welle", "Bohrung", "Pos-X", "Pos-Y", "TableTemplate", "AnchorX", "AnchorY", "Blatt Vorlage", "Min Wert", "Max Wert", "Blattname", "Vorlage Teil", "Vorlage Blech", "Vorlage Bg ohne Bearbeitung", "Vorlage Bg mit Bearbeitung", "Export Unterordner"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IdTab, "EnumWert", ObjTxt)
                            TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & ObjTxt & "÷ +"

                    End Select
                    Select ParamTab
                        Case "Bohrungsassistent Farbe"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", IdTab, "EnumWert", ObjTxt)
                            TreeViewMKPub.SelectedNode.Text = arrText(0) & "÷" & arrText(1) & "÷" & arrText(2) & "÷" & arrText(3) & "÷" & arrText(4) & "÷" & arrText(5) & "÷" & ObjTxt & "÷ +"
                    End Select
            End Select
            Cursor = Cursors.Default

        Catch ex As Exception
            ' The cursor is reset here as well, so an exception does not leave the wait cursor
            ' showing.
            Cursor = Cursors.Default
            MessageBox.Show("TxtSaveAfterChange:    " & ex.Message)
        End Try
    End Sub

End Class
