''' <summary>J27 Zeichnung Struktur, J28 Blatt Einstellung, J31 Einblenden Alles, J32 Ausblenden einblenden.</summary>
Public Class SheetTests

    ''' <summary>
    ''' An A3 drawing at 1:5 with its own old template: "Ansicht1" (own scale 1:5, a part's view),
    ''' "Ansicht2" (follows the sheet scale) and the hidden "Ansicht3".
    ''' </summary>
    Private Shared Function Drawing(h As Harness) As DrawingDoc
        Dim app As New SldWorks
        Dim part = app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = "C:\Proj\T1.SLDPRT"})
        Dim d = CType(app.AddDocument(New DrawingDoc With {.DocType = 3, .PathName = "C:\Proj\Z1.SLDDRW"}), DrawingDoc)
        ' The sheet is created with paper size 8 and 0.42 by 0.297, matching the "A3" row of the
        ' preset table below.
        Dim s = d.AddSheet("Blatt1", 8, 0.42, 0.297)
        s.TemplateName = IO.Path.Combine(h.Folder, "alt.slddrt")
        IO.File.WriteAllText(s.TemplateName, "")
        s.Scale2 = 5
        Dim v1 = d.AddView("Ansicht1", 0.21, 0.15)
        v1.ScaleRatioValue = {1, 5}
        ' A UseSheetScale of 0 gives Ansicht1 its own 1:5 scale. Ansicht2 is not switched this way
        ' and so follows the sheet scale.
        v1.UseSheetScale = 0
        v1.ReferencedDocumentItem = part
        v1.ReferencedConfiguration = "Lang"
        v1.DisplayState = "Anzeige-1"
        v1.OrientationName = "*Vorne"
        v1.SetKeepLinkedToBOM(True, "Stückliste1")
        d.AddView("Ansicht2", 0.1, 0.1).ScaleRatioValue = {1, 5}
        d.AddView("Ansicht3", 0.3, 0.2).Visible = False
        ' Connecting last means the chain sees the drawing with all its views already in place.
        h.Connect(app)
        Return d
    End Function

    Private Shared Function Lines(h As Harness, Part As String) As List(Of String)
        Return h.Status.Items.Cast(Of String).Where(Function(l) l.Contains(Part)).ToList
    End Function

    <Fact>
    Public Sub ZeichnungStrukturListsTheVisibleViews()
        Using h As New Harness()
            h.BuildPresets()
            Drawing(h)
            h.RunChain(h.Chain("Zeichnung Struktur"))

            Dim rows = Lines(h, "(in View)")
            ' Two rows are expected because Ansicht3 is hidden and is left out.
            Assert.Equal(2, rows.Count)
            ' The first row carries the sheet, the view, the linked BOM, the referenced part, its
            ' configuration, the display state and the orientation as set in Drawing.
            For Each part In {"Blatt1", "Ansicht1", "Stückliste1", "T1.SLDPRT", "Standard (saved)", "Anzeige-1", "*Vorne", "Lang (in View)"}
                Assert.Contains(part, rows(0))
            Next
            Assert.Contains("Ansicht2", rows(1))
            ' Ansicht2 references no model, and its row is expected to contain "-x-".
            Assert.Contains("-x-", rows(1))
            ' No status line with "ZeichnungStruktur:" may appear when the run succeeds.
            Assert.Empty(Lines(h, "ZeichnungStruktur:"))
        End Using
    End Sub

    <Fact>
    Public Sub ZeichnungStrukturWithNoViewListedAddsNoRow()
        Using h As New Harness()
            Dim chain = h.NewChain("Zeichnung Struktur", "Ansicht")
            Dim d = Drawing(h)
            ' Only the hidden view is selected, so no selected view can produce a row.
            d.FindView("Ansicht3").SelectInDoc(False)
            h.RunChain(chain)

            Assert.Empty(Lines(h, "(in View)"))
            Assert.Empty(Lines(h, "ZeichnungStruktur:"))
            ' The command-in-progress flag must be cleared even when no row is written.
            Assert.False(d.App.CommandInProgress)
        End Using
    End Sub

    <Fact>
    Public Sub BlattEinstellungPresetsSetSheetTemplateScaleAndViews()
        Using h As New Harness()
            h.BuildPresets()
            For Each p In {({"A0", "11", "a0 - din"}), ({"A1", "10", "a1 - din"}), ({"A2", "9", "a2 - din"}),
                           ({"A3", "8", "a3 - din"}), ({"A4_Horizontal", "6", "a4 - din"}), ({"A4_Vertikal", "7", "a4 - portrait"})}
                ' Each preset starts from a fresh A3 drawing at 1:5 on a new application, so
                ' earlier runs cannot affect it.
                Dim s = Drawing(h).CurrentSheet
                h.RunChain(h.Chain(p(0)))
                Assert.Equal(CInt(p(1)), s.PaperSize)
                Assert.EndsWith("SwVorlage\" & p(2) & ".slddrt", s.TemplateName)
                ' Each preset reloads the template exactly once.
                Assert.Equal(1, s.TemplateReloads)
            Next

            ' A0 from A3: three steps toward 1:1 for sheet and own-scale view, views kept in place relative to the sheet.
            Dim d = Drawing(h)
            h.RunChain(h.Chain("A0"))
            Dim a0 = d.CurrentSheet
            ' The expected strings assume a culture that uses a comma as the decimal separator.
            Assert.Equal({"Blatt1", "1,189", "0,841", "1"}, {a0.Name, CStr(a0.Width), CStr(a0.Height), CStr(a0.Scale2)})
            Dim v1 = d.FindView("Ansicht1")
            Assert.Equal(New Double() {1, 1}, v1.ScaleRatioValue)
            ' Ansicht1 was at x 0.21 on a 0.42-wide sheet, which is a ratio of 0.5. On the
            ' 1.189-wide A0 sheet that gives x = 0.5945.
            Assert.Equal(0.5 * 1.189, v1.PositionValue(0), 6)
            ' In the same way, y = 0.15 / 0.297 * 0.841 ≈ 0.4248.
            Assert.Equal(0.15 / 0.297 * 0.841, v1.PositionValue(1), 6)
            ' Ansicht2 follows the sheet scale, so its own stored ratio is left at 1:5.
            Assert.Equal(New Double() {1, 5}, d.FindView("Ansicht2").ScaleRatioValue)
            ' The hidden view is not moved.
            Assert.Equal(New Double() {0.3, 0.2}, d.FindView("Ansicht3").PositionValue)

            ' "Blattmaßstab vergrößern / verkleinern" keep size and template, one step of the sheet scale.
            For Each p In {({"Blattmaßstab  vergrößern", "2"}), ({"Blattmaßstab  verkleinern", "10"})}
                d = Drawing(h)
                Dim s = d.CurrentSheet
                Dim template = s.TemplateName
                h.RunChain(h.Chain(p(0)))
                ' Only the sheet scale changes. Paper size, size and template stay, no reload
                ' happens, and Ansicht1's own 1:5 is untouched.
                Assert.Equal({"8", "0,42", "0,297", p(1), template, "0"}, {CStr(s.PaperSize), CStr(s.Width), CStr(s.Height), CStr(s.Scale2), s.TemplateName, CStr(s.TemplateReloads)})
                Assert.Equal(New Double() {1, 5}, d.FindView("Ansicht1").ScaleRatioValue)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub BlattEinstellungOnSelectedViewsRenamesAndStepsOwnScaleViewsOnly()
        Using h As New Harness()
            Dim chain = h.NewChain("Blatt Einstellung", "Ansicht")
            h.SetOption(chain, "Blattname", "Deckblatt")
            h.SetOption(chain, "Ansichtmaßstab anpassen", "Verkl")
            Dim d = Drawing(h)
            d.FindView("Ansicht1").SelectInDoc(False)
            d.FindView("Ansicht2").SelectInDoc(True)
            h.RunChain(chain)

            Dim s = d.CurrentSheet
            ' Only the name and the view setting were changed, so paper size 8 and sheet scale 5
            ' stay.
            Assert.Equal({"Deckblatt", "8", "5"}, {s.Name, CStr(s.PaperSize), CStr(s.Scale2)})
            ' "Verkl" takes the own-scale view one step from 1:5 to 1:10.
            Assert.Equal(New Double() {1, 10}, d.FindView("Ansicht1").ScaleRatioValue)
            Assert.Equal(New Double() {1, 5}, d.FindView("Ansicht2").ScaleRatioValue)
            ' Among the selected views only Ansicht2 uses the parent scale, so exactly one such
            ' line is logged.
            Assert.Single(Lines(h, "Ansicht.UseParentScale = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub BlattEinstellungOnTheSheetStepsAndMovesViewsByTheViewSetting()
        Using h As New Harness()
            Dim chain = h.NewChain("Blatt Einstellung", "Blatt")
            h.SetOption(chain, "Blatt Grosse", "4")
            h.SetOption(chain, "Ansichtmaßstab anpassen", "Vergr")
            Dim d = Drawing(h)
            h.RunChain(chain)

            ' A3 to A4: the own-scale view goes one step toward 1:1 and keeps its place relative to the sheet.
            Dim v1 = d.FindView("Ansicht1")
            ' "Vergr" moves 1:5 one step to 1:2.
            Assert.Equal(New Double() {1, 2}, v1.ScaleRatioValue)
            ' Moving from A3 to A4 landscape, x keeps the 0.21 / 0.42 = 0.5 ratio on the new 0.297
            ' width, giving 0.1485.
            Assert.Equal(0.5 * 0.297, v1.PositionValue(0), 6)
        End Using
    End Sub

    <Fact>
    Public Sub BlattEinstellungWithMissingTemplateStopsAndLeavesTheSheet()
        Using h As New Harness()
            Dim chain = h.NewChain("Blatt Einstellung", "Blatt")
            h.SetOption(chain, "Blatt Vorlage", "fehlt.slddrt")
            Dim d = Drawing(h)
            h.RunChain(chain)

            Assert.Contains("strVorlage existiert nicht!!!   fehlt.slddrt", h.Dialogs.Last)
            Dim s = d.CurrentSheet
            ' Paper size, scale and template are all left as they were because the template file
            ' is missing.
            Assert.Equal({"8", "5", "0"}, {CStr(s.PaperSize), CStr(s.Scale2), CStr(s.TemplateReloads)})
            ' The command-in-progress flag is cleared after the abort.
            Assert.False(d.App.CommandInProgress)
        End Using
    End Sub

    ''' <summary>A drawing, a part and an assembly, each with toggle 198 and the given toggles preset.</summary>
    Private Shared Iterator Function EachDocType(h As Harness, Preset As Boolean) As IEnumerable(Of DrawingDoc)
        ' The iterator is lazy, so each document is built and connected just before its loop body
        ' runs. The chain therefore acts on the application connected last.
        For Each t In {3, 1, 2}
            ' Drawing(h) connects its own application. The part and the assembly are connected
            ' just below.
            Dim d = If(t = 3, Drawing(h), New DrawingDoc With {.DocType = t, .PathName = "C:\Proj\D" & t & ".SLDPRT"})
            If t <> 3 Then
                Dim app As New SldWorks
                app.AddDocument(d)
                h.Connect(app)
            End If
            For Each id In {198, 196, 575, 57}
                ' All four toggles start at the same preset value, so any change can only come
                ' from the chain.
                d.Toggles(id) = Preset
            Next
            Yield d
        Next
    End Function

    <Fact>
    Public Sub EinblendenAllesSwitchesHideAllOnEveryDocumentType()
        Using h As New Harness()
            h.BuildPresets()
            For Each p In {("Einblenden Alles", True), ("Dokument Ausblenden Alles", False)}
                For Each d In EachDocType(h, p.Item2)
                    h.RunChain(h.Chain(p.Item1))
                    ' "Einblenden Alles" turns toggle 198 from True to False, and "Dokument
                    ' Ausblenden Alles" turns it from False to True.
                    Assert.Equal(Not p.Item2, d.Toggles(198))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AusblendenEinblendenSetsEachToggleOnEveryDocumentType()
        Using h As New Harness()
            h.BuildPresets()
            Dim chain = h.Chain("Ausblenden einblenden")
            For Each d In EachDocType(h, False)
                h.RunChain(chain)
                ' The chain writes 27 distinct toggles, including the four preset ones.
                Assert.Equal(27, d.Toggles.Count)
                Assert.Equal({False, True, False, False}, {d.Toggles(198), d.Toggles(196), d.Toggles(575), d.Toggles(57)})
            Next

            ' "0~0" leaves its toggle as it was.
            h.SetOption(chain, "Grid", "0~0")
            For Each d In EachDocType(h, True)
                h.RunChain(chain)
                ' Compared with the first run, only toggle 57 differs: it keeps its preset True
                ' under "0~0".
                Assert.Equal({False, True, False, True}, {d.Toggles(198), d.Toggles(196), d.Toggles(575), d.Toggles(57)})
            Next
        End Using
    End Sub

End Class
