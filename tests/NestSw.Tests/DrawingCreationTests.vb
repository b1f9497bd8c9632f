''' <summary>J39 Zeichnung Erstellung (ZeichnungAusModell): drawings of parts, sheet-metal parts and assemblies.</summary>
Public Class DrawingCreationTests

    ''' <summary>An open model with its box, its named views and features of these types.</summary>
    Private Shared Function Model(App As SldWorks, Path As String, Type As Integer, Box As Double(), ParamArray FeatureTypes As String()) As DrawingDoc
        ' The same class serves a part (DocType 1, .SLDPRT), an assembly (2, .SLDASM) and a
        ' drawing (3). Box holds two corner points, and ModelViews names the palette views the
        ' chain may place.
        Dim d As New DrawingDoc With {.DocType = Type, .PathName = Path, .ModelBox = Box, .ModelViews = {"*Vorderseite", "*Oben", "*Rechts"}}
        For Each t In FeatureTypes
            ' Each feature is named after its type with a trailing 1. The types decide which
            ' template is taken, for example SMBaseFlange for sheet metal and Cut for a machined
            ' assembly.
            d.AddFeature(New Feature With {.Name = t & "1", .TypeName = t})
        Next
        App.AddDocument(d)
        Return d
    End Function

    ''' <summary>A sheet-metal part bent to 0.2 x 0.05 x 0.1 m, flat 0.2 x 0.45 m, with the sketch Rahmen2 framing the flat pattern.</summary>
    Private Shared Function SheetMetal(App As SldWorks) As DrawingDoc
        Dim d = Model(App, "C:\Proj\Blech.SLDPRT", 1, {0, 0, 0, 0.2, 0.05, 0.1}, "SMBaseFlange", "EdgeFlange")
        ' The flat-pattern configuration is built from the first configuration and given type 3,
        ' and its box makes the flat part 0.2 by 0.45.
        d.AddConfiguration("StandardSM-FLAT-PATTERN", d.Configurations(0)).Type = 3
        d.Configurations(1).Box = {0, 0, 0, 0.2, 0.45, 0.002}
        Dim sk As New Sketch
        ' Line1 ends at X 0.2 and Line3 at Y 0.45, the two lengths that the flat-pattern
        ' dimensions are expected to show.
        sk.Lines.Add(New SketchLine With {.Name = "Line1", .EndPoint = New SketchPoint With {.X = 0.2}})
        sk.Lines.Add(New SketchLine With {.Name = "Line3", .EndPoint = New SketchPoint With {.Y = 0.45}})
        d.AddFeature(New Feature With {.Name = "Rahmen2", .TypeName = "ProfileFeature", .SpecificFeature = sk})
        Return d
    End Function

    ''' <summary>Runs the chain on the model as the active document and gives the document active afterwards.</summary>
    Private Shared Function Run(h As Harness, App As SldWorks, Doc As IModelDoc2, ChainName As String) As IModelDoc2
        ' The document must be active before RunChain reads it, and the active document afterwards
        ' is the new drawing, or the model itself when the chain refuses.
        App.ActiveDocument = Doc
        h.Connect(App)
        h.RunChain(ChainName)
        Return App.ActiveDocument
    End Function

    ''' <summary>Asserts the sheet's scale 1:Scale2 and that every view's outline lies on the sheet.</summary>
    Private Shared Sub AssertFits(s As Sheet, Scale2 As Double)
        Assert.Equal({1.0, Scale2}, {s.Scale1, s.Scale2})
        For Each v In s.Views
            Dim o = CType(v.GetOutline, Double())
            ' The outline is read as minimum x, minimum y, maximum x, maximum y, and each must lie
            ' between 0 and the sheet's width and height.
            Assert.True(o(0) >= 0 AndAlso o(1) >= 0 AndAlso o(2) <= s.Width AndAlso o(3) <= s.Height, v.Name & ": " & String.Join(" ", o))
        Next
    End Sub

    Private Shared Function Boxes(d As IModelDoc2) As Integer
        Return d.Features.Where(Function(f) f.TypeName = "BoundingBoxProfileFeat").Count
    End Function

    <Fact>
    Public Sub PresetsDrawAPartFromItsTemplateWithTheChosenFirstView()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim prt = Model(app, "C:\Proj\Welle.SLDPRT", 1, {0, 0, 0, 0.3, 0.05, 0.1}, "Boss-Extrude")
            ' Each entry pairs a preset suffix with the first view expected. On this 0.3 x 0.05 x
            ' 0.1 part, "Auto" picks *Oben.
            For Each p In {"Auto *Oben", "Vorne *Vorderseite", "Rechts *Rechts", "Oben *Oben"}.Select(Function(x) x.Split(" "c))
                Dim drw = Run(h, app, prt, h.Chain("Zeichnung Erstellen " & p(0)))
                Assert.EndsWith("TeilOhneBig.DRWDOT", drw.Template)
                Dim s = drw.Sheets.Single()
                Assert.Equal(p(1), s.Views(0).OrientationName)
                Assert.Equal(4, s.Views.Count)
                AssertFits(s, 2)
                ' The fourth view is expected at scale 0.2, while the sheet is at 1:2.
                Assert.Equal(0.2, s.Views(3).ScaleDecimal)
                ' The default options delete the bounding box again.
                Assert.Equal(0, Boxes(prt))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SheetMetalGetsItsFlatPatternWithTwoDimensionsOnSheet2()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim prt = SheetMetal(app)
            Dim drw = Run(h, app, prt, h.Chain("Zeichnung Erstellen Vorne"))
            Assert.EndsWith("TeilMitBig.DRWDOT", drw.Template)
            Assert.Equal("*Vorderseite", drw.Sheets(0).Views(0).OrientationName)
            AssertFits(drw.Sheets(0), 1)
            ' The flat pattern sits alone on the second sheet, turned by π/2, at 1:2, while the
            ' first sheet stays at 1:1.
            Dim flat = drw.Sheets(1).Views.Single()
            Assert.True(flat.FlatPattern)
            Assert.Equal("StandardSM-FLAT-PATTERN", flat.ReferencedConfiguration)
            Assert.Equal(Math.PI / 2, flat.Angle)
            AssertFits(drw.Sheets(1), 2)
            ' The two dimensions are rounded to six places and match the Rahmen2 lines, 0.2 and
            ' 0.45.
            Assert.Equal({0.2, 0.45}, flat.Annotations.Cast(Of DisplayDimension).Select(Function(d) Math.Round(d.Dimension.Value, 6)))
            Assert.All(flat.Annotations.Cast(Of DisplayDimension), Sub(d) Assert.True(d.CenterText))
            Assert.Equal(0, Boxes(prt))
            ' The model is left in its Standard configuration after the flat pattern is drawn.
            Assert.Equal("Standard", prt.ActiveConfigurationItem.Name)
        End Using
    End Sub

    <Fact>
    Public Sub AssembliesTakeTheirTemplateAndMachinedOnesASecondViewSetOnSheet2()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            ' An SMBaseFlange feature does not count for an assembly, which still gets the
            ' template without machining.
            Dim asm = Model(app, "C:\Proj\Bg.SLDASM", 2, {0, 0, 0, 0.5, 0.4, 0.3}, "MateGroup", "SMBaseFlange")
            Dim drw = Run(h, app, asm, h.Chain("Zeichnung Erstellen Rechts"))
            Assert.EndsWith("BgOhneBe.DRWDOT", drw.Template)
            Assert.Equal("*Rechts", drw.Sheets.Single().Views(0).OrientationName)
            AssertFits(drw.Sheets(0), 5)

            Dim bgBe = Model(app, "C:\Proj\BgBe.SLDASM", 2, {0, 0, 0, 0.5, 0.4, 0.3}, "MateGroup", "Cut")
            ' A Cut feature selects the machined template, which puts the same four views on a
            ' second sheet, each sheet at 1:5, and ends on Blatt1.
            drw = Run(h, app, bgBe, h.Chain("Zeichnung Erstellen Oben"))
            Assert.EndsWith("BgMitBe.DRWDOT", drw.Template)
            For Each s In drw.Sheets
                Assert.Equal({"*Oben", "Drawing View2", "Drawing View3", "Drawing View4"}, s.Views.Select(Function(v) v.Name))
                AssertFits(s, 5)
                Assert.Equal(0.1, s.Views(3).ScaleDecimal)
            Next
            Assert.Equal("Blatt1", drw.CurrentSheet.Name)
            Assert.Equal(0, Boxes(bgBe))
        End Using
    End Sub

    <Fact>
    Public Sub OtherChoicesKeepTheBoundingBoxHideBendNotesAndInsertCentreMarks()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim prt = SheetMetal(app)
            prt.AddConfiguration("Var2")
            Dim chain = h.Chain("Zeichnung Erstellen Auto")
            ' With these three options, the bounding box is only hidden, the bend notes are hidden
            ' and the centre marks are kept.
            h.SetOption(chain, "Begrenzungsrahmen löschen", "False")
            h.SetOption(chain, "Bigebeschreibung hiden", "True")
            h.SetOption(chain, "Mittelkreuze löschen", "False")
            Dim drw = Run(h, app, prt, chain)
            Dim box = prt.Features.Single(Function(f) f.TypeName = "BoundingBoxProfileFeat")
            Assert.False(box.Visible)
            Assert.False(box.Suppressed)
            ' The first three views get one centre mark each, the fourth gets none, and the flat
            ' pattern also gets none.
            Assert.Equal({1, 1, 1, 0}, drw.Sheets(0).Views.Select(Function(v) v.Annotations.OfType(Of CenterMark).Count))
            Dim flat = drw.Sheets(1).Views.Single()
            Assert.False(flat.ShowSheetMetalBendNotes)
            Assert.Empty(flat.Annotations.OfType(Of CenterMark))
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticFirstViewPutsTheLongestExtentAcross()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim prt = Model(app, "C:\Proj\Teil.SLDPRT", 1, Nothing, "Boss-Extrude")
            Dim chain = h.Chain("Zeichnung Erstellen Auto")
            ' Each case gives the X, Y and Z extents, the expected first view and its angle. For
            ' example, {0.05, 0.3, 0.1} gives *Rechts turned by -π/2.
            For Each c In {(New Double() {0.3, 0.1, 0.05}, "*Vorderseite", 0.0),
                           (New Double() {0.1, 0.3, 0.05}, "*Vorderseite", -Math.PI / 2), (New Double() {0.05, 0.3, 0.1}, "*Rechts", -Math.PI / 2),
                           (New Double() {0.1, 0.05, 0.3}, "*Oben", -Math.PI / 2), (New Double() {0.05, 0.1, 0.3}, "*Rechts", 0.0)}
                prt.ModelBox = {0, 0, 0, c.Item1(0), c.Item1(1), c.Item1(2)}
                Dim first = Run(h, app, prt, chain).Sheets(0).Views(0)
                Assert.Equal((c.Item2, c.Item3), (first.OrientationName, first.Angle))
                Dim o = CType(first.GetOutline, Double())
                ' At half scale, the longest extent 0.3 always lies across and the middle extent
                ' 0.1 lies upright.
                Assert.Equal(0.3 / 2, Math.Round(o(2) - o(0), 6))
                Assert.Equal(0.1 / 2, Math.Round(o(3) - o(1), 6))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DrawingsMissingPaletteViewsAndTemplatesAreRefusedAndEnglishViewNamesServe()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim chain = h.Chain("Zeichnung Erstellen Vorne")
            Dim sheetDoc = Model(app, "C:\Proj\Welle.SLDDRW", 3, {0, 0, 0, 0.3, 0.1, 0.05})
            sheetDoc.AddSheet("Blatt1")
            ' A drawing is refused: the same document stays active, and the status list says why.
            Assert.Same(sheetDoc, Run(h, app, sheetDoc, chain))
            Assert.Contains(h.Status.Items.Cast(Of String), Function(x) x.StartsWith("Nicht für .SLDDRW!"))

            Dim prt = Model(app, "C:\Proj\Welle.SLDPRT", 1, {0, 0, 0, 0.3, 0.1, 0.05}, "Boss-Extrude")
            prt.ModelViews = {"*Front", "*Top", "*Right"}
            ' English view names are accepted in place of the German ones.
            Assert.Equal("*Front", Run(h, app, prt, chain).Sheets(0).Views(0).OrientationName)
            prt.ModelViews = {"*Top"}
            ' With no *Front view, the first sheet is left empty and a dialog names the missing
            ' view.
            Assert.Empty(Run(h, app, prt, chain).Sheets(0).Views)
            Assert.Contains("Palettenview: *Front   existirt nicht!", h.Dialogs.Last)

            h.SetOption(chain, "Vorlage Teil", "C:\Fehlt\Teil.DRWDOT")
            Dim count = app.Documents.Count
            ' A missing part template opens no document, so the count stays the same and the model
            ' remains active.
            Assert.Same(prt, Run(h, app, prt, chain))
            Assert.Equal(count, app.Documents.Count)
            Assert.Contains("C:\Fehlt\Teil.DRWDOT" & vbCrLf & "Existiert nicht!", String.Join("|", h.Status.Items.Cast(Of String)))
            Assert.Contains("Drawing Dokument Is nicht erstellt!", h.Dialogs.Last)
        End Using
    End Sub
End Class
