Imports System.Reflection

''' <summary>J15 chain right-click menu, J16 tree editor, J17 tree right-click menu (with "BlechStepSave" in the command list).</summary>
Public Class ChainEditTests

    ''' <summary>
    ''' Environ returns "" for an unset variable, so a user name the process already has is kept.
    ''' Setting it on the process environment makes later Environ reads in this process see
    ''' "Tester".
    ''' </summary>
    Public Sub New()
        ' The program names its placeholder rows after the Windows user; give the test process one.
        If Environ("USERNAME") = "" Then Environment.SetEnvironmentVariable("USERNAME", "Tester")
    End Sub

    ''' <summary>
    ''' GetMethod matches the exact runtime type of e, so each args type reaches the On… overload
    ''' that takes it. If no non-public instance method has that name and parameter type, GetMethod
    ''' gives Nothing and the call throws NullReferenceException, so a misspelt handler fails the
    ''' test at once.
    ''' </summary>
    Private Shared Sub Raise(Target As Object, Method As String, e As EventArgs)
        Target.GetType().GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(Target, {e})
        ' Pumps the message queue so that work the handler posts is done before the caller
        ' asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks an entry of the chain button's right-click menu for this chain.</summary>
    Private Shared Sub ChainMenu(h As Harness, ChainName As String, Entry As String)
        ' The chain the menu acts on is handed over through this field before the click, and the
        ' clicked item carries only the entry text.
        h.SetField("MakroKetteNamePub", ChainName)
        ' The item is a fresh ToolStripMenuItem that is not in the menu, so the test relies on the
        ' handler picking the action by the item's Text alone.
        Raise(h.Field("_ContextMenuMakroKette"), "OnItemClicked", New ToolStripItemClickedEventArgs(New ToolStripMenuItem(Entry)))
    End Sub

    ''' <summary>Right-clicks a tree node and clicks the entry of the menu built for it.</summary>
    Private Shared Function TreeMenu(h As Harness, Node As TreeNode, Entry As String) As String()
        Dim tree = Node.TreeView
        tree.SelectedNode = Node
        ' The node is selected before the right-button MouseDown at (0,0), so the menu built here
        ' depends on the selected node and not on the mouse position.
        Raise(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Dim menu = CType(h.Field("_ContextMenuStripTree"), ContextMenuStrip)
        ' Entry texts are taken before the click, because the click may change the tree. Returning
        ' them lets tests assert which entries each kind of node gets.
        Dim entries = menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
        ' Single throws when the entry is absent or listed twice, so a wrong entry text fails the
        ' test instead of clicking nothing.
        Raise(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = Entry)))
        menu.Close()
        Return entries
    End Function

    Private Shared Function Tree(h As Harness) As TreeView
        Return CType(h.Field("TreeViewMKPub"), TreeView)
    End Function

    Private Shared Sub SelectNode(h As Harness, Node As TreeNode)
        ' Setting SelectedNode raises the tree's selection events, and DoEvents lets the editor
        ' panel finish updating before the caller reads its boxes.
        Tree(h).SelectedNode = Node
        Application.DoEvents()
    End Sub

    ''' <summary>Types into a box of the editor panel and leaves it.</summary>
    Private Shared Sub TypeAndLeave(h As Harness, Box As String, Text As String)
        Dim b = h.Find(Of TextBox)(Box)
        ' The text is set in code and Leave is raised directly, because no focus moves in the test
        ' and the editor stores a value when its box is left.
        b.Text = Text
        Raise(b, "OnLeave", EventArgs.Empty)
    End Sub

    Private Shared Function Count(h As Harness, Sql As String) As Long
        ' Single demands exactly one result row, and column 0 holds the count that CLng converts.
        Return CLng(h.Rows(Sql).Single()(0))
    End Function

    ''' <summary>Rows of the chain, command and option tables, as "chains/commands/options".</summary>
    Private Shared Function Sizes(h As Harness) As String
        ' Counts are joined in a fixed table order. For example, "1/1/3" means one chain holding
        ' one command that has three options.
        Return String.Join("/", {"tblMakroKette", "tblMakroKetteCommand", "tblMakroKetteCommandEnum"}.Select(Function(t) Count(h, "SELECT count(*) FROM " & t)))
    End Function

    ''' <summary>A chain made by the program's own code holding these commands with their default options.</summary>
    Private Shared Function ChainWith(h As Harness, Nutzung As String, ParamArray Commands As String()) As String
        ' With 0L as the first argument a new chain is stored. The duplicate test reads "Yes",
        ' "No", "Yes", "Blatt" and Nutzung back as SldPrt, SldAsm, SldDrw, Bereich and Nutzung.
        h.Call("MakroKetteSave", 0L, "Kette", "Yes", "No", "Yes", "Blatt", Nutzung)
        ' The duplicate test shows that the name set here has the form "MakroKette " followed by
        ' the chain's row ID.
        Dim name = CStr(h.Field("MakroKetteNamePub"))
        For Each c In Commands
            ' FunArrEnumWert with index 0 supplies the option names, values and types, so the rows
            ' match those the program inserts for a new command. "Bemassung Pfeile Typ" alone
            ' yields three option rows, as "1/1/3" shows elsewhere.
            h.Call("BefehlInsert", name, c, h.Call("FunArrEnumWert", c, 0, "ArrEnum"),
                   h.Call("FunArrEnumWert", c, 0, "ArrEnumWert"), h.Call("FunArrEnumWert", c, 0, "ArrTyp"))
        Next
        Return name
    End Function

    ''' <summary>Such a chain, opened in the tree editor by "Makro anpassen".</summary>
    Private Shared Function Edit(h As Harness, ParamArray Commands As String()) As String
        ' Nutzung "0" is used because the editor tests only need a chain to open.
        Dim name = ChainWith(h, "0", Commands)
        ChainMenu(h, name, "Makro anpassen")
        Return name
    End Function

    ' ---------------------------------------------------------------- J15 chain right-click menu

    <Fact>
    Public Sub ChainMenuDuplicatesChainWithCommandsAndOptions()
        Using h As New Harness()
            Dim old = ChainWith(h, "4", "Bemassung Text", "Bemassung Pfeile Typ")
            ' One option gets a non-default value, so an equal option list proves the options were
            ' copied and not rebuilt from defaults.
            h.SetOption(old, "Prefix", "<MOD-DIAM>")
            ChainMenu(h, old, "Makro duplizieren")

            Dim copy = CStr(h.Field("MakroKetteNamePub"))
            Dim row = h.Rows("SELECT ID, MakroKetteText, SldPrt, SldAsm, SldDrw, Bereich, Nutzung FROM tblMakroKette WHERE MakroKetteName = '" & copy & "'").Single()
            ' The copy is named after its own new ID. Its description is "Kette ", then the number
            ' taken from the old name, then a space; old "MakroKette 3" gives a description
            ' starting "Kette 3 ".
            Assert.Equal("MakroKette " & CStr(row(0)), copy)
            Assert.StartsWith("Kette " & old.Split(" "c)(1) & " ", CStr(row(1)))
            ' Document types and scope are carried over, but Nutzung reads "0" although the source
            ' chain had "4".
            Assert.Equal({"Yes", "No", "Yes", "Blatt", "0"}, row.Skip(2).Select(Function(v) CStr(v)).ToArray())
            Dim oldCmds = h.Rows("SELECT CommandName, Sort FROM tblMakroKetteCommand WHERE MakroKetteName = '" & old & "' ORDER BY ID")
            Dim newCmds = h.Rows("SELECT CommandName, Sort, MacCom, ID FROM tblMakroKetteCommand WHERE MakroKetteName = '" & copy & "' ORDER BY ID")
            ' Commands are compared as name/Sort pairs in ID order, so both their order and their
            ' Sort values must survive the copy.
            Assert.Equal(oldCmds.Select(Function(r) r(0) & "/" & r(1)), newCmds.Select(Function(r) r(0) & "/" & r(1)))
            For Each c In newCmds
                ' Each copied command's MacCom key is the copy's name, the command name and the
                ' new command ID, joined by "÷". Options then hang on keys of the copy and not of
                ' the source.
                Assert.Equal(copy & "÷" & CStr(c(0)) & "÷" & CStr(c(3)), CStr(c(2)))
            Next
            ' Options reach a chain only through the join from MaccComm to MacCom, so options left
            ' under the old keys would not be counted for the copy.
            Dim opts = Function(n As String) h.Rows("SELECT e.Enum, e.EnumWert, e.EnumBool FROM tblMakroKetteCommandEnum e JOIN tblMakroKetteCommand c ON e.MaccComm = c.MacCom WHERE c.MakroKetteName = '" & n & "' ORDER BY e.ID").Select(Function(r) String.Join("|", r)).ToArray()
            ' The three options of "Bemassung Pfeile Typ" and five of "Bemassung Text" give eight.
            Assert.Equal(8, opts(copy).Length)
            Assert.Equal(opts(old), opts(copy))
            Assert.Contains("Prefix|<MOD-DIAM>| .", opts(copy))
            ' The copy of a chain without commands has none either.
            ChainMenu(h, ChainWith(h, "0"), "Makro duplizieren")
            Assert.Empty(h.Rows("SELECT ID FROM tblMakroKetteCommand WHERE MakroKetteName = '" & CStr(h.Field("MakroKetteNamePub")) & "'"))
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ChainMenuRemovesOnlyThatChainAfterYes()
        Using h As New Harness()
            ' BuildPresets fills the database with more than ten chains, as asserted below, so
            ' names such as "MakroKette 10" exist next to "MakroKette 1".
            h.BuildPresets()
            Dim before = Count(h, "SELECT count(*) FROM tblMakroKette")
            ' The "÷" right after the name keeps keys of "MakroKette 10" out of the LIKE pattern,
            ' so this counts the options of every other chain.
            Dim others = Count(h, "SELECT count(*) FROM tblMakroKetteCommandEnum WHERE MaccComm NOT LIKE 'MakroKette 1÷%'")
            Assert.True(before > 10)
            ' Queues Yes as the answer to the confirmation that the removal asks for.
            h.Answer(DialogResult.Yes)
            ChainMenu(h, "MakroKette 1", "Makro entfernen")

            Assert.Contains("MakroKette: MakroKette 1", h.Dialogs.Last())
            Assert.Equal(before - 1, Count(h, "SELECT count(*) FROM tblMakroKette"))
            Assert.Equal(0, Count(h, "SELECT count(*) FROM tblMakroKette WHERE MakroKetteName = 'MakroKette 1'"))
            Assert.Equal(0, Count(h, "SELECT count(*) FROM tblMakroKetteCommand WHERE MakroKetteName = 'MakroKette 1'"))
            Assert.Equal(others, Count(h, "SELECT count(*) FROM tblMakroKetteCommandEnum"))
            Assert.Null(h.Find(Of Button)("MakroKette 1"))
            ' The button of "MakroKette 10" survives, which shows the removal matches the whole
            ' name and not a prefix.
            Assert.NotNull(h.Find(Of Button)("MakroKette 10"))
        End Using
    End Sub

    <Fact>
    Public Sub ChainRemoveAnsweredNoOrCancelChangesNothing()
        Using h As New Harness()
            Dim name = ChainWith(h, "0", "Bemassung Pfeile Typ")
            ' Both refusals are tried on the same chain, and each must leave the tables as they
            ' were.
            For Each answer In {DialogResult.No, DialogResult.Cancel}
                h.Answer(answer)
                ChainMenu(h, name, "Makro entfernen")
                Assert.Equal("Keine Änderungen!", CStr(h.Status.Items(h.Status.Items.Count - 1)))
            Next
            ' One confirmation appears per attempt.
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Equal("1/1/3", Sizes(h))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveRefusesChainNameNotEndingInItsId()
        Using h As New Harness()
            ChainWith(h, "0", "Bemassung Pfeile Typ")
            ' A button left from a chain that is gone: its name finds no ID.
            ChainMenu(h, "MakroKette 7", "Makro entfernen")
            ' Each dialog text is cut at ": " and its last part kept, which leaves only the
            ' message itself.
            Assert.Equal({"Kein MakroKette ausgewählt!!!"}, h.Dialogs.Select(Function(d) d.Split({": "}, StringSplitOptions.None).Last()))
            Assert.Equal("1/1/3", Sizes(h))
        End Using
    End Sub

    ' ---------------------------------------------------------------- J16 tree editor

    <Fact>
    Public Sub TreeEditorStoresChainDescriptionScopeAndDocumentTypes()
        Using h As New Harness()
            Dim name = ChainWith(h, "3", "Bemassung Pfeile Typ")
            ChainMenu(h, name, "Makro anpassen")
            ' Editing one chain shows exactly one root node, which Single checks.
            Dim root = Tree(h).Nodes.Cast(Of TreeNode).Single()
            SelectNode(h, root)
            Assert.Equal("Kette", h.Find(Of TextBox)("MakroKetteText").Text)
            Assert.Equal("Blatt", h.Find(Of TextBox)("Bereich").Text)
            Assert.Equal("3", h.Find(Of TextBox)("Nutzung").Text)

            TypeAndLeave(h, "MakroKetteText", "Neue Beschreibung")
            ' Double-clicking Bereich2 changes the scope; the stored row below shows "Blatt"
            ' becoming "Ansicht".
            Raise(h.Find(Of TextBox)("Bereich2"), "OnDoubleClick", EventArgs.Empty)
            Dim prt = h.Find(Of TextBox)("SldPrt")
            ' A double-click flips the document-type box, here "Yes" to "No" for SldPrt and "No"
            ' to "Yes" for SldAsm, and Leave stores it. SldDrw is left as "Yes".
            Raise(prt, "OnDoubleClick", EventArgs.Empty)
            Raise(prt, "OnLeave", EventArgs.Empty)
            Dim asm = h.Find(Of TextBox)("SldAsm")
            Raise(asm, "OnDoubleClick", EventArgs.Empty)
            Raise(asm, "OnLeave", EventArgs.Empty)

            Assert.Equal({"Neue Beschreibung", "No", "Yes", "Yes", "Ansicht", "3"},
                         h.Rows("SELECT MakroKetteText, SldPrt, SldAsm, SldDrw, Bereich, Nutzung FROM tblMakroKette").Single().Select(Function(v) CStr(v)).ToArray())
            ' The node keeps all its fields: selecting it again shows what is stored.
            SelectNode(h, root.Nodes(0))
            SelectNode(h, root)
            Assert.Equal("Ansicht", h.Find(Of TextBox)("Bereich").Text)
            Assert.Equal("Yes", h.Find(Of TextBox)("SldAsm").Text)
            Assert.Equal("3", h.Find(Of TextBox)("Nutzung").Text)
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub CommandSortChangeIsStoredAndReordersTree()
        Using h As New Harness()
            Edit(h, "Bemassung Text", "Bemassung Pfeile Typ")
            Dim second = Tree(h).Nodes(0).Nodes(1)
            Assert.Contains("÷Bemassung Pfeile Typ÷", second.Text)
            SelectNode(h, second)
            ' The second inserted command shows Sort 10.
            Assert.Equal("10", h.Find(Of TextBox)("Sort").Text)
            ' Sort 1 sorts below the first command's value, so after the store the commands swap
            ' places in the tree.
            TypeAndLeave(h, "Sort", "1")

            Assert.Equal("1", CStr(h.Rows("SELECT Sort FROM tblMakroKetteCommand WHERE CommandName = 'Bemassung Pfeile Typ'").Single()(0)))
            Dim commands = Tree(h).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split("÷"c)(3))
            Assert.Equal({"Bemassung Pfeile Typ", "Bemassung Text"}, commands)
        End Using
    End Sub

    <Fact>
    Public Sub OptionNodeStoresChoiceAndFreeTextAndRefusesSeparators()
        Using h As New Harness()
            Edit(h, "BlechStepSave")
            Dim command = Tree(h).Nodes(0).Nodes(0)
            ' Option nodes are found by their sixth "÷" field, which holds the option name; the
            ' seventh holds the value, as the check on the node text shows.
            Dim optionNode = Function(o As String) command.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.Split("÷"c)(5) = o)
            Dim stored = Function(o As String) CStr(h.Rows("SELECT EnumWert FROM tblMakroKetteCommandEnum WHERE Enum = '" & o & "'").Single()(0))

            ' A choice list: the stored value is selected, a double-click stores another choice.
            SelectNode(h, optionNode("STEP erstellen"))
            Dim list = h.Find(Of ListBox)("LstEnumWert")
            ' Each list entry is the value, "÷", then a label; the stored "True" makes the first
            ' entry selected.
            Assert.Equal({"True÷ Wahr", "False÷ Falsch"}, list.Items.Cast(Of String))
            Assert.Equal(0, list.SelectedIndex)
            list.SelectedIndex = 1
            ' A double-click stores the selected entry's value, and the option node's text is
            ' updated with it.
            Raise(list, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("False", stored("STEP erstellen"))
            Assert.Equal("False", optionNode("STEP erstellen").Text.Split("÷"c)(6))

            ' A free-text option: stored on leave; "÷" and "0~0" are refused.
            SelectNode(h, optionNode("Export Unterordner"))
            Assert.Equal("Unterordner eingeben", h.Find(Of TextBox)("txtEingabe").Text)
            TypeAndLeave(h, "txtEingabe", "Teile")
            Assert.Equal("Teile", stored("Export Unterordner"))
            ' Refused input leaves the stored "Teile" in place, and each refusal shows one dialog.
            For Each bad In {"a÷b", "0~0"}
                TypeAndLeave(h, "txtEingabe", bad)
                Assert.Equal("Teile", stored("Export Unterordner"))
            Next
            Assert.Equal(2, h.Dialogs.Where(Function(d) d.Contains("'÷' und '0~0' sind nicht zulässig")).Count())

            ' A stored value that the list does not hold is added to it and selected.
            SelectNode(h, command)
            SelectNode(h, optionNode("Export Unterordner"))
            list = h.Find(Of ListBox)("LstEnumWert")
            Assert.Equal(4, list.Items.Count)
            Assert.Equal("Teile", list.SelectedItem)
            ' Text that a choice-only option does not take is not stored.
            SelectNode(h, optionNode("Neues Teil öffnen"))
            ' "Neues Teil öffnen" accepts only its choices, so typed text leaves "False" stored.
            TypeAndLeave(h, "txtEingabe", "Vielleicht")
            Assert.Equal("False", stored("Neues Teil öffnen"))
        End Using
    End Sub

    ' ---------------------------------------------------------------- J17 tree right-click menu

    <Fact>
    Public Sub TreeMenuInsertsCommandFromListAtEndWithDefaultOptions()
        Using h As New Harness()
            Dim name = Edit(h, "Bemassung Text")
            Dim entries = TreeMenu(h, Tree(h).Nodes(0), "Befehl einfügen")
            ' This is the menu for a chain root node; command and option nodes get other entries
            ' in the tests below.
            Assert.Equal({"MakroKette duplizieren", "MakroKette löschen", "Befehl einfügen", "Expand MakroKette", "Expand Alles"}, entries)
            Dim list = h.Find(Of ListBox)("LstBefehls")
            Assert.Equal(26, list.Items.Count)
            ' Both sides are sorted, so only the set of commands is compared and not their order
            ' in the list.
            Assert.Equal(Harness.Commands.Keys.OrderBy(Function(k) k), list.Items.Cast(Of String).OrderBy(Function(k) k))
            list.SelectedItem = "BlechStepSave"
            Raise(list, "OnDoubleClick", EventArgs.Empty)

            Dim cmd = h.Rows("SELECT MacCom, Sort, ID FROM tblMakroKetteCommand WHERE CommandName = 'BlechStepSave' AND MakroKetteName = '" & name & "'").Single()
            ' The inserted command is placed after the existing one with Sort 10.
            Assert.Equal("10", CStr(cmd(1)))
            ' SQLite's || joins each stored option into the "Enum÷EnumWert÷EnumBool" form that the
            ' default ArrEnum array uses.
            Dim opts = h.Rows("SELECT Enum || '÷' || EnumWert || '÷' || EnumBool FROM tblMakroKetteCommandEnum WHERE MaccComm = '" & CStr(cmd(0)) & "' ORDER BY ID").Select(Function(r) CStr(r(0)))
            Assert.Equal(CType(h.Call("FunArrEnumWert", "BlechStepSave", 0, "ArrEnum"), String()), opts)
            Dim last = Tree(h).Nodes(0).Nodes(1)
            ' From the fifth "÷" field on, the node text holds the chain name, the command, the
            ' command ID and the Sort.
            Assert.Equal(name & "÷BlechStepSave÷" & CStr(cmd(2)) & "÷10", String.Join("÷", last.Text.Split("÷"c).Skip(4)))
            ' One child node appears for each of the seven default options.
            Assert.Equal(7, last.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TreeMenuDeletesShownCommandAndItsOptions()
        Using h As New Harness()
            Edit(h, "Bemassung Text", "Bemassung Pfeile Typ")
            ' Menu entries for a command node.
            Dim entries = TreeMenu(h, Tree(h).Nodes(0).Nodes(0), "Befehl löschen")
            Assert.Equal({"Befehl duplizieren", "Befehl löschen", "Expand Befehl", "Expand Alles"}, entries)

            Assert.Equal({"Bemassung Pfeile Typ"}, h.Rows("SELECT CommandName FROM tblMakroKetteCommand").Select(Function(r) CStr(r(0))))
            ' The three options left all belong to "Bemassung Pfeile Typ", and the LIKE below
            ' matches "÷" on both sides of the deleted command's name.
            Assert.Equal(3, Count(h, "SELECT count(*) FROM tblMakroKetteCommandEnum"))
            Assert.Equal(0, Count(h, "SELECT count(*) FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE '%÷Bemassung Text÷%'"))
            Assert.Equal(1, Tree(h).Nodes(0).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TreeMenuDuplicatesAndDeletesChain()
        Using h As New Harness()
            Dim name = Edit(h, "Bemassung Pfeile Typ")
            TreeMenu(h, Tree(h).Nodes(0), "MakroKette duplizieren")
            Dim copy = CStr(h.Field("MakroKetteNamePub"))
            Assert.NotEqual(name, copy)
            ' Every table doubles, so the copy holds the command and all its options.
            Assert.Equal("2/2/6", Sizes(h))

            ' The copy is opened so that the tree root is the copy, and the deletion below removes
            ' it and not the original.
            ChainMenu(h, copy, "Makro anpassen")
            h.Answer(DialogResult.Yes)
            TreeMenu(h, Tree(h).Nodes(0), "MakroKette löschen")
            Assert.Equal({name}, h.Rows("SELECT MakroKetteName FROM tblMakroKette").Select(Function(r) CStr(r(0))))
            Assert.Equal("1/1/3", Sizes(h))
        End Using
    End Sub

    <Fact>
    Public Sub TreeMenuDuplicatesTheRightClickedChainOfTheTreeOfAllChains()
        Using h As New Harness()
            ChainWith(h, "0", "Bemassung Text")
            Edit(h, "Bemassung Pfeile Typ")
            ' A double-click in the command list on no command shows the tree of all chains.
            TreeMenu(h, Tree(h).Nodes(0), "Befehl einfügen")
            ' The command list is double-clicked with no command selected.
            Raise(h.Find(Of ListBox)("LstBefehls"), "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(2, Tree(h).Nodes.Count)
            ' The first root here is the chain holding "Bemassung Text", not the chain being
            ' edited. The copy's commands show that the right-clicked root was copied.
            TreeMenu(h, Tree(h).Nodes(0), "MakroKette duplizieren")
            Dim copy = CStr(h.Field("MakroKetteNamePub"))
            Assert.Equal({"Bemassung Text"}, h.Rows("SELECT CommandName FROM tblMakroKetteCommand WHERE MakroKetteName = '" & copy & "'").Select(Function(r) CStr(r(0))))
        End Using
    End Sub

    <Fact>
    Public Sub TreeMenuExpandsAndCollapsesNodes()
        Using h As New Harness()
            Edit(h, "Bemassung Text", "Bemassung Pfeile Typ")
            Dim root = Tree(h).Nodes(0)
            Dim optionNode = root.Nodes(1).Nodes(0)
            ' An option node offers only collapse entries, and "Schrumpfen Alles" leaves the root
            ' collapsed.
            Assert.Equal({"Schrumpfen", "Schrumpfen Alles"}, TreeMenu(h, optionNode, "Schrumpfen Alles"))
            Assert.False(root.IsExpanded)
            ' "Expand MakroKette" opens the root alone, and its command nodes stay collapsed.
            TreeMenu(h, root, "Expand MakroKette")
            Assert.True(root.IsExpanded)
            Assert.False(root.Nodes(1).IsExpanded)
            ' "Expand Befehl" opens only the clicked command and not its sibling.
            TreeMenu(h, root.Nodes(1), "Expand Befehl")
            Assert.True(root.Nodes(1).IsExpanded)
            Assert.False(root.Nodes(0).IsExpanded)
            TreeMenu(h, root.Nodes(1), "Expand Alles")
            Assert.True(root.Nodes(0).IsExpanded)
        End Using
    End Sub

End Class
