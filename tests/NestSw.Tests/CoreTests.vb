''' <summary>J18 core and J2 "nach SW aktives Dokument": ActivatedDoc, GetBereich for each scope, commands and options read back as the dispatcher reads them.</summary>
Public Class CoreTests

    ''' <summary>A stand-in host handed to the form.</summary>
    Private Shared Function Host(h As Harness) As SldWorks
        ' Each call makes a new host and connects it through the harness, so the form's calls
        ' reach this object.
        Dim app As New SldWorks
        h.Connect(app)
        Return app
    End Function

    ''' <summary>A drawing: sheet Blatt1 (active) with a visible and a hidden view, sheet Blatt2 with one view holding a dimension.</summary>
    Private Shared Function Drawing(h As Harness) As DrawingDoc
        ' Document types 1, 2 and 3 are used as part, assembly and drawing, matching the
        ' extensions in the test below.
        Dim d = CType(Host(h).AddDocument(New DrawingDoc With {.DocType = 3, .PathName = "C:\Proj\Gehaeuse.SLDDRW"}), DrawingDoc)
        d.AddSheet("Blatt1")
        d.AddSheet("Blatt2")
        ' Views are added to the active sheet, so Blatt2 is activated before Ansicht3 is added.
        ' Blatt1 is activated again so the drawing opens on it.
        d.AddView("Ansicht1", 0.1, 0.1)
        d.AddView("Ansicht2", 0.2, 0.1).Visible = False
        d.ActivateSheet("Blatt2")
        d.AddView("Ansicht3", 0.1, 0.1).AddDimension(0.05)
        d.ActivateSheet("Blatt1")
        Return d
    End Function

    ''' <summary>Reads the drawing into the form and gathers the scope, as the dispatcher does for a drawing.</summary>
    Private Shared Sub Gather(h As Harness, bereich As String)
        h.Call("ActivatedDoc", h.Status)
        h.SetField("strBereichPub", bereich)
        ' IswDrawing receives the model that ActivatedDoc read, so GetBereich works on that
        ' document.
        h.SetField("IswDrawing", h.Field("IswModel"))
        h.Call("GetBereich")
    End Sub

    Private Shared Function Names(h As Harness) As String()
        Dim views = CType(h.Field("ArrViews"), IView())
        ' Each view is paired with the strBlatt entry at the same index, giving "view@sheet". When
        ' no views were gathered the result is Nothing.
        Return If(views Is Nothing, Nothing, views.Select(Function(v) v.GetName2 & "@" & CStr(h.Field("strBlatt")(Array.IndexOf(views, v)))).ToArray)
    End Function

    <Fact>
    Public Sub ActivatedDocReadsPartAssemblyAndDrawing()
        Using h As New Harness()
            Dim app = Host(h)
            For Each t In {New With {.Typ = 1, .Folder = "C:\Proj\Teile", .Name = "Bolzen", .Ext = "SLDPRT"},
                           New With {.Typ = 2, .Folder = "C:\Proj", .Name = "Motor", .Ext = "SLDASM"},
                           New With {.Typ = 3, .Folder = "D:\Zeichnungen\Alt", .Name = "Welle", .Ext = "SLDDRW"}}
                Dim path = t.Folder & "\" & t.Name & "." & t.Ext
                app.AddDocument(New DrawingDoc With {.DocType = t.Typ, .PathName = path})
                Assert.True(CBool(h.Call("ActivatedDoc", h.Status)))
                ' The path is split into its folder, its name without the extension, and the
                ' extension without the dot. "D:\Zeichnungen\Alt\Welle.SLDDRW" gives
                ' "D:\Zeichnungen\Alt", "Welle" and "SLDDRW".
                Assert.Equal({t.Typ.ToString, path, t.Folder, t.Name, t.Ext},
                             {"ActDocTyp", "ActDocPath", "strActDocOrdner", "ActDocName", "ActDocExt"}.Select(Function(f) CStr(h.Field(f))).ToArray)
                Assert.Contains(" ActDocName     = " & t.Name, h.Status.Items.Cast(Of String))
                Assert.Contains(" ActDocTyp      = " & t.Typ, h.Status.Items.Cast(Of String))
            Next
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ActivatedDocOnUnsavedDocumentGivesItsMessageAndKeepsTheFolderUnset()
        Using h As New Harness()
            ' The document has a Title but no PathName, so it counts as unsaved.
            Host(h).AddDocument(New DrawingDoc With {.DocType = 2, .Title = "Baugruppe1"})
            h.Call("ActivatedDoc", h.Status)
            Assert.Contains(h.Dialogs, Function(d) d.Contains("Actives Dokument ist nicht gespeichert!!!"))
            Assert.Equal(2, CInt(h.Field("ActDocTyp")))
            ' The folder keeps "-x-" because there is no path to split, while the type is still
            ' read.
            Assert.Equal("-x-", CStr(h.Field("strActDocOrdner")))
            Assert.Contains(" intActDocPath  = 0", h.Status.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewAsksForNoBitmapOfAnUnsavedDocument()
        Using h As New Harness()
            Dim app = Host(h)
            app.AddDocument(New DrawingDoc With {.DocType = 1, .Title = "Teil1"})
            h.Call("Sb_todo")
            ' Sb_todo asks for no preview of an unsaved document. For a saved one the extension is
            ' swapped for BMP: "C:\a\teil.SLDPRT" gives "C:\a\teil.BMP".
            Assert.Empty(app.Previews)
            app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = "C:\a\teil.SLDPRT"})
            h.Call("Sb_todo")
            Assert.Equal({"C:\a\teil.BMP"}, app.Previews)
        End Using
    End Sub

    <Fact>
    Public Sub ActivatedDocWithoutDocumentOrWithoutHostReadsNothing()
        Using h As New Harness()
            Host(h)
            ' A host without a document returns False with no dialog.
            Assert.False(CBool(h.Call("ActivatedDoc", h.Status)))
            Assert.Equal(0, CInt(h.Field("ActDocTyp")))
            Assert.Empty(h.Dialogs)
            ' With the host dropped, ActivatedDoc shows a dialog, reports zero instances and
            ' clears SolidWorksDa.
            h.Call("SolidWorksSetNothing")
            Assert.False(CBool(h.Call("ActivatedDoc", h.Status)))
            Assert.Contains(h.Dialogs, Function(d) d.Contains("SolidWorks ist nicht aktiviert!"))
            Assert.Contains("SolidWorks Instanze Anzahl: 0", h.Status.Items.Cast(Of String))
            Assert.False(CBool(h.Field("SolidWorksDa")))
        End Using
    End Sub

    <Fact>
    Public Sub GetBereichSelectedKeepsEverySelectedObjectWithItsType()
        Using h As New Harness()
            Dim d = Drawing(h)
            Dim dimension = d.FindView("Ansicht3").Annotations(0)
            Dim bom = d.AddFeature(New BomFeature With {.Name = "Stückliste1"})
            ' The first SelectByID2 call, with append False, starts the selection, and the later
            ' calls add to it. objSelObj and lngSelectedType keep that order as parallel arrays.
            d.Extension.SelectByID2("Ansicht1", "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)
            dimension.Select3(True, Nothing)
            d.Extension.SelectByID2("Stückliste1", "BOMFEATURE", 0, 0, 0, True, 0, Nothing, 0)
            Gather(h, "Selected")
            Assert.Equal(New Object() {d.FindView("Ansicht1"), dimension, bom}, CType(h.Field("objSelObj"), Object()))
            Assert.Equal(New Long() {d.FindView("Ansicht1").SelType, dimension.SelType, bom.SelType}, CType(h.Field("lngSelectedType"), Long()))
            Assert.Equal("Stückliste1", CStr(h.Field("strBomName")))
            Assert.Equal("Blatt1", CStr(h.Field("strBlattAkt")))
            ' The Selected scope gathers no views.
            Assert.Null(h.Field("ArrViews"))
        End Using
    End Sub

    <Fact>
    Public Sub GetBereichAnsichtTakesTheSelectedViewsOnly()
        Using h As New Harness()
            Dim d = Drawing(h)
            d.FindView("Ansicht3").Annotations(0).Select3(False, Nothing)
            ' Ansicht2 is hidden but selected, and it is kept, while the selected dimension is not
            ' counted as a view.
            d.Extension.SelectByID2("Ansicht2", "DRAWINGVIEW", 0, 0, 0, True, 0, Nothing, 0)
            Gather(h, "Ansicht")
            Assert.Equal({"Ansicht2@Blatt1"}, Names(h))
        End Using
    End Sub

    <Fact>
    Public Sub GetBereichAnsichtWithNothingSelectedGathersNothing()
        Using h As New Harness()
            Drawing(h)
            Gather(h, "Ansicht")
            Assert.Null(h.Field("ArrViews"))
            Assert.Null(h.Field("objSelObj"))
            Assert.Contains(h.Status.Items.Cast(Of String), Function(s) s.Contains("Kein Object selected!"))
        End Using
    End Sub

    <Fact>
    Public Sub GetBereichBlattTakesTheVisibleViewsOfTheCurrentSheet()
        Using h As New Harness()
            Drawing(h)
            ' Blatt takes only the visible views of the active sheet. Hidden Ansicht2 and Ansicht3
            ' on Blatt2 are left out.
            Gather(h, "Blatt")
            Assert.Equal({"Ansicht1@Blatt1"}, Names(h))
        End Using
    End Sub

    <Fact>
    Public Sub GetBereichDokumentTakesTheVisibleViewsOfEverySheetAndNotesTheActiveSheet()
        Using h As New Harness()
            Drawing(h)
            Gather(h, "Dokument")
            ' Dokument walks the sheets in order, and the active sheet is still noted as Blatt1
            ' afterwards.
            Assert.Equal({"Ansicht1@Blatt1", "Ansicht3@Blatt2"}, Names(h))
            Assert.Equal("Blatt1", CStr(h.Field("strBlattAkt")))
        End Using
    End Sub

    <Fact>
    Public Sub CommandsComeBackInSortOrderWithTheirOptionsAsTheDispatcherReadsThem()
        Using h As New Harness()
            Dim chain = h.NewChain("Bemassung Genauigkeit", "Blatt")
            h.Call("BefehlInsert", chain, "Tangentiale Kante", h.Call("FunArrEnumWert", "Tangentiale Kante", 0, "ArrEnum"),
                   h.Call("FunArrEnumWert", "Tangentiale Kante", 0, "ArrEnumWert"), h.Call("FunArrEnumWert", "Tangentiale Kante", 0, "ArrTyp"))
            Dim rows = h.Rows("SELECT CommandName, MacCom, Sort FROM tblMakroKetteCommand WHERE MakroKetteName = '" & chain & "' ORDER BY Sort")
            ' The command inserted second gets Sort 10, after the chain's first command with 5.
            Assert.Equal({"Bemassung Genauigkeit÷5", "Tangentiale Kante÷10"}, rows.Select(Function(r) r(0) & "÷" & r(2)).ToArray)
            Const conn = "Data Source=NestSwData.db;Version=3"
            ' The "-x-" pair fills the unused second filter, and results come in ID order, so the
            ' three columns line up entry by entry.
            Dim read = Function(column As String) CType(h.Call("ArrayFillAlles", conn, "tblMakroKetteCommandEnum", column, "MaccComm", CStr(rows(0)(1)), "-x-", "-x-", "ID"), String())
            Assert.Equal({"UseDoc", "Primary", "Dual", "PrimaryTol", "DualTol"}, read("Enum"))
            Assert.Equal({"False", "2", "4", "3", "6"}, read("EnumWert"))
            Assert.Equal(Enumerable.Repeat(" .", 5), read("EnumBool"))
            ' A lookup by the first filter alone, and the parameters of a command with two.
            Assert.Equal("Blatt", CStr(h.Call("WertStrAuslesenx3", "tblMakroKette", "MakroKetteName", chain, "-x-", "", "-x-", "", "Bereich")))
            ' Defaults for "Modelldokumentart" come in the "Enum÷EnumWert÷EnumBool" form.
            Assert.Equal({"Eigenschaften -x-÷-x-÷ .", "Eigenschaften Blechdicke÷-x-÷ ."}, CType(h.Call("FunArrEnumWert", "Modelldokumentart", 0, "ArrEnum"), String()))
        End Using
    End Sub

    <Fact>
    Public Sub MakrosNachAktivemDokumentShowsTheChainsOfTheActiveDocumentsType()
        Using h As New Harness()
            ' One chain is set for parts only and one for drawings only, and then a drawing
            ' becomes the active document.
            h.Call("MakroKetteSave", 0L, "Teil Kette", "Yes", "No", "No", "Selected", "0")
            h.Call("MakroKetteSave", 0L, "Zeichnung Kette", "No", "No", "Yes", "Blatt", "0")
            Drawing(h)
            h.Call("ActivatedDoc", h.Status)
            Dim strip = h.Form.MainMenuStrip
            ' OnItemClicked is taken from ToolStrip, where it is declared, and invoked on the main
            ' menu with the TsmMakrosAuto item.
            GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(strip, {New ToolStripItemClickedEventArgs(strip.Items("TsmMakrosAuto"))})
            Application.DoEvents()
            Dim panel = h.Find(Of FlowLayoutPanel)("FlpZei")
            Assert.Equal({"Zeichnung Kette"}, panel.Controls.Cast(Of Control).Select(Function(c) c.Text).ToArray)
            ' Only the drawing chain is shown, and no panel for part chains exists.
            Assert.Null(h.Find(Of FlowLayoutPanel)("FlpTeil"))
        End Using
    End Sub

End Class
