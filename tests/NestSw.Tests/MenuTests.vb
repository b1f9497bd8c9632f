''' <summary>J2-J14: the main window's menus (chain views, presets, settings, sizes, screen, instances, Berechtigung), Escape and a chain button click.</summary>
Public Class MenuTests

    ''' <summary>The settings that the settings views show, by the name of the box that shows them.</summary>
    Private Shared ReadOnly Boxes As Dictionary(Of String, String) = BoxNames()

    ''' <summary>
    ''' Maps each text box name to the setting it shows: 13 named boxes, then EigTbl A, B and C with
    ''' 0 to 9, where box and setting share the name, 43 entries in all.
    ''' </summary>
    Private Shared Function BoxNames() As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String) From {
            {"txtA0", "VorlageA0"}, {"txtA1", "VorlageA1"}, {"txtA2", "VorlageA2"}, {"txtA3", "VorlageA3"},
            {"txtA4_H", "VorlageA4_H"}, {"txtA4_V", "VorlageA4_V"}, {"txtSlA", "StListeA"}, {"txtSlB", "StListeB"},
            {"txtSlC", "StListeC"}, {"txtVoTe", "DrwDotTeil"}, {"txtVoBlTe", "DrwDotBlech"}, {"txtVoBG", "DrwDotBg"},
            {"txtVoBgBe", "DrwDotBgMitBearbeitung"}}
        ' A string is iterated character by character, so t runs through A, B and C.
        For Each t In "ABC"
            For i = 0 To 9
                d.Add("EigTbl" & t & "_" & i, "EigTbl" & t & "_" & i)
            Next
        Next
        Return d
    End Function

    Private Shared Function Settings(h As Harness) As ApplicationSettingsBase
        ' Reads the form's settings object from its private field.
        Return CType(h.Field("setTing"), ApplicationSettingsBase)
    End Function

    ''' <summary>A setting as a new settings instance reads it, that is as it was saved.</summary>
    Private Shared Function Saved(h As Harness, Name As String) As Object
        ' A new instance of the same settings class reads from storage rather than from the form's
        ' in-memory object, so a change shows here only once it was saved.
        Return CType(Activator.CreateInstance(h.Field("setTing").GetType()), ApplicationSettingsBase)(Name)
    End Function

    ''' <summary>Raises a control's event through its protected On... method, as the user's action does.</summary>
    Private Shared Sub Raise(Target As Object, Method As String, Args As Object)
        ' Reflection reaches the non-public instance method; DoEvents then runs any messages the
        ' handler posted before the test asserts.
        Target.GetType().GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks an entry of the menu bar itself.</summary>
    Private Shared Sub ClickTop(h As Harness, Item As String)
        Raise(h.Form.MainMenuStrip, "OnItemClicked", New ToolStripItemClickedEventArgs(h.Form.MainMenuStrip.Items(Item)))
    End Sub

    Private Shared Function Buttons(h As Harness) As Button()
        ' Chain buttons sit in group panels inside flpNestSw; only buttons one level down in those
        ' panels are collected, in panel order.
        Return h.Find(Of FlowLayoutPanel)("flpNestSw").Controls.OfType(Of FlowLayoutPanel)().
            SelectMany(Function(p) p.Controls.OfType(Of Button)()).ToArray()
    End Function

    ''' <summary>The texts of the chain buttons shown, group by group.</summary>
    Private Shared Function Shown(h As Harness) As String
        Return String.Join(",", Buttons(h).Select(Function(b) b.Text))
    End Function

    Private Shared Sub AddChains(h As Harness, ParamArray Chains As String())
        For Each c In Chains
            Dim f = c.Split("/"c)
            ' Each chain string is "name/part/assembly/drawing" with Yes or No flags, passed to
            ' MakroKetteSave in that order; a string with fewer than three slashes would fail at
            ' f(3).
            h.Call("MakroKetteSave", 0L, f(0), f(1), f(2), f(3), "Blatt", "0")
        Next
    End Sub

    <Fact>
    Public Sub ChainViewsShowTheChainsFlaggedForTheirTypeInSortOrder()
        Using h As New Harness()
            AddChains(h, "D Teil/Yes/No/No", "C Alle/Yes/Yes/Yes", "B Zeichnung/No/No/Yes", "A Baugruppe/No/Yes/No", "E Keine/No/No/No")
            ' Set in memory only; the button views read it when they are drawn.
            Settings(h)("MakroSort") = "MakroKetteText"
            ClickTop(h, "TsmMakro")
            ' The general view lists part-only, assembly-only, drawing-only and then the all-types
            ' chain; E Keine, flagged for no type, never shows.
            Assert.Equal("D Teil,A Baugruppe,B Zeichnung,C Alle", Shown(h))
            ClickTop(h, "TsmSldPrt")
            ' A type view shows every chain flagged for that type, here in text order.
            Assert.Equal("C Alle,D Teil", Shown(h))
            ClickTop(h, "TsmSldAsm")
            Assert.Equal("A Baugruppe,C Alle", Shown(h))
            ClickTop(h, "TsmSldDrw")
            Assert.Equal("B Zeichnung,C Alle", Shown(h))
        End Using
    End Sub

    <Fact>
    Public Sub MakroAutoStartsWithAllChainsAndTheAutoViewLoadsThePartViewOnce()
        ' The form is built hidden so that MakroAuto can be set before Show, which loads the
        ' chains at start.
        Using h As New Harness(Show:=False)
            AddChains(h, "Teil/Yes/No/No", "Zeichnung/No/No/Yes")
            Settings(h)("MakroAuto") = "True"
            h.Form.Show()
            Application.DoEvents()
            Assert.Equal("Teil,Zeichnung", Shown(h))
            ClickTop(h, "TsmMakrosAuto")
            ' With no document the auto view still shows all chains.
            Assert.Equal("Teil,Zeichnung", Shown(h))

            Dim app As New SldWorks()
            h.Connect(app)
            app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = "C:\Proj\Bolzen.SLDPRT"})
            ' Reports a document activation, after which the auto view shows only the part chains.
            h.Call("ActivatedDoc", h.Status)
            ClickTop(h, "TsmMakrosAuto")
            Assert.Equal("Teil", Shown(h))
            ' The view of that type is shown already, so it is not loaded again.
            Dim button = Buttons(h).Single()
            ClickTop(h, "TsmMakrosAuto")
            Assert.Same(button, Buttons(h).Single())
        End Using
    End Sub

    ''' <summary>Clicks a "Makros Erstellen" entry answered No, which changes nothing, then answered Yes.</summary>
    Private Shared Sub CreateAfterNo(h As Harness, Entry As String)
        ' NewChain leaves one chain with one command, and both must survive the No answer.
        Dim name = h.NewChain("DokumentPath", "Dokument")
        h.Answer(DialogResult.No)
        h.ClickMenu("TsmBasicMakros", Entry)
        Assert.Equal(Cursors.Default, h.Form.Cursor)
        Assert.Equal(name, h.Rows("SELECT MakroKetteName FROM tblMakroKette").Single()(0))
        Assert.Single(h.Rows("SELECT ID FROM tblMakroKetteCommand"))
        h.Answer(DialogResult.Yes)
        h.ClickMenu("TsmBasicMakros", Entry)
        ' Two dialogs in all: the question answered No and the one answered Yes.
        Assert.Equal(2, h.Dialogs.Count)
    End Sub

    <Fact>
    Public Sub GrundMakrosReplacesEveryChainWithTheSevenBaseChainsOnlyAfterYes()
        Using h As New Harness()
            CreateAfterNo(h, "TsdGrundMakros")
            ' Joins the three flags of each chain; seven distinct strings among seven chains, none
            ' of them NoNoNo, means each of the 2³ − 1 = 7 flag combinations appears exactly once.
            Dim flags = h.Rows("SELECT SldPrt || SldAsm || SldDrw FROM tblMakroKette").Select(Function(r) CStr(r(0))).ToList()
            Assert.Equal(7, flags.Distinct().Count())
            Assert.Equal(7, flags.Count)
            Assert.DoesNotContain("NoNoNo", flags)
            ' The base chains come without commands or options.
            Assert.Empty(h.Rows("SELECT ID FROM tblMakroKetteCommand"))
            Assert.Empty(h.Rows("SELECT ID FROM tblMakroKetteCommandEnum"))
            Assert.Equal(7, Buttons(h).Length)
        End Using
    End Sub

    <Fact>
    Public Sub ErweiterteMakrosBuildsEveryChainWithItsCommandsAndTheirOptionsOnlyAfterYes()
        Using h As New Harness()
            CreateAfterNo(h, "TsdErweiterteMakros")
            Dim chains = h.Rows("SELECT MakroKetteName, MakroKetteText FROM tblMakroKette")
            Dim commands = h.Rows("SELECT MakroKetteName, CommandName, MacCom FROM tblMakroKetteCommand")
            Dim options = h.Rows("SELECT MaccComm, Enum, EnumWert FROM tblMakroKetteCommandEnum")
            Assert.Equal(49, chains.Count)
            Assert.Equal(chains.Count, Buttons(h).Length)
            For Each c In chains
                Dim own = commands.Where(Function(r) r(0).Equals(c(0))).ToList()
                Assert.True(own.Count > 0, "no commands in " & CStr(c(1)))
                For Each cmd In own
                    ' The default array for a command sets how many option rows it must have: each
                    ' command's option count must equal its length.
                    Dim defaults = CType(h.Call("FunArrEnumWert", CStr(cmd(1)), 0, "ArrEnum"), Array)
                    Assert.Equal(defaults.Length, options.Where(Function(r) r(0).Equals(cmd(2))).Count())
                Next
            Next
            ' Finds the single command of the chain whose text is "Bemassung Toleranz ±1" and
            ' checks its Toleranz Typ option.
            Dim tolerance = commands.Single(Function(r) r(0).Equals(chains.Single(Function(c) CStr(c(1)) = "Bemassung Toleranz ±1")(0)))
            Assert.Equal("4", options.Single(Function(r) r(0).Equals(tolerance(2)) AndAlso CStr(r(1)) = "Toleranz Typ")(2))
        End Using
    End Sub

    <Fact>
    Public Sub SortKeyDoubleClickStoresMakroSortAndTheButtonsFollowIt()
        Using h As New Harness()
            AddChains(h, "B/Yes/No/No", "A/Yes/No/No")
            h.ClickMenu("TsmEinstellungen", "TsddMeineEinstellungen")
            Dim box = h.Find(Of ListBox)("LstBoxSort")
            ' The view opens with MakroKetteName selected.
            Assert.Equal("MakroKetteName", box.SelectedItem)
            box.SelectedItem = "MakroKetteText"
            ' The double-click saves the selected key and logs the change; the part view then
            ' shows A before B.
            Raise(box, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("MakroKetteText", Saved(h, "MakroSort"))
            Assert.Contains("Einstellung: MakroSort ist geändert zu: MakroKetteText", h.Status.Items.Cast(Of String)())
            ClickTop(h, "TsmSldPrt")
            Assert.Equal("A,B", Shown(h))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsViewsShowStoreAndLogEveryValue()
        Using h As New Harness()
            For Each s In Boxes.Values
                ' Each setting starts as "alt " plus its own name, so every box can be matched to
                ' its setting.
                Settings(h)(s) = "alt " & s
            Next
            Dim edited As New List(Of String)
            For Each view In {"TsddBlattFormate", "TsddZeichnungVorlage", "TsddStuecklisteVorlage", "TsddEigTblA", "TsddEigTblB", "TsddEigTblC"}
                h.ClickMenu("TsmEinstellungen", view)
                ' Opening a settings view puts the status list into flpNestSw.
                Assert.Same(h.Find(Of FlowLayoutPanel)("flpNestSw"), h.Status.Parent)
                ' Only enabled boxes are edited.
                For Each box In h.Find(Of FlowLayoutPanel)("FlpTeil").Controls.OfType(Of TextBox)().Where(Function(b) b.Enabled)
                    Dim setting = Boxes(box.Name)
                    Assert.Equal("alt " & setting, box.Text)
                    box.Text = "neu " & setting
                    ' Leaving the box saves and logs the value; the log line checked is the
                    ' second-to-last one.
                    Raise(box, "OnLeave", EventArgs.Empty)
                    Assert.Equal("neu " & setting, Saved(h, setting))
                    Assert.EndsWith("neu " & setting, CStr(h.Status.Items(h.Status.Items.Count - 2)))
                    edited.Add(setting)
                Next
            Next
            ' Across the six views each setting is edited exactly once.
            Assert.Equal(Boxes.Values.OrderBy(Function(s) s), edited.OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub ResetStandardSavesTheDefaultsOnlyAfterYes()
        Using h As New Harness()
            For Each s In Boxes.Values
                Settings(h)(s) = "eigene"
            Next
            ' Saved first, so that both the No check and the defaults check run against stored
            ' values.
            Settings(h).Save()
            h.Answer(DialogResult.No)
            h.ClickMenu("TsmEinstellungen", "TsddEinReset")
            Assert.Equal(Cursors.Default, h.Form.Cursor)
            ' After No the in-memory value is unchanged.
            Assert.Equal("eigene", Settings(h)("VorlageA0"))

            h.Answer(DialogResult.Yes)
            h.ClickMenu("TsmEinstellungen", "TsddEinReset")
            For Each s In Boxes.Values
                ' After Yes each stored value equals its property's DefaultValue.
                Assert.Equal(Settings(h).Properties(s).DefaultValue, Saved(h, s))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GridSizeEntriesStoreTheirFactorsAndRedrawTheButtonsAtThatSize()
        Using h As New Harness()
            AddChains(h, "Teil/Yes/No/No")
            ' The room the buttons may fill is the panel width less 32.
            Dim room = h.Find(Of FlowLayoutPanel)("flpNestSw").Width - 32
            For hohe = 1 To 3
                For anzahl = 3 To 10
                    ' The entries are named H<height>A<count>, height 1 to 3 and count 3 to 10.
                    h.ClickMenu("TsmGrafikEinstellen", "H" & hohe & "A" & anzahl)
                    Assert.Equal(hohe, Saved(h, "FaktorHohe"))
                    Assert.Equal(anzahl, Saved(h, "FaktorBreite"))
                    Dim b = Buttons(h).Single()
                    Assert.Equal(30 * hohe, b.Height)
                    ' Height is 30 per step; width times count must lie between 94% of room and
                    ' room plus count, e.g. room 1000 and count 4 give a width of 235 to 251.
                    Assert.InRange(b.Width * anzahl, room * 0.94, room + anzahl)
                Next
            Next
            ' The entries "1" and "2" change nothing, so the last loop values, 3 and 10, remain.
            For Each blank In {"1", "2"}
                h.ClickMenu("TsmGrafikEinstellen", blank)
                Assert.Equal(3, Settings(h)("FaktorHohe"))
                Assert.Equal(10, Settings(h)("FaktorBreite"))
            Next
            ' A width factor outside 3 to 10 is clamped and saved when the buttons are drawn.
            Settings(h)("FaktorBreite") = 12
            ClickTop(h, "TsmMakro")
            ' Drawing the buttons clamps 12 down to 10 and saves it.
            Assert.Equal(10, Saved(h, "FaktorBreite"))
            Settings(h)("FaktorBreite") = 1
            ClickTop(h, "TsmMakro")
            ' And 1 up to 3.
            Assert.Equal(3, Saved(h, "FaktorBreite"))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningScreenStoresTheChoiceAndPlacesTheWindowOnTheOnlyScreen()
        Using h As New Harness()
            ' Single() makes the test need a machine with exactly one screen.
            Dim area = Screen.AllScreens.Single().WorkingArea
            For n = 0 To 3
                h.Form.Location = New Point(300, 200)
                h.ClickMenu("Offnungsbildschirm", "TsdSchirm" & n)
                Assert.Equal(CStr(n), Saved(h, "BildschirmToOpen"))
                ' Each choice from 0 to 3 is saved as its number, and with one screen the window
                ' moves to 20, 20 inside the working area.
                Assert.Equal(New Point(area.X + 20, area.Y + 20), h.Form.Location)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub StandardSizeEntryResetsTheWindowSize()
        Using h As New Harness()
            h.Form.Size = New Size(800, 600)
            ClickTop(h, "TsmAnsicht")
            ' The entry restores 1880 × 1000 whatever the current size is.
            Assert.Equal(New Size(1880, 1000), h.Form.Size)
        End Using
    End Sub

    <Fact>
    Public Sub InstanceEntryReportsNoInstanceAndStaysUnconnectedWithOrWithoutAnEarlierConnection()
        Using h As New Harness()
            For Each earlier In {False, True}
                ' The first pass has no earlier connection, the second a nonzero id of one.
                h.SetField("bolSwAktiv", earlier)
                h.SetField("intSwId", If(earlier, 4711, 0))
                Dim watch = Diagnostics.Stopwatch.StartNew()
                ClickTop(h, "TsmProcess")
                ' The search must come back within 5 seconds.
                Assert.InRange(watch.ElapsedMilliseconds, 0, 5000)
                Assert.Equal("SolidWorks Instanze Anzahl: 0", h.Status.Items(1))
                Assert.False(CBool(h.Field("SolidWorksDa")))
                Assert.Null(h.Field("swApp"))
                ' The panel must not take on the connected colour.
                Assert.NotEqual(Color.SkyBlue, h.Find(Of FlowLayoutPanel)("flpNestSw").BackColor)
            Next
            ' Neither pass shows a dialog.
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub BerechtigungEntriesStoreMyPassAndShowTheirNotes()
        Using h As New Harness()
            h.ClickMenu("TsmGenNach", "TsdEspireDate")
            Assert.Equal("EspDate", Saved(h, "MyPass"))
            Assert.Contains("Espire Date: 6 2025", h.Dialogs.Single())
            Settings(h)("MyPass") = ""
            Settings(h).Save()
            ' With MyPass cleared, this entry restores EspDate without a dialog, so the count
            ' stays at one until Entwicklung1 adds the second.
            h.ClickMenu("TsmGenNach", "TsdMyPass")
            Assert.Equal("EspDate", Saved(h, "MyPass"))
            h.ClickMenu("TsmGenNach", "Entwicklung1")
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Contains("Noch nicht!", h.Dialogs(1))
        End Using
    End Sub

    ''' <summary>
    ''' The key goes to the status list, which holds the focus at start, as a key press does.
    ''' Application.Exit asks every form to close; the test sees that request and cancels it, so the
    ''' test run goes on.
    ''' </summary>
    <Fact>
    Public Sub EscapeAsksAndExitsOnYesOnly()
        Using h As New Harness()
            Dim exits As New List(Of CloseReason)
            AddHandler h.Form.FormClosing, Sub(s, e)
                                               exits.Add(e.CloseReason)
                                               e.Cancel = True
                                           End Sub
            ' Sends a key-down message (0x100) through the status list's key handling, the way a
            ' real press reaches the focused control.
            Dim press = Sub(k As Keys) Raise(h.Status, "ProcessKeyMessage", Message.Create(h.Status.Handle, &H100, New IntPtr(k), IntPtr.Zero))
            h.Answer(DialogResult.No, DialogResult.Yes)
            ' Enter asks nothing.
            press(Keys.Enter)
            Assert.Empty(h.Dialogs)
            ' The first Escape is answered No: one question, no close request, window still shown.
            press(Keys.Escape)
            Assert.Contains("Do you want to exit?", h.Dialogs.Single())
            Assert.Empty(exits)
            Assert.True(h.Form.Visible)
            ' The second Escape is answered Yes and calls Application.Exit, seen as a close
            ' request with reason ApplicationExitCall that the handler cancels.
            press(Keys.Escape)
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Equal(CloseReason.ApplicationExitCall, exits.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ChainButtonClickShowsTheExpiryMessageAndChangesNothing()
        Using h As New Harness()
            h.NewChain("DokumentPath", "Dokument")
            ' Loads the chain buttons of the general view.
            h.Call("MakroKetteEin", "TsmMakro")
            ' Cleared so the test can see that a click does not set it.
            h.SetField("MakroKetteNamePub", Nothing)
            Dim before = h.Rows("SELECT * FROM tblMakroKette")
            For Each click In {MouseButtons.Left, MouseButtons.Right}
                ' Left and right clicks both give the same message and log line.
                Raise(Buttons(h).Single(), "OnMouseDown", New MouseEventArgs(click, 1, 5, 5, 0))
                Assert.Contains("Espire Date is: 6.2025", h.Dialogs.Last())
                Assert.Contains("Espired =  True", h.Status.Items.Cast(Of String)())
            Next
            ' Neither click changes the chain table, records a use in tblNutzung, names a chain or
            ' fills the context menu.
            Assert.Equal(before, h.Rows("SELECT * FROM tblMakroKette"))
            Assert.Empty(h.Rows("SELECT ID FROM tblNutzung"))
            Assert.Null(h.Field("MakroKetteNamePub"))
            Assert.Empty(CType(h.Field("_ContextMenuMakroKette"), ContextMenuStrip).Items)
        End Using
    End Sub

End Class
