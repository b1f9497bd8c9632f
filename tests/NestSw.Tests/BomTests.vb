''' <summary>J29 Stückliste Einfügen and J30 Stückliste mit Ansichten verbinden, with the rules and error paths they rest on.</summary>
Public Class BomTests

    ''' <summary>
    ''' Test 325 appends ".fehlt" to this path to get a template file that does not exist, which
    ''' makes the chain refuse with "Template existiert nicht".
    ''' </summary>
    Private Shared ReadOnly Template As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SwVorlage", "bom-standard.sldbomtbt")

    ''' <summary>
    ''' A drawing with two sheets: Blatt1 holds V1, V2 of model A and V3 of model B, Blatt2 holds V4
    ''' of model A and V5 of model B. Blatt1 is current; the feature tree starts with a folder.
    ''' </summary>
    Private Shared Function Drawing(ByRef Views As IView()) As DrawingDoc
        Dim app As New SldWorks
        Dim a = app.AddDocument(New DrawingDoc With {.DocType = 2, .PathName = "C:\Proj\A.SLDASM"})
        Dim b = app.AddDocument(New DrawingDoc With {.DocType = 2, .PathName = "C:\Proj\B.SLDASM"})
        Dim d = CType(app.AddDocument(New DrawingDoc With {.DocType = 3, .PathName = "C:\Proj\Z.SLDDRW"}), DrawingDoc)
        ' The tree starts with a non-BOM feature, so BOMs have to be found by type (as Boms does)
        ' rather than by position.
        d.AddFeature(New Feature With {.Name = "Anmerkungen", .TypeName = "DetailCabinet"})
        d.AddSheet("Blatt1")
        d.AddSheet("Blatt2")
        ' Indexed in step with the views: V1, V2 and V4 reference A, while V3 and V5 reference B.
        Dim models = {a, a, b, a, b}
        Views = New IView(4) {}
        For i = 0 To 4
            ' The sheet is activated before each AddView so that the view lands on it: i = 0..2 go
            ' to Blatt1 and i = 3..4 go to Blatt2.
            d.ActivateSheet(If(i < 3, "Blatt1", "Blatt2"))
            Views(i) = d.AddView("V" & (i + 1), 0.1, 0.1)
            Views(i).ReferencedDocumentItem = models(i)
            Views(i).ReferencedConfiguration = "Standard"
        Next
        ' Tests start with Blatt1 current, and several of them assert that it is still current
        ' after the run.
        d.ActivateSheet("Blatt1")
        Return d
    End Function

    ''' <summary>A BOM table put on a view through the stand-in, as the CAD user would.</summary>
    Private Shared Function Bom(v As IView) As BomTableAnnotation
        Return CType(v.InsertBomTable4(True, 0, 0, 2, 2, "Standard", Template, False, 1, False), BomTableAnnotation)
    End Function

    Private Shared Function Boms(d As DrawingDoc) As List(Of BomFeature)
        ' OfType keeps tree order, so First and Last in the tests mean the earliest and the latest
        ' inserted BOM.
        Return d.Features.OfType(Of BomFeature).ToList
    End Function

    ''' <summary>The names of the BOMs the views are linked to ("" for none).</summary>
    Private Shared Function Links(Views As IView()) As String()
        ' One entry per view in the order of Views, so assertions read position by position as
        ' V1..V5.
        Return Views.Select(Function(v) If(v.GetKeepLinkedToBOM, v.GetKeepLinkedToBOMName, "")).ToArray
    End Function

    Private Shared Sub Run(h As Harness, d As DrawingDoc, Chain As String)
        ' Connect is repeated before every run, so a test can run the same chain several times.
        h.Connect(CType(d.App, SldWorks))
        h.RunChain(Chain)
    End Sub

    ''' <summary>What the dispatcher's end of a chain run sets and RunChain does not: strBomName = Nothing.</summary>
    Private Shared Sub EndOfRun(h As Harness)
        ' Tests that run a chain twice call this between runs, so the BOM name stored by the
        ' previous run does not carry into the next one.
        h.SetField("strBomName", Nothing)
    End Sub

    <Fact>
    Public Sub StuecklisteEinfuegenPresetInsertsAnchoredBomAndLinksViewsOnSheet()
        Using h As New Harness()
            h.BuildPresets()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            ' The old BOM sits on V4 on Blatt2, and the preset deletes it, so the BOM left
            ' afterwards must be a different object.
            Dim old = Bom(v(3)).BomFeature
            ' The selected view is the one the new table is put on.
            v(0).SelectInDoc(False)

            Run(h, d, h.Chain("Stückliste Einfügen"))

            Dim f = Boms(d).Single()
            Assert.NotSame(old, f)
            Dim t = f.Table
            Assert.Same(v(0), t.View)
            Assert.EndsWith("SwVorlage\bom-standard.sldbomtbt", t.Template)
            Assert.True(t.Anchored)
            Assert.Equal({2, 2, True, True}, {t.AnchorType, t.BomType, f.FollowAssemblyOrder2, f.DisplayAsOneItem})
            Dim anchor = d.Sheets(0).BomAnchor
            Assert.Same(t, anchor.Table)
            ' Compared to six decimals so that floating-point rounding of the anchor position does
            ' not fail the test.
            Assert.Equal(0.41, CType(anchor.Position, Double())(0), 6)
            Assert.Equal(0.287, CType(anchor.Position, Double())(1), 6)
            ' Only views of the same model on the current sheet are linked: V1 and V2 (model A)
            ' are linked, V3 (model B) is not, and V4 and V5 are on Blatt2.
            Assert.Equal({f.Name, f.Name, "", "", ""}, Links(v))
            Assert.Equal("Blatt1", d.CurrentSheet.Name)
        End Using
    End Sub

    <Fact>
    Public Sub StuecklisteEinfuegenStepsPastABomThatCannotBeDeleted()
        Using h As New Harness()
            h.BuildPresets()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            Dim locked = Bom(v(3)).BomFeature
            ' A locked BOM cannot be deleted, while the unlocked one on V5 can; the run ends with
            ' the locked BOM plus the new one.
            locked.Locked = True
            Bom(v(4))
            v(0).SelectInDoc(False)

            Run(h, d, h.Chain("Stückliste Einfügen"))

            Assert.Equal(2, Boms(d).Count)
            Assert.Same(locked, Boms(d).First())
            Assert.Same(v(0), Boms(d).Last().Table.View)
        End Using
    End Sub

    <Fact>
    Public Sub StuecklisteEinfuegenForDokumentKeepsOldBomsAndLinksAcrossSheetsPastAnEmptyOne()
        Using h As New Harness()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            ' An empty sheet between Blatt1 and Blatt2 checks that document scope passes over a
            ' sheet with no views.
            d.Sheets.Insert(1, New Sheet With {.Doc = d, .Name = "Leer"})
            Dim old = Bom(v(4)).BomFeature
            v(0).SelectInDoc(False)
            Dim chain = h.NewChain("Stückliste Einfügen", "Blatt")
            h.SetOption(chain, "Bereich", "Dokument")
            h.SetOption(chain, "Vorhandene Stückliste löschen", "False")
            h.SetOption(chain, "AnchorX", "Width*0.5")

            Run(h, d, chain)

            Assert.Equal(2, Boms(d).Count)
            Dim f = Boms(d).Last()
            Assert.Same(old, Boms(d).First())
            ' Document scope links model A views on both sheets (V1, V2, V4), while the model B
            ' views V3 and V5 stay unlinked.
            Assert.Equal({f.Name, f.Name, "", f.Name, ""}, Links(v))
            Assert.Equal(0.21, CType(d.Sheets(0).BomAnchor.Position, Double())(0), 6)
            Assert.Equal("Blatt1", d.CurrentSheet.Name)
        End Using
    End Sub

    <Fact>
    Public Sub StuecklisteEinfuegenRefusesWithoutViewOrTemplate()
        Using h As New Harness()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            Dim chain = h.NewChain("Stückliste Einfügen", "Blatt")
            ' The first run has no view selected; the second has a view but a missing template,
            ' giving one dialog each.
            Run(h, d, chain)
            ' Each refusal has to leave no command in progress.
            Assert.False(d.App.CommandInProgress)
            h.SetOption(chain, "TableTemplate", Template & ".fehlt")
            v(0).SelectInDoc(False)
            Run(h, d, chain)
            Assert.False(d.App.CommandInProgress)

            Assert.Empty(Boms(d))
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Contains("Es muss ein Ansicht gewählt sein", h.Dialogs(0))
            Assert.Contains("Template existiert nicht", h.Dialogs(1))
        End Using
    End Sub

    <Fact>
    Public Sub StuecklisteMitAnsichtenVerbindenPresetLinksSheetViewsToSelectedTableTwice()
        Using h As New Harness()
            h.BuildPresets()
            ' Dialogs raised while building presets are dropped, so the final Assert.Empty counts
            ' only dialogs from these runs.
            h.Dialogs.Clear()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            Dim t = Bom(v(0))
            Dim chain = h.Chain("Stückliste mit Ansichten verbinden")
            t.SelectInDoc(False)
            Run(h, d, chain)
            Dim name = t.BomFeature.Name
            ' Unlike insertion, linking takes every view on the sheet, including V3 of model B.
            Assert.Equal({name, name, name, "", ""}, Links(v))

            EndOfRun(h)
            d.ActivateSheet("Blatt2")
            t.SelectInDoc(False)
            Run(h, d, chain)

            Assert.Equal({name, name, name, name, name}, Links(v))
            Assert.Same(t.BomFeature, Boms(d).Single())
            ' After the run, the selection is expected to be empty.
            Assert.Empty(d.SelMgr.Items)
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub StuecklisteMitAnsichtenVerbindenNeedsOneBomAndKeepsTheSelectedFeature()
        Using h As New Harness()
            Dim v As IView() = Nothing
            Dim d = Drawing(v)
            Dim t1 = Bom(v(0))
            Dim t2 = Bom(v(3))
            Dim chain = h.NewChain("Stückliste mit Ansichten verbinden", "Dokument")
            t1.SelectInDoc(False)
            ' Two tables selected gives the first refusal; the cleared selection before the next
            ' run gives the second.
            t2.SelectInDoc(True)
            Run(h, d, chain)
            EndOfRun(h)
            d.ClearSelection2(True)
            Run(h, d, chain)
            Assert.Equal({"", "", "", "", ""}, Links(v))
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Contains("Mehr als eine Stückliste gewählt", h.Dialogs(0))
            Assert.Contains("Keine Stückliste gewählt", h.Dialogs(1))

            EndOfRun(h)
            ' Selecting the BOM feature itself, rather than its table, is also accepted, and
            ' document scope links all five views.
            t2.BomFeature.Select2(False, 0)
            Run(h, d, chain)

            Dim name = t2.BomFeature.Name
            Assert.Equal({name, name, name, name, name}, Links(v))
            ' Linking neither deletes nor adds a BOM.
            Assert.Equal(2, Boms(d).Count)
        End Using
    End Sub

End Class
