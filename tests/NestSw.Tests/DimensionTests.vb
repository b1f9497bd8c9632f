''' <summary>J19-J26: Anmerkungen bearbeiten, Tangentiale Kante and the Bemassung commands (Genauigkeit, Pfeilseite, Pfeile Typ, Text, Text zentrieren, Toleranz) on drawings.</summary>
Public Class DimensionTests

    ''' <summary>A drawing: Blatt1 (A0, paper size 11, active) with V1 (D1 0.01, D2 0.05) and V2 at scale 1:2 (D3 0.02); Blatt2 with V3 (D4 0.01).</summary>
    Private Shared Function NewDrawing() As DrawingDoc
        ' AddView puts a view on the active sheet, so Blatt2 is activated for V3 and Blatt1 last,
        ' which leaves Blatt1 the current sheet that the tests expect after each run.
        Dim app As New SldWorks
        ' DocType 3 is the value RunChain checks before it gathers the chain's scope with
        ' GetBereich.
        Dim d As New DrawingDoc With {.DocType = 3, .PathName = "C:\Proj\Z1.SLDDRW"}
        app.AddDocument(d)
        d.AddSheet("Blatt1", 11)
        d.AddSheet("Blatt2")
        d.ActivateSheet("Blatt2")
        d.AddView("V3", 0, 0).AddDimension(0.01).Name = "D4"
        d.ActivateSheet("Blatt1")
        Dim v1 = d.AddView("V1", 0, 0)
        v1.AddDimension(0.01).Name = "D1"
        v1.AddDimension(0.05).Name = "D2"
        Dim v2 = d.AddView("V2", 0.2, 0)
        v2.AddDimension(0.02).Name = "D3"
        ' The 1:2 scale of V2 is what the Pfeilseite tests weigh D3 against.
        v2.ScaleRatio = New Double() {1, 2}
        Return d
    End Function

    ''' <summary>Runs a chain on the drawing; each run lets go of the host, so it is handed over again first.</summary>
    Private Shared Sub Run(h As Harness, d As DrawingDoc, Chain As String)
        ' RunChain ends with SolidWorksSetNothing, so the host is handed over again before each
        ' chain.
        h.Connect(CType(d.App, SldWorks))
        h.RunChain(Chain)
    End Sub

    ''' <summary>The drawing's display dimensions by name.</summary>
    Private Shared Function Dims(d As DrawingDoc) As Dictionary(Of String, DisplayDimension)
        ' Dimension names must be unique across all sheets, because ToDictionary throws on a
        ' duplicate key.
        Return d.Sheets.SelectMany(Function(s) s.Views).SelectMany(Function(v) v.Annotations).
            OfType(Of DisplayDimension)().ToDictionary(Function(x) x.Name)
    End Function

    ''' <summary>Selects these dimensions of the drawing, as the user does before a "Selected" chain.</summary>
    Private Shared Sub SelectDims(d As DrawingDoc, ParamArray Names As String())
        ' Clearing first keeps a selection from an earlier step out of the next "Selected" run,
        ' and SelectInDoc(True) then adds each name to the selection.
        d.ClearSelection2(True)
        For Each n In Names
            Dims(d)(n).SelectInDoc(True)
        Next
    End Sub

    ''' <summary>The annotation type numbers of a view, "d" marking dangling ones.</summary>
    Private Shared Function Kinds(d As DrawingDoc, View As String) As String
        ' The kinds are joined in view order, so the expected strings also check which annotations
        ' remain and in what order.
        Return String.Join(",", d.FindView(View).Annotations.Select(Function(a) a.GetType() & If(a.Dangling, "d", "")))
    End Function

    <Fact>
    Public Sub AnmerkungenBearbeitenDeletesDanglingThenCenterMarksAndLinesOfTheSheet()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim v1 = d.FindView("V1")
            v1.AddAnnotation(New Annotation With {.AnnotationType = 6, .Dangling = True})
            v1.AddAnnotation(New Annotation With {.AnnotationType = 6})
            v1.AddAnnotation(New CenterMark)
            v1.AddAnnotation(New CenterLine)
            d.FindView("V2").AddAnnotation(New CenterLine With {.Dangling = True})
            d.FindView("V3").AddAnnotation(New Annotation With {.AnnotationType = 6, .Dangling = True})
            h.BuildPresets()

            ' Blatt1 is active, so only its views are affected: V1 keeps its two dimensions, the
            ' bound type-6 annotation, the centre mark and the centre line, and V2 loses its
            ' dangling centre line.
            Run(h, d, h.Chain("Anmerkungen löschen - Ungebundene"))
            Assert.Equal("4,4,6,13,15", Kinds(d, "V1"))
            Assert.Equal("4", Kinds(d, "V2"))
            ' Only the centre mark and centre line leave V1; V3 on Blatt2 still holds its dangling
            ' annotation from before, and the active sheet does not change.
            Run(h, d, h.Chain("Anmerkungen löschen - Mittelkreuze und Mittellinie - Alle"))
            Assert.Equal("4,4,6", Kinds(d, "V1"))
            Assert.Equal("4,6d", Kinds(d, "V3"))
            Assert.Equal("Blatt1", d.CurrentSheet.Name)

            ' The "Selected" scope is only logged: nothing is deleted.
            d.FindView("V3").Annotations(1).SelectInDoc(False)
            Run(h, d, h.NewChain("Anmerkungen bearbeiten", "Selected"))
            Assert.Equal("4,6d", Kinds(d, "V3"))
            ' The status text is matched exactly as the program writes it.
            Assert.Contains("Makro: AnmerkungBearbeiten  funcioniert nicht mit dem Bereich 'Selected'", h.Status.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub TangentialeKanteSetsTheViewsOfTheSheetOrTheSelectedViews()
        Using h As New Harness()
            Dim d = NewDrawing()
            For Each n In {"V1", "V2", "V3"}
                d.FindView(n).TangentEdges = 2
            Next
            h.BuildPresets()
            ' The preset chain text is spelled as it stands in the database. Its sheet scope sets
            ' V1 and V2 on Blatt1 to 1 and leaves V3 on Blatt2 at 2.
            Run(h, d, h.Chain("Tangentiele Kante"))
            Assert.Equal({1, 1, 2}, {d.FindView("V1").TangentEdges, d.FindView("V2").TangentEdges, d.FindView("V3").TangentEdges})
            ' The preset's line type is written to integer preference 70.
            Assert.Equal(0, d.IntegerPreferences(70))

            Dim chain = h.NewChain("Tangentiale Kante", "Selected")
            h.SetOption(chain, "KantenTyp", "0")
            h.SetOption(chain, "LinieTyp", "3")
            ' V2 is selected alongside D1 of V1, but only V2 changes, so a selected dimension does
            ' not bring its view into the selection.
            d.FindView("V2").SelectInDoc(False)
            Dims(d)("D1").SelectInDoc(True)
            Run(h, d, chain)
            Assert.Equal({1, 0, 2}, {d.FindView("V1").TangentEdges, d.FindView("V2").TangentEdges, d.FindView("V3").TangentEdges})
            ' LinieTyp 3 goes to the same preference 70.
            Assert.Equal(3, d.IntegerPreferences(70))
        End Using
    End Sub

    <Fact>
    Public Sub BemassungGenauigkeitSetsPrecisionOfTheSheetOrSelection()
        Using h As New Harness()
            Dim d = NewDrawing()
            h.BuildPresets()
            ' The preset writes 2, 4, 3 and 6 to dimensions of the active sheet only, so D4 on
            ' Blatt2 keeps -1 in each slot.
            Run(h, d, h.Chain("Bemassung Genauigkeit - 2-4-3-6"))
            Assert.Equal({2, 4, 3, 6}, Dims(d)("D3").Precision)
            Assert.Equal({-1, -1, -1, -1}, Dims(d)("D4").Precision)

            ' "nicht aktualisieren" (0~0) passes -1, as for an option that is not there.
            Dim chain = h.NewChain("Bemassung Genauigkeit", "Selected")
            h.SetOption(chain, "Primary", "0~0")
            SelectDims(d, "D4")
            Run(h, d, chain)
            ' The other three slots come from the new chain's default options, which the assertion
            ' expects to be 4, 3 and 6.
            Assert.Equal({-1, 4, 3, 6}, Dims(d)("D4").Precision)
            ' "UseDoc" True overrides every value with -2.
            h.SetOption(chain, "UseDoc", "True")
            SelectDims(d, "D1")
            Run(h, d, chain)
            ' D1 gets -2 in every slot, while D2 outside the selection keeps the values from the
            ' preset run.
            Assert.Equal({-2, -2, -2, -2}, Dims(d)("D1").Precision)
            Assert.Equal({2, 4, 3, 6}, Dims(d)("D2").Precision)
        End Using
    End Sub

    <Fact>
    Public Sub BemassungPfeilseiteSetsSideByValueViewScaleAndPaperSize()
        Using h As New Harness()
            Dim d = NewDrawing()
            ' Threshold on A0 (Anpassung A0 = 5): 0.00001 * 1400 * 1.005 = 0.01407.
            d.DoublePreferences(26) = 0.00001
            Dim other = d.FindView("V1").AddDimension(0.001)
            ' This unnamed dimension of type 3 is held directly, because the lookups go by name.
            other.Type2 = 3
            h.BuildPresets()
            Dim chain = h.Chain("Bemassung Pfeilseite")
            Run(h, d, chain)
            Dim dd = Dims(d)
            ' D1 (0.01) is under 0.01407 and gets 1, and D2 (0.05) is over and gets 0. D3 (0.02)
            ' lies in V2 at 1:2, weighs like 0.01 and gets 1. D4 on Blatt2 and the type-3
            ' dimension keep -1.
            Assert.Equal({1, 0, 1, -1, -1}, {dd("D1").ArrowSide, dd("D2").ArrowSide, dd("D3").ArrowSide, dd("D4").ArrowSide, other.ArrowSide})

            ' With Pfeilseite 2 set, every dimension on the sheet, the type-3 one included, gets
            ' side 2 whatever its value; D4 on Blatt2 stays at -1.
            h.SetOption(chain, "Pfeilseite", "2")
            Run(h, d, chain)
            Assert.Equal({2, 2, 2, -1, 2}, {dd("D1").ArrowSide, dd("D2").ArrowSide, dd("D3").ArrowSide, dd("D4").ArrowSide, other.ArrowSide})
        End Using
    End Sub

    <Fact>
    Public Sub BemassungPfeilseiteOnAnUnmappedPaperSizeUsesNoAdjustmentInEveryView()
        Using h As New Harness()
            Dim d = NewDrawing()
            ' Blatt2 has paper size 12, which maps to no adjustment: threshold 0.5 * 1400 = 700 in each view.
            d.DoublePreferences(26) = 0.5
            ' Blatt2 must be active so that the "Blatt" scope covers it and its paper size is the
            ' one used.
            d.ActivateSheet("Blatt2")
            ' This test has no BuildPresets, so NewChain works on the fresh database copied by
            ' Harness.
            Dim big = d.AddView("V4", 0, 0).AddDimension(1000)
            Run(h, d, h.NewChain("Bemassung Pfeilseite", "Blatt"))
            Assert.Equal(1, Dims(d)("D4").ArrowSide)
            ' D4 at 0.01 falls under 700 and gets 1, and the value 1000 is over it and gets 0.
            Assert.Equal(0, big.ArrowSide)
        End Using
    End Sub

    <Fact>
    Public Sub BemassungPfeileTypSetsArrowHeadsOfTheSheetOrSelection()
        Using h As New Harness()
            Dim d = NewDrawing()
            h.BuildPresets()
            Run(h, d, h.Chain("Bemassung Pfeile Typ"))
            Dim dd = Dims(d)
            ' The preset sets both heads of the Blatt1 dimensions to 1, and D4 on Blatt2 keeps 0.
            Assert.Equal({1, 1, 1, 0}, {dd("D1").Arrow1, dd("D2").Arrow2, dd("D3").Arrow1, dd("D4").Arrow1})

            Dim chain = h.NewChain("Bemassung Pfeile Typ", "Selected")
            ' UseDoc must be False, or the explicit heads 3 and 10 below would not be taken.
            h.SetOption(chain, "UseDoc", "False")
            h.SetOption(chain, "Arrow1", "3")
            h.SetOption(chain, "Arrow2", "10")
            SelectDims(d, "D2")
            Run(h, d, chain)
            ' Only D2 stops using the document setting, and D1 keeps its earlier heads.
            Assert.Equal({False, True}, {dd("D2").ArrowHeadsUseDoc, dd("D1").ArrowHeadsUseDoc})
            Assert.Equal({3, 10, 1}, {dd("D2").Arrow1, dd("D2").Arrow2, dd("D1").Arrow1})
        End Using
    End Sub

    <Fact>
    Public Sub BemassungTextSetsChosenTextsOfSelectedDimensions()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim d1 = Dims(d)("D1")
            ' The preset main text and lower text show which texts the chain leaves untouched.
            d1.SetText(0, "<DIM>")
            d1.SetLowerText("unten")
            h.BuildPresets()
            Dim chain = h.Chain("Bemassung Text")
            h.SetOption(chain, "Prefix", "<MOD-DIAM>")
            h.SetOption(chain, "Suffix", "x45<MOD-DEG>")
            SelectDims(d, "D1")
            Run(h, d, chain)
            ' "0~0" (nicht aktualisieren) leaves a text as it is.
            Assert.Equal({"<DIM>", "<MOD-DIAM>", "x45<MOD-DEG>", Nothing, "unten"}, {d1.GetText(0), d1.GetText(1), d1.GetText(2), d1.GetText(3), d1.LowerText})
            ' D2 was not selected, so no text is written to it.
            Assert.Empty(Dims(d)("D2").Texts)
        End Using
    End Sub

    <Fact>
    Public Sub BemassungTextZentrierenCentresSelectedThenUncentresTheSheet()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim dd = Dims(d)
            dd("D4").CenterText = True
            h.BuildPresets()
            ' Only D1 and D3 are selected, so the preset chain centres them and leaves D2 as it
            ' is.
            SelectDims(d, "D1", "D3")
            Run(h, d, h.Chain("Bemassung Text zentrieren"))
            Assert.Equal({True, False, True}, {dd("D1").CenterText, dd("D2").CenterText, dd("D3").CenterText})

            Dim chain = h.NewChain("Bemassung Text zentrieren", "Blatt")
            h.SetOption(chain, "Zentriert", "False")
            Run(h, d, chain)
            ' The sheet scope uncentres D1 and D3 on Blatt1, and D4 on Blatt2, centred beforehand,
            ' stays centred.
            Assert.Equal({False, False, True}, {dd("D1").CenterText, dd("D3").CenterText, dd("D4").CenterText})
        End Using
    End Sub

    <Fact>
    Public Sub BemassungToleranzSetsLimitsAndFitsOfSelectedDimensions()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim dd = Dims(d)
            h.BuildPresets()
            SelectDims(d, "D1")
            ' The chain's -0.5 and +0.8 come back as 0.0005 and 0.0008, which is the option values
            ' divided by 1000, and the minimum is stored without its sign.
            Run(h, d, h.Chain("Bemassung Toleranz -0.5 +0.8"))
            Dim t1 = dd("D1").Dimension.Tolerance
            Assert.Equal({2, 3}, {t1.Type, t1.FitDisplayStyle})
            Assert.Equal(0.0005, t1.MinValue, 12)
            Assert.Equal(0.0008, t1.MaxValue, 12)
            Assert.False(t1.ShowParenthesis)

            SelectDims(d, "D2")
            ' For the H7 chain, type 7 takes the hole fit only and leaves the shaft fit Nothing.
            ' D3, which was not selected, keeps type 0.
            Run(h, d, h.Chain("Bemassung Toleranz Bohrung H7"))
            Dim t2 = dd("D2").Dimension.Tolerance
            Assert.Equal(7, t2.Type)
            Assert.Equal("H7", t2.HoleFit)
            Assert.Null(t2.ShaftFit)
            Assert.Equal(0, dd("D3").Dimension.Tolerance.Type)

            ' A culture with a decimal point and a group comma reads the limits the same.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            SelectDims(d, "D3")
            ' The de-DE culture set by Harness is replaced here, and the same chain still gives
            ' 0.0008.
            Run(h, d, h.Chain("Bemassung Toleranz -0.5 +0.8"))
            Assert.Equal(0.0008, dd("D3").Dimension.Tolerance.MaxValue, 12)
        End Using
    End Sub

    <Fact>
    Public Sub BemassungToleranzIsoFitNeedsExactlyOneOfHoleAndShaft()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim t = Dims(d)("D1").Dimension.Tolerance
            ' The existing fits show whether a refused run leaves them alone.
            t.SetFitValues("G7", "g6")
            Dim chain = h.NewChain("Bemassung Toleranz", "Selected")
            h.SetOption(chain, "Toleranz Typ", "8")
            SelectDims(d, "D1")
            ' Type 8 with both hole and shaft at their '0~0' defaults is refused, and the fits G7
            ' and g6 stay as they were.
            Run(h, d, chain)
            Assert.Equal({"G7", "g6"}, {t.HoleFit, t.ShaftFit})
            Assert.Contains("Für Toleranz Typ 8 und 9 eine Wert darf nich '0~0' sein!", h.Dialogs.Last())

            h.SetOption(chain, "Bohrung", "H7")
            h.SetOption(chain, "Welle", "h7")
            SelectDims(d, "D1")
            ' Giving both a hole and a shaft fit is also refused with a dialog, but here both fits
            ' end up Nothing.
            Run(h, d, chain)
            Assert.Null(t.HoleFit)
            Assert.Null(t.ShaftFit)
            Assert.Contains("Für Toleranz Typ 8 und 9 eine Wert muss '0~0' sein!", h.Dialogs.Last())
        End Using
    End Sub

    <Fact>
    Public Sub BemassungTextAndToleranzOverTheDocumentReturnToTheStartingSheet()
        Using h As New Harness()
            Dim d = NewDrawing()
            Dim chain = h.NewChain("Bemassung Text", "Dokument")
            h.SetOption(chain, "Prefix", "<MOD-BOX>")
            ' The "Dokument" scope reaches D4 on Blatt2, and afterwards Blatt1 is current again.
            Run(h, d, chain)
            Assert.Equal("<MOD-BOX>", Dims(d)("D4").GetText(1))
            Assert.Equal("Blatt1", d.CurrentSheet.Name)

            chain = h.NewChain("Bemassung Toleranz", "Dokument")
            h.SetOption(chain, "Toleranz Typ", "5")
            ' Tolerance type 5 is written across the whole document, and the starting sheet is
            ' restored as for the text command.
            Run(h, d, chain)
            Assert.Equal(5, Dims(d)("D4").Dimension.Tolerance.Type)
            Assert.Equal("Blatt1", d.CurrentSheet.Name)
        End Using
    End Sub

End Class
