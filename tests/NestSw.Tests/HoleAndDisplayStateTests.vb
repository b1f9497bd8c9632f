''' <summary>J37 Bohrungsassistent Farbe, J38 Bohrungsassistent Farbe Löschen, J41 Anzeigestatus sortieren, J42 Anzeigestatus Normteile.</summary>
Public Class HoleAndDisplayStateTests

    ''' <summary>
    ''' Builds a new application that holds only this document and connects the harness to it, so
    ''' each test starts from a fresh application; the path is the fixed folder plus the given file
    ''' name.
    ''' </summary>
    Private Shared Function Model(h As Harness, DocType As Integer, Name As String) As DrawingDoc
        Dim app As New SldWorks
        Dim d As New DrawingDoc With {.DocType = DocType, .PathName = "C:\Proj\" & Name}
        app.AddDocument(d)
        h.Connect(app)
        Return d
    End Function

    ''' <summary>A hole wizard feature of this hole type, coloured r, g, b (0-255) when given.</summary>
    Private Shared Sub Hole(d As DrawingDoc, Name As String, Type As Integer, ParamArray Rgb As Integer())
        Dim f = d.AddFeature(New Feature With {.Name = Name, .TypeName = "HoleWzd", .Definition = New WizardHoleFeatureData2 With {.Type = Type}})
        ' Only a call with exactly three values stores a "Standard" material entry, so a hole made
        ' without a colour has none and Colour reports "none". Integer / Integer gives a Double in
        ' VB, so 10, 20, 30 are stored as fractions that Colour turns back into 10.20.30.
        If Rgb.Length = 3 Then f.MaterialValues("Standard") = {Rgb(0) / 255, Rgb(1) / 255, Rgb(2) / 255, 1, 1, 0.5, 0.4, 0, 0}
    End Sub

    ''' <summary>The preset chains and a model with holes "M6 Bohrung" (type 22) and "M8 Gewinde" (type 31) in 10.20.30, and "Extrude1" in 51.51.51.</summary>
    Private Shared Function HoleModel(h As Harness, DocType As Integer) As DrawingDoc
        h.BuildPresets()
        Dim d = Model(h, DocType, "Platte.SLDPRT")
        Hole(d, "M6 Bohrung", 22, 10, 20, 30)
        Hole(d, "M8 Gewinde", 31, 10, 20, 30)
        ' The extrusion stores only three values of 0.2 each, which Colour reads back as 51.51.51
        ' (0.2 × 255 = 51), so the tests can see that the hole chains leave it alone.
        d.AddFeature(New Feature With {.Name = "Extrude1", .TypeName = "Extrusion"}).MaterialValues("Standard") = {0.2, 0.2, 0.2}
        Return d
    End Function

    ''' <summary>The colour of a feature as r.g.b (0-255) and the other values, or "none".</summary>
    Private Shared Function Colour(d As DrawingDoc, Name As String) As String
        Dim v As Double() = Nothing
        ' When the feature has no "Standard" entry, TryGetValue fails and the method answers
        ' "none" without touching v.
        If Not d.FindFeature(Name).MaterialValues.TryGetValue("Standard", v) Then Return "none"
        ' The index overload of Select scales only the first three values back to 0-255 and rounds
        ' them; CStr writes the rest as they are, using the current culture, so the expected "0,5"
        ' and "0,4" need a comma as decimal separator.
        Return String.Join(".", v.Select(Function(x, i) If(i < 3, CStr(Math.Round(x * 255)), CStr(x))))
    End Function

    <Fact>
    Public Sub HoleColourColoursEachTypeByItsRgbAndRemovesWhereTheValueSaysSo()
        Using h As New Harness()
            Dim d = HoleModel(h, 1)
            Hole(d, "Durchgang", 25, 10, 20, 30)
            Hole(d, "Ohne Farbe", 23)

            h.RunChain(h.Chain("Bohrungsassistent Farbe"))

            ' Each hole type gets its own result: types 22 and 31 are recoloured from 10.20.30,
            ' type 25 loses its entry, and type 23, which had none, gets 0.127.255 with -1 in
            ' every other value.
            Assert.Equal("0.175.175.1.1.0,5.0,4.0.0", Colour(d, "M6 Bohrung"))
            Assert.Equal("255.255.0.1.1.0,5.0,4.0.0", Colour(d, "M8 Gewinde"))
            Assert.Equal("none", Colour(d, "Durchgang"))
            Assert.Equal("0.127.255.-1.-1.-1.-1.-1.-1", Colour(d, "Ohne Farbe"))
            ' The extrusion is no hole, so it keeps 51.51.51.
            Assert.Equal("51.51.51", Colour(d, "Extrude1"))
        End Using
    End Sub

    <Fact>
    Public Sub HoleColourNotUpdatedLeavesColoursButAnotherChoiceColoursItsType()
        Using h As New Harness()
            Dim d = HoleModel(h, 2)
            Dim chain = h.Chain("Bohrungsassistent Farbe nicht aktualisieren")
            ' The option gives the colour as three zero-padded numbers, which Colour reads back as
            ' 255.95.0.
            h.SetOption(chain, "31 - Gewindebohrung Blind", "255.095.000")

            h.RunChain(chain)

            ' This chain does not update colours, so the type 22 hole keeps its 10.20.30; only the
            ' type with a chosen colour is recoloured.
            Assert.Equal("10.20.30.1.1.0,5.0,4.0.0", Colour(d, "M6 Bohrung"))
            Assert.Equal("255.95.0.1.1.0,5.0,4.0.0", Colour(d, "M8 Gewinde"))
        End Using
    End Sub

    <Fact>
    Public Sub HoleColourDeleteRemovesEveryHoleColourOnly()
        Using h As New Harness()
            Dim d = HoleModel(h, 1)
            Hole(d, "Langloch", 72, 1, 2, 3)

            h.RunChain(h.Chain("Bohrungsassistent Farbe Löschen"))

            ' Every hole loses its colour entry, including the type 72 hole that no preset colour
            ' names, while the extrusion keeps its colour.
            Assert.All({"M6 Bohrung", "M8 Gewinde", "Langloch"}, Sub(n) Assert.Equal("none", Colour(d, n)))
            Assert.Equal("51.51.51", Colour(d, "Extrude1"))
        End Using
    End Sub

    ' ---------------------------------------------------------------- display states

    ''' <summary>An assembly whose active configuration has these display states, the first one active, and a root component.</summary>
    Private Shared Function Assembly(h As Harness, ParamArray States As String()) As DrawingDoc
        Dim d = Model(h, 2, "Baugruppe.SLDASM")
        Dim c = d.ActiveConfigurationItem
        ' The first state passed becomes the active one; the root component lets the tests hang
        ' parts under it.
        c.DisplayStates = States.ToList
        c.ActiveDisplayState = States(0)
        c.RootComponent = New Component2 With {.Doc = d, .Name = "Baugruppe"}
        Return d
    End Function

    <Fact>
    Public Sub DisplayStateSortRecreatesTheStatesInSortedOrderWithTheirLook()
        Using h As New Harness()
            h.BuildPresets()
            Dim d = Assembly(h, "Zeta", "Alpha", "Mitte")
            Dim part = d.ActiveConfigurationItem.RootComponent.AddChild(New Component2 With {.Name = "Teil-1"})
            ' Hiding the part in Alpha gives the sort a look that must survive the state being
            ' recreated.
            part.SetVisible("Alpha", False)

            h.RunChain(h.Chain("Anzeigestatus sortieren"))

            Dim c = d.ActiveConfigurationItem
            Assert.Equal({"Alpha", "Mitte", "Zeta"}, c.DisplayStates)
            Assert.Equal("Alpha", c.ActiveDisplayState)
            Assert.False(part.IsVisibleIn("Alpha"))
            Assert.True(part.IsVisibleIn("Zeta"))
            ' No command may be left in progress on the application once the sort ends.
            Assert.False(d.App.CommandInProgress)

            ' "A-Mitte" is the name of Mitte's temporary copy, which then cannot be made: every state keeps its look.
            part.SetVisible("Mitte", False)
            ' A state already named like Mitte's temporary copy makes that copy impossible, so the
            ' second run changes no state's look; the ordinal sort makes the check independent of
            ' the list order.
            c.DisplayStates.Add("A-Mitte")
            ' Connects again before the second run, as every later run in these tests does.
            h.Connect(CType(d.App, SldWorks))
            h.RunChain(h.Chain("Anzeigestatus sortieren"))
            Assert.Equal({"A-Mitte", "Alpha", "Mitte", "Zeta"}, c.DisplayStates.OrderBy(Function(s) s, StringComparer.Ordinal))
            ' A-Mitte was added only as a name, so the part shows in it, while Alpha and Mitte
            ' keep their hidden look and Zeta its shown one.
            Assert.Equal({True, False, False, True}, {"A-Mitte", "Alpha", "Mitte", "Zeta"}.Select(Function(s) part.IsVisibleIn(s)))
        End Using
    End Sub

    <Fact>
    Public Sub DisplayStateSortGivesChosenNamesWithPrefixIndexAndSuffix()
        Using h As New Harness()
            h.BuildPresets()
            Dim d = Model(h, 1, "Platte.SLDPRT")
            d.ActiveConfigurationItem.DisplayStates = New List(Of String) From {"Zeta", "Alpha"}
            d.ActiveConfigurationItem.ActiveDisplayState = "Zeta"
            Dim chain = h.Chain("Anzeigestatus sortieren")
            h.SetOption(chain, "Neuer Name", "Prefix Index Alter Name Sufix")
            h.SetOption(chain, "Prefix", "Konf")
            h.SetOption(chain, "Suffix", "Kein")
            h.SetOption(chain, "Anfang Index", "1")
            h.SetOption(chain, "Separator", "_")
            h.SetOption(chain, "Anzeigestatus zu aktivieren", "Neu letztes")

            ' Traced: the states sort to Alpha, Zeta and are numbered from 1 with "_" between the
            ' parts; the names begin with "Standard", and the Kein suffix leaves a trailing
            ' separator, giving Standard_1_Alpha_ and Standard_2_Zeta_.
            h.RunChain(chain)

            Assert.Equal({"Standard_1_Alpha_", "Standard_2_Zeta_"}, d.ActiveConfigurationItem.DisplayStates)
            ' "Neu letztes" activates the last of the new names.
            Assert.Equal("Standard_2_Zeta_", d.ActiveConfigurationItem.ActiveDisplayState)

            ' Names that come out as they were: no state can be made, so none is deleted.
            For Each o In {"Prefix", "Separator", "Anfang Index"}
                ' With prefix, separator and start index all set to Kein, each new name equals an
                ' existing one, so no state can be made and none is deleted; the list stays as it
                ' was.
                h.SetOption(chain, o, "Kein")
            Next
            h.Connect(CType(d.App, SldWorks))
            h.RunChain(chain)
            Assert.Equal({"Standard_1_Alpha_", "Standard_2_Zeta_"}, d.ActiveConfigurationItem.DisplayStates)
        End Using
    End Sub

    ''' <summary>A top-level component of the assembly: a part (or sub-assembly) with a toolbox type.</summary>
    Private Shared Function Comp(d As DrawingDoc, Name As String, Optional Toolbox As Integer = 0, Optional Pattern As Boolean = False, Optional DocType As Integer = 1, Optional Fastener As Boolean = False) As Component2
        ' The component's model document carries the toolbox type; DocType 2 makes a sub-assembly,
        ' though the path still ends in .SLDPRT.
        Dim m As New DrawingDoc With {.DocType = DocType, .PathName = "C:\Proj\" & Name & ".SLDPRT"}
        m.Extension.ToolboxPartType = Toolbox
        ' The fastener mark is a document property "IsFastener" of type 30 with value "1".
        If Fastener Then m.DocumentProperties.Add3("IsFastener", 30, "1", 0)
        Return d.ActiveConfigurationItem.RootComponent.AddChild(New Component2 With {.Name = Name, .ModelDoc = m, .PatternInstance = Pattern})
    End Function

    ''' <summary>
    ''' The order Shown uses: "110" reads as shown in normal and in ohne normteile muster, hidden in
    ''' ohne normteile.
    ''' </summary>
    Private Shared ReadOnly States As String() = {"normal", "ohne normteile muster", "ohne normteile"}

    ''' <summary>"1" or "0" per display state: shown or hidden in normal, ohne normteile muster, ohne normteile.</summary>
    Private Shared Function Shown(c As Component2) As String
        Return String.Join("", States.Select(Function(s) If(c.IsVisibleIn(s), "1", "0")))
    End Function

    <Fact>
    Public Sub NormteilePresetsBuildThreeStatesHidingStandardPartsAsEachSays()
        Using h As New Harness()
            h.BuildPresets()
            Dim d = Assembly(h, "Anzeigestatus-1", "Alt")
            Dim rahmen = Comp(d, "Rahmen-1")
            ' Hidden only in the old state, so the new states must show it in all three.
            rahmen.SetVisible("Anzeigestatus-1", False)
            Dim schraube = Comp(d, "Schraube-1", Toolbox:=1, Pattern:=True)
            Dim mutter = Comp(d, "Mutter-1", Toolbox:=2)
            Dim scheibe = Comp(d, "Scheibe-1", Fastener:=True)
            Dim unter = Comp(d, "Unter-1", DocType:=2)
            Dim aus = Comp(d, "Aus-1", Toolbox:=1)
            aus.IsSuppressedFlag = True
            ' Loaded lightweight: no model document.
            Dim leicht = d.ActiveConfigurationItem.RootComponent.AddChild(New Component2 With {.Name = "Leicht-1"})
            Dim c = d.ActiveConfigurationItem

            ' Each preset builds all three states, activates its own and deletes Alt. Expected:
            ' the pattern toolbox part is hidden in both "ohne" states, the other toolbox part and
            ' the fastener only in ohne normteile, and the sub-assembly, the suppressed part and
            ' the lightweight component are shown everywhere.
            For Each run In {({"Anzeigestatus - Normal", "normal"}), ({"Anzeigestatus - ohne Normteile Muster", "ohne normteile muster"}), ({"Anzeigestatus - ohne Normteile", "ohne normteile"})}
                h.Connect(CType(d.App, SldWorks))
                h.RunChain(h.Chain(run(0)))
                Assert.Equal(run(1), c.ActiveDisplayState)
                Assert.Subset(c.DisplayStates.ToHashSet, States.ToHashSet)
                Assert.DoesNotContain("Alt", c.DisplayStates)
                Assert.Equal("111", Shown(rahmen))
                Assert.Equal("100", Shown(schraube))
                Assert.Equal("110", Shown(mutter))
                Assert.Equal("110", Shown(scheibe))
                Assert.Equal("111", Shown(unter))
                Assert.Equal("111", Shown(aus))
                Assert.Equal("111", Shown(leicht))
                ' The sub-assembly is not hidden; instead it is set to reference its own ohne
                ' normteile state.
                Assert.Equal("ohne normteile", unter.ReferencedDisplayState2)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NormteileNothingToDoAndOtherChoicesKeepStatesAndFasteners()
        Using h As New Harness()
            h.BuildPresets()
            Dim d = Assembly(h, "Anzeigestatus-1", "Alt")
            Dim schraube = Comp(d, "Schraube-1", Toolbox:=1)
            Dim scheibe = Comp(d, "Scheibe-1", Fastener:=True)
            Dim chain = h.Chain("Anzeigestatus - Normal")
            For Each s In {"Anzeigestatus 1", "Anzeigestatus 2", "Anzeigestatus 3"}
                ' With all three state options set to 0~0 nothing is to be built, so the chain
                ' only shows its "Nichts zu machen" dialog and the states stay as they were.
                h.SetOption(chain, s, "0~0")
            Next

            h.RunChain(chain)

            Assert.Contains(h.Dialogs, Function(t) t.Contains("Nichts zu machen"))
            Assert.Equal({"Anzeigestatus-1", "Alt"}, d.ActiveConfigurationItem.DisplayStates)

            h.SetOption(chain, "Anzeigestatus 1", "normal")
            h.SetOption(chain, "Anzeigestatus 3", "ohne normteile")
            h.SetOption(chain, "Andere Anzeigestatus löschen", "False")
            h.SetOption(chain, "IsFastener", "False")
            h.Connect(CType(d.App, SldWorks))
            h.RunChain(chain)

            ' Only states 1 and 3 are made, appended after the kept ones; state 2 is still 0~0,
            ' and normal, as state 1, becomes active.
            Assert.Equal({"Anzeigestatus-1", "Alt", "normal", "ohne normteile"}, d.ActiveConfigurationItem.DisplayStates)
            Assert.Equal("normal", d.ActiveConfigurationItem.ActiveDisplayState)
            ' The toolbox part is still hidden in ohne normteile, but with IsFastener False the
            ' part marked only by that property stays shown.
            Assert.False(schraube.IsVisibleIn("ohne normteile"))
            Assert.True(scheibe.IsVisibleIn("ohne normteile"))
        End Using
    End Sub

    <Fact>
    Public Sub NormteileOnAPartRecreatesOnlyThePartState()
        Using h As New Harness()
            h.BuildPresets()
            Dim d = Model(h, 1, "Platte.SLDPRT")
            d.ActiveConfigurationItem.DisplayStates.Add("Alt")

            ' On a part this chain makes only AnzSt, activates it and removes the other states.
            h.RunChain(h.Chain("Anzeigestatus Teil = AnzSt"))

            Assert.Contains("AnzSt", d.ActiveConfigurationItem.DisplayStates)
            Assert.DoesNotContain("Alt", d.ActiveConfigurationItem.DisplayStates)
            Assert.Equal("AnzSt", d.ActiveConfigurationItem.ActiveDisplayState)
        End Using
    End Sub

End Class
