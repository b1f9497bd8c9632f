' Builds and drives a two-column macro-chain editor inside flpNestSw. MakroKetteTreeView loads
' chain, command and enum rows from the database into a tree on the left, and adds an empty
' FlowLayoutPanel named FlpMakroKette on the right. Each chain's tree is assembled as parallel
' Ref, Bez and Vater arrays keyed by dotted index paths and handed to FillMakroKetteTree.
' Selecting a node runs TreViewMakroKette_AfterSelect, which splits the node text on ÷, decides
' whether the node is a chain, command or enum row, and rebuilds the right panel with matching
' boxes. Both parts share TreeViewMKPub, MakroKetteNamePub and the panel name FlpMakroKette, so
' MakroKetteTreeView must run before any selection can be handled.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SQLite

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "Deklaration"
#End Region

#Region "private Sub Events"


    '''<summary>
    ''' TreViewMakroKette_AfterSelect   rev128
    ''' Nest07 ist zweispaltig, linke Seite TreeView, rechte Seite kontextabhängige Eingabefelder
    '''</summary>
    Private Sub TreViewMakroKette_AfterSelect(sender As Object, e As TreeViewEventArgs)
        ' Set by the enum branch's search loop to record whether the stored value was found among
        ' the list entries.
        Dim find As Boolean
        lstNestSw.Items.Clear()
        Cursor = Cursors.WaitCursor
        Dim KonNameFlp As FlowLayoutPanel
        Try
            ' The node text is a ÷-separated record read purely by position, so every branch
            ' depends on the field order the tree was filled with. A node without a selection or
            ' with too few fields throws, and the outer Catch reports it.
            Dim strArr() As Object = TreeViewMKPub.SelectedNode.Text.Split("÷"c)
            Dim strKontext As String
            ' A dot in the first field marks an enum row, for example "0.2", while a plain number
            ' such as "3" marks a command.
            If InStr(strArr(0), ".") > 0 Then strKontext = "Enum" Else strKontext = "Command"

            ' This test runs after the dot test and overrides it, so a record whose second field
            ' starts with MakroKette is treated as a chain node whatever its first field holds.
            If Strings.Left(strArr(1), 10) = "MakroKette" Then strKontext = "MakroKette"
            ' Field 3 is read for every node type before the branch is chosen, so each node text
            ' needs at least four fields. With fewer, the exception occurs before the panel is
            ' cleared, and the previous boxes stay visible.
            Dim strCommandName As String = strArr(3)
            ' Finds the panel by the name MakroKetteTreeView gave it. If that panel does not
            ' exist, the (0) index throws and the outer Catch reports it.
            KonNameFlp = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
            ' The panel is cleared before the name check below, so a mismatch leaves it empty. The
            ' boxes of the node shown before are disposed.
            Dim alt As Control() = KonNameFlp.Controls.Cast(Of Control).ToArray()
            KonNameFlp.Controls.Clear()
            For Each c As Control In alt
                c.Dispose()
            Next
            ' A sixth of the panel width, less a margin, is used as the unit for label widths. A
            ' 600-pixel panel gives 600 / 6 - 8 = 92, and the result is converted to Long.
            Dim L6 As Long = (KonNameFlp.Width / 6) - 8
            Select Case strKontext
                Case "MakroKette"
                    ' For a chain node, the name sits in field 1. The cursor reset on the early
                    ' return is needed because it skips the reset at the end of the Try.
                    If MakroKetteNamePub <> strArr(1) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Return
                    End If
                    ' Chain records are read as ID, name, text, Bereich, SldPrt, SldAsm, SldDrw
                    ' and Nutzung in fields 0 to 7. A non-numeric field 0 throws into the outer
                    ' Catch.
                    Dim idpk As Integer = CInt(strArr(0))
                    Dim strMakroKetteText As String = strArr(2)
                    Dim strBereich As String = strArr(3)
                    Dim strSldPrt As String = strArr(4)
                    Dim strSldAsm As String = strArr(5)
                    Dim strSldDrw As String = strArr(6)
                    Dim strNutzung As String = strArr(7)
                    AddTextBoxflpButt(KonNameFlp, "ID", CStr(idpk), KonNameFlp.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "MakroKetteName", MakroKetteNamePub, KonNameFlp.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "LblMakroKetteText", "Beschreibung: ", L6, 30, Color.LightGray, True, "")
                    ' The description box fills the row beside its label. With a 600-pixel panel
                    ' it is 600 - 92 - 20 = 488 wide. It is the only box in this branch that
                    ' passes False and TxtSaveAfterChange.
                    AddTextBoxflpButt(KonNameFlp, "MakroKetteText", strMakroKetteText, KonNameFlp.Width - L6 - 20, 30,
                                      Color.White, False, "TxtSaveAfterChange")
                    AddTextBoxflpButt(KonNameFlp, "LblBereich", "Bereich (dblClick)", L6, 30, Color.LightGray, True, "")
                    ' Four fixed choices, Selected, Ansicht, Blatt and Dokument, share the
                    ' SelectedBlatDokumentDblClick behaviour. They are followed by the box that
                    ' shows the stored Bereich value.
                    AddTextBoxflpButt(KonNameFlp, "Bereich1", "Selected", L6, 30, Color.LightGray, True,
                                      "SelectedBlatDokumentDblClick")
                    AddTextBoxflpButt(KonNameFlp, "Bereich2", "Ansicht", L6, 30, Color.LightGray, True,
                                      "SelectedBlatDokumentDblClick")
                    AddTextBoxflpButt(KonNameFlp, "Bereich3", "Blatt", L6, 30, Color.LightGray, True,
                                      "SelectedBlatDokumentDblClick")
                    AddTextBoxflpButt(KonNameFlp, "Bereich4", "Dokument", L6, 30, Color.LightGray, True,
                                      "SelectedBlatDokumentDblClick")
                    AddTextBoxflpButt(KonNameFlp, "Bereich", strBereich, L6, 30, Color.White, True, "")
                    AddTextBoxflpButt(KonNameFlp, "LblSldPrt", "SldPrt (DblClick):", 2 * L6, 30, Color.LightGray, True, "")
                    ' Each Sld value box takes the row width left after a double-width label. With
                    ' a 600-pixel panel it is 600 - 184 - 20 = 396 wide.
                    AddTextBoxflpButt(KonNameFlp, "SldPrt", strSldPrt, KonNameFlp.Width - (2 * L6) - 20, 30, Color.White,
                                      True, "YesNoDblClick")
                    AddTextBoxflpButt(KonNameFlp, "LblSldAsm", "SldAsm (DblClick):", 2 * L6, 30, Color.LightGray, True, "")
                    AddTextBoxflpButt(KonNameFlp, "SldAsm", strSldAsm, KonNameFlp.Width - (2 * L6) - 20, 30, Color.White,
                                      True, "YesNoDblClick")
                    AddTextBoxflpButt(KonNameFlp, "LblSldDrw", "SldDrw (DblClick):", 2 * L6, 30, Color.LightGray, True, "")
                    AddTextBoxflpButt(KonNameFlp, "SldDrw", strSldDrw, KonNameFlp.Width - (2 * L6) - 20, 30, Color.White,
                                      True, "YesNoDblClick")
                    AddTextBoxflpButt(KonNameFlp, "Nutzung", strNutzung, KonNameFlp.Width - 10, 30, Color.LightGray, True, "-x-")

                Case "Command"
                    ' For command and enum nodes, the chain name sits in field 2, not field 1.
                    If MakroKetteNamePub <> strArr(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Return
                    End If
                    Dim idpk As Integer
                    ' A non-numeric ID in field 1 is reported with its raw text, and the method
                    ' returns before any box is added.
                    Try
                        idpk = CInt(strArr(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & strArr(1))
                        Cursor = Cursors.Default
                        Return
                    End Try
                    ' The command identifier is rebuilt from fields 4, 5 and 6, joined with ÷
                    ' again. Field 7 supplies the sort value, which is the only editable box in
                    ' this branch.
                    Dim CommandId As String = strArr(4) & "÷" & strArr(5) & "÷" & strArr(6)
                    Dim strSort As String = strArr(7)
                    AddTextBoxflpButt(KonNameFlp, "ID", CStr(idpk), KonNameFlp.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "MakroKetteName", MakroKetteNamePub, KonNameFlp.Width - 10, 30,
                                      Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "BefehlName", strCommandName, KonNameFlp.Width - 10, 30,
                                      Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "MaccCommId", CommandId, KonNameFlp.Width - 10, 30, Color.LightGray,
                                      True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "Sort", strSort, KonNameFlp.Width - 10, 30, Color.White, False,
                                      "TxtSaveAfterChange")
                Case "Enum"
                    If MakroKetteNamePub <> strArr(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Return
                    End If
                    Dim idpk As Integer
                    Dim strCommArr() As String
                    Dim NRZeile As Integer
                    Try
                        idpk = CInt(strArr(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & strArr(1))
                        Cursor = Cursors.Default
                        Return
                    End Try
                    ' NRZeile is the part after the first dot in field 0. For "0.2" it is 2, and a
                    ' field with no dot would fail on index 1.
                    Try
                        strCommArr = Split(strArr(0), ".", -1, CompareMethod.Binary)
                        NRZeile = CInt(strCommArr(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & strArr(1))
                        Cursor = Cursors.Default
                        Return
                    End Try
                    Dim EnumText As String
                    Try
                        strCommArr = Split(strArr(2), "÷", -1, CompareMethod.Binary)
                        EnumText = strArr(3)
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & strArr(1))
                        Cursor = Cursors.Default
                        Return
                    End Try
                    ' The enum identifier joins fields 2 to 4 with ÷. Field 3 also serves as the
                    ' enum text and as the command name.
                    Dim MccEnumId As String = strArr(2) & "÷" & strArr(3) & "÷" & strArr(4)
                    Dim strEnumCommandName As String = strArr(3)
                    Dim strSort As String = strArr(5)
                    Dim strTypEingabefeld As String = strArr(6)
                    Dim strEingabeFeld As String = strArr(7)
                    AddTextBoxflpButt(KonNameFlp, "ID", CStr(idpk), KonNameFlp.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "MaccCommId", MccEnumId, KonNameFlp.Width - 10, 30, Color.LightGray,
                                      True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "CommendName", strEnumCommandName, KonNameFlp.Width - 10, 30,
                                      Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(KonNameFlp, "TxtBoxEnum", strSort, KonNameFlp.Width - 10, 30, Color.LightGray,
                                      True, "-x-")

                    ' FunArrEnumWert is queried with the same enum text and row number, and a
                    ' different selector each time. Only the ArrEnumWert result fills the list
                    ' below.
                    Dim arrEnumWert As Array = FunArrEnumWert(EnumText, NRZeile, "ArrEnum")
                    Dim arrEnumNrWert As Array = FunArrEnumWert(EnumText, NRZeile, "ArrEnumWert")
                    Dim arrEnumTyp As Array = FunArrEnumWert(EnumText, NRZeile, "ArrTyp")

                    ' The value list takes 70 percent of the panel height. For example, a
                    ' 500-pixel panel gives a 350-pixel list.
                    Dim LstEnumWert As ListBox = AddLstBoxflpButt(KonNameFlp, "LstEnumWert", "LstEnumWert",
                                                                  KonNameFlp.Width - 10, KonNameFlp.Height * 0.7,
                                                                  Color.White, True, "LstBoxDblClick", arrEnumNrWert)
                    ' Asks WertStrAuslesen for the EnumWert column of tblMakroKetteCommandEnum,
                    ' passing the enum identifier for MaccComm and field 5 for Enum.
                    Dim strEnumWert As String = WertStrAuslesen(ConnString, "tblMakroKetteCommandEnum", "MaccComm",
                                                                MccEnumId, "Enum", strArr(5), "EnumWert")

                    ' Each list entry is compared by its part before the first ÷. With entries
                    ' "0÷Aus" and "1÷Ein" and a stored value of "1", index 1 is selected.
                    For I = 0 To LstEnumWert.Items.Count - 1
                        Dim strArrX() As String = Split(LstEnumWert.Items(I), "÷", -1, CompareMethod.Binary)
                        find = False
                        If strArrX(0) = strEnumWert Then
                            LstEnumWert.SelectedIndex = I
                            find = True
                            Exit For
                        End If
                    Next
                    ' A stored value that matches no entry is appended and selected, so the
                    ' current value is always visible. A stored "5" would be added as a new last
                    ' line.
                    If find = False Then
                        LstEnumWert.Items.Add(strEnumWert)
                        LstEnumWert.SelectedIndex = LstEnumWert.Items.Count - 1
                    End If
                    ' TextBoxEnumText builds the input text from the sort value and the command
                    ' name. The result goes into a 40-pixel-high box.
                    Dim strText As String = TextBoxEnumText(strSort, strEnumCommandName)
                    AddTextBoxflpButt(KonNameFlp, "txtEingabe", strText, KonNameFlp.Width - 10, 40, Color.White, False,
                                      "TxtSaveAfterChange")
            End Select

            ' The window title is rewritten on every selection with the user, the computer, the
            ' start path and intEspMonth and intEspJahr.
            Me.Text = "MakroBox08:   Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "   AppPath: " &
                      Application.StartupPath & "     Espire Date: " & intEspMonth & "/" & intEspJahr
            ' lstNestSw was cleared at the start, so this selects the last line added since then.
            ' If no line was added, the index becomes -1 and nothing is selected.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("TreViewMakroKette_AfterSelect:  " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Subs Ini"

    '''<summary>
    ''' AddNeuMakroKetteflpButt   rev12
    ''' FormNest07
    '''</summary>
    Private Sub AddNeuMakroKetteflpButt(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String,
                                        ByVal L As Long, ByVal H As Long, ByVal frbBack As Color)
        ' Creates a flat button of L by H pixels with a 3-pixel blue border and appends it to the
        ' given panel. Any error is shown in a message box instead of being raised.
        Try
            Dim btn As New Button With {
                .Name = Name,
                .Text = Text,
                .Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point),
                .ForeColor = Color.Black,
                .BackColor = frbBack,
                .Size = New Size(L, H)
            }
            With btn
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderSize = 3
                .FlatAppearance.BorderColor = Color.Blue
                FlowPan.Controls.Add(btn)
            End With
        Catch ex As Exception
            MessageBox.Show("AddNeuMakroKetteflpButt: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Sub FlpMakroKette"

    '''<summary>
    '''  Form Nest07
    ''' </summary>
    Private Sub MakroKetteTreeView(ByVal strFieldName As String, ByVal strFieldWert As String)
        ''TreeView1

        flpNestSw.Controls.Clear()

        ' flpNestSw is emptied first, so each call replaces the whole editor with a new tree and
        ' panel.
        Dim TreeView1 As New TreeView
        With TreeView1
            flpNestSw.Controls.Add(TreeView1)
            .Name = "TreeMakroKette"
            ' The tree takes half the container width less 4. A 1000-pixel container gives 1000 /
            ' 5 * 2.5 - 4 = 496.
            .Width = flpNestSw.Width / 5 * 2.5 - 4
            .Height = flpNestSw.Height - 12
            .Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
            .ContextMenuStrip = ContextMenuStripTree
        End With

        ' The handlers are attached before any node exists. AfterSelect depends on TreeViewMKPub,
        ' which is assigned right after.
        AddHandler TreeView1.AfterSelect, AddressOf TreViewMakroKette_AfterSelect
        AddHandler TreeView1.MouseDown, AddressOf TreViewMouseDown

        Me.TreeViewMKPub = TreeView1

        Dim FlpMakroKette As New FlowLayoutPanel
        With FlpMakroKette
            flpNestSw.Controls.Add(FlpMakroKette)
            ' AfterSelect finds this panel by this exact name, so renaming it breaks every
            ' selection.
            .Name = "FlpMakroKette"
            ' The panel starts just right of the midpoint and is 16 pixels narrower than half. A
            ' 1000-pixel container gives Left 508 and width 484.
            .Left = flpNestSw.Width / 5 * 2.5 + 8
            .Top = 4
            .Width = flpNestSw.Width / 5 * 2.5 - 16
            .Height = flpNestSw.Height - 12
            .BackColor = Color.White
            .AutoScroll = True

        End With
        Try
            Cursor = Cursors.WaitCursor
            lstNestSw.Items.Clear()
            Dim strArr() As String
            Dim strMakroKetteName As String = ""
            Dim strMacCom As String = ""

            Dim arrIDNode = ArrayFillAlles(ConnString, "tblMakroKette", "ID", strFieldName, strFieldWert, "-x-", "-x-", "ID")

            Dim arrMakroKetteNameNode = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteName", strFieldName,
                                                       strFieldWert, "-x-", "-x-", "ID")
            Dim arrMakroKetteTextNode = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteText", strFieldName,
                                                       strFieldWert, "-x-", "-x-", "ID")
            Dim arrBereichNode = ArrayFillAlles(ConnString, "tblMakroKette", "Bereich", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldPrtNode = ArrayFillAlles(ConnString, "tblMakroKette", "SldPrt", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldAsmNode = ArrayFillAlles(ConnString, "tblMakroKette", "SldAsm", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldDrwNode = ArrayFillAlles(ConnString, "tblMakroKette", "SldDrw", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrNutzungNode = ArrayFillAlles(ConnString, "tblMakroKette", "Nutzung", strFieldName, strFieldWert, "-x-", "-x-", "ID")


            Dim NewRef As Integer
            Dim Vater(0) As String

            ' Each pass builds one chain's tree. A result whose upper bound is -1 skips the loop,
            ' and no chain is drawn.
            For I = 0 To arrIDNode.GetUpperBound(0)

                ' NewRef is the running index into Ref and Bez for the current chain. It restarts
                ' at 0, the slot of the chain node itself.
                NewRef = 0
                strMakroKetteName = arrMakroKetteNameNode(I)

                Dim Bez(0) As String
                Dim Ref(0) As String
                Ref(0) = I

                ' The command columns are filtered by chain name and ordered by Sort, so index n
                ' lines up across the five arrays and follows the chain's command order.
                Dim arrCommandID = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName", strMakroKetteName,
                                                  "-x-", "-x-", "Sort")
                Dim arrMakroKetteNameCommand = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MakroKetteName",
                                                              "MakroKetteName", strMakroKetteName, "-x-", "-x-",
                                                              "Sort") ' sortier nach sort gibt Reihenfolge
                Dim arrCommandName = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName", "MakroKetteName",
                                              strMakroKetteName, "-x-", "-x-",
                                              "Sort") ' sortier nach sort gibt Reihenfolge, liefert commandname
                Dim arrMacCom = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName", strMakroKetteName,
                                               "-x-", "-x-",
                                               "Sort") ' sortier nach sort gibt Reihenfolge, liefert MacCom
                Dim arrSort = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", strMakroKetteName,
                                             "-x-", "-x-",
                                             "Sort") ' sortier nach sort gibt Reihenfolge, liefert sort

                ' The chain node text is built as
                ' ID÷name÷text÷Bereich÷SldPrt÷SldAsm÷SldDrw÷Nutzung. This is the eight-field
                ' layout the chain branch of AfterSelect reads.
                Dim strEnumNode As String = arrIDNode(I) & "÷" & arrMakroKetteNameNode(I) & "÷" &
                                            arrMakroKetteTextNode(I) & "÷" & arrBereichNode(I) & "÷" &
                                            arrSldPrtNode(I) & "÷" & arrSldAsmNode(I) & "÷" & arrSldDrwNode(I) & "÷" &
                                            arrNutzungNode(I)
                Bez(0) = strEnumNode
                For n = 0 To arrCommandID.GetUpperBound(0)
                    NewRef = NewRef + 1

                    strMacCom = arrMacCom(n)
                    ' The enum rows of command n are looked up by its MacCom value and ordered by
                    ' ID, so index m lines up across these five arrays.
                    Dim arrIDMakroKetteCommandEnum = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "ID",
                                                                    "MaccComm", strMacCom, "-x-", "-x-", "ID")
                    Dim arrMaccComm = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "MaccComm", "MaccComm",
                                                     strMacCom, "-x-", "-x-", "ID")
                    Dim arrEnum = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", strMacCom,
                                                 "-x-", "-x-", "ID")
                    Dim arrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm",
                                                     strMacCom, "-x-", "-x-", "ID")
                    Dim arrEnumBool = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm",
                                                     strMacCom, "-x-", "-x-", "ID")

                    ' Ref grows by one slot per command and per enum row, and Bez grows with it,
                    ' so both arrays always have the same length.
                    ReDim Preserve Ref(NewRef)
                    Ref(NewRef) = I & "." & n

                    ReDim Preserve Bez(NewRef)
                    ' Command text is n÷ID÷chain name÷command name÷MacCom÷Sort.
                    Bez(NewRef) = n & "÷" & arrCommandID(n) & "÷" & arrMakroKetteNameCommand(n) & "÷" & arrCommandName(n) _
                    & "÷" & arrMacCom(n) & "÷" & arrSort(n)
                    For m = 0 To arrIDMakroKetteCommandEnum.GetUpperBound(0)
                        NewRef = NewRef + 1
                        ReDim Preserve Ref(NewRef)
                        ' The key path gets a third segment for enum rows. For example, enum 0 of
                        ' command 1 in chain 0 is keyed "0.1.0".
                        Ref(NewRef) = I & "." & n & "." & m
                        ReDim Preserve Bez(NewRef)
                        ' Enum text is n.m÷ID÷MaccComm÷Enum÷EnumWert÷EnumBool. The dotted first
                        ' field is what AfterSelect uses to spot enum nodes.
                        Bez(NewRef) = n & "." & m & "÷" & arrIDMakroKetteCommandEnum(m) & "÷" & arrMaccComm(m) & "÷" _
                        & arrEnum(m) & "÷" & arrEnumWert(m) & "÷" & arrEnumBool(m)

                    Next

                Next

                ' Vater is resized to match Ref, so each key has a parent entry at the same index.
                ReDim Preserve Vater(Ref.GetUpperBound(0))

                For n = 0 To Ref.GetUpperBound(0)

                    ' The parent key is the path without its last segment: "0.1.0" gives "0.1",
                    ' and "0.1" gives "0". A one-segment key such as "0" makes the loop run zero
                    ' times, so the chain node is its own parent.
                    strArr = Split(Ref(n), ".", -1, CompareMethod.Binary)
                    Vater(n) = strArr(0)

                    For m = 1 To strArr.GetUpperBound(0) - 1
                        Vater(n) = Vater(n) & "." & strArr(m)

                    Next
                Next
                If I >= 0 Then
                    ' The chain index, node text, chain name and the three parallel arrays are
                    ' passed on together so the chain's nodes can be built and linked by their
                    ' keys.
                    FillMakroKetteTree(CStr(I), strEnumNode, Nothing, arrMakroKetteNameNode(I), Ref, Vater, Bez)
                End If

            Next
            ' A blank line is added and selected so the status list ends on an empty entry after
            ' loading.
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            ' Every chain loaded is expanded; with none loaded there is nothing to expand.
            TreeViewMKPub.ExpandAll()


        Catch ex As Exception
            ' A database or tree failure stops loading the remaining chains. Chains already added
            ' stay in the tree.
            MessageBox.Show("MakroKetteTreeView:  " & ex.Message)
        End Try
        ' The cursor reset sits outside the Try, so it runs both after a normal load and after an
        ' error.
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
