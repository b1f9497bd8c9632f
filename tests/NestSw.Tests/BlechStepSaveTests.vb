Imports System.IO

''' <summary>J44 BlechStepSave: holes, fillets and chamfers of a sheet-metal part made ready for cutting, and its copy saved.</summary>
Public Class BlechStepSaveTests

    Private Const T As Double = 0.002

    ''' <summary>Removes an empty folder by its literal name (Mono's own calls would read its backslashes as separators).</summary>
    Private Declare Function rmdir Lib "libc" (Path As String) As Integer

    ''' <summary>A flange feature whose profile sketch lies on a plane turned by Rotation (rows); its normal is the last row.</summary>
    Private Shared Function Flange(d As DrawingDoc, Name As String, Type As String, Rotation As Double()) As Feature
        Dim plane As New RefPlane With {.Name = "Ebene " & Name, .Definition = New RefPlaneFeatureData}
        plane.Transform.ArrayData = Rotation.Concat({0, 0, 0, 1}).ToArray
        Dim f = d.AddFeature(New Feature With {.Name = Name, .TypeName = Type, .Definition = New IBaseFlangeFeatureData With {.Thickness = T}})
        f.AddSubFeature(New Feature With {.Name = "Skizze " & Name, .TypeName = "ProfileFeature", .SpecificFeature = New Sketch With {.ReferenceEntity = plane}})
        Return f
    End Function

    ''' <summary>A straight edge from the origin along Direction, whose start vertex has the largest face on Owner.</summary>
    Private Shared Function EdgeOn(Owner As Feature, Direction As Double(), Length As Double) As Edge
        Dim big As New Face2 With {.Feature = Owner, .Area = 1}
        Dim e As New Edge With {.Doc = Owner.Doc, .Faces = {big, big}}
        e.Curve.EndPoint = Direction.Select(Function(x) x * Length).ToArray
        e.StartVertex = New Vertex With {.Faces = New List(Of Face2) From {New Face2, big, New Face2}}
        big.Edges.Add(e)
        Return e
    End Function

    Private Shared Function Hole(d As DrawingDoc, Name As String, Type As Integer, EndCondition As Integer, Depth As Double, Diameter As Double) As Feature
        Return d.AddFeature(New Feature With {.Name = Name, .TypeName = "HoleWzd", .Definition = New WizardHoleFeatureData2 With {
            .Type = Type, .EndCondition = EndCondition, .HoleDepth = Depth, .ThruHoleDepth = Depth, .HoleDiameter = Diameter, .ThruHoleDiameter = Diameter}})
    End Function

    Private Shared Function Wiz(d As DrawingDoc, Name As String) As WizardHoleFeatureData2
        Return CType(d.FindFeature(Name).Definition, WizardHoleFeatureData2)
    End Function

    Private Shared Function Edges(d As DrawingDoc, Name As String) As Object()
        Return CType(CType(d.FindFeature(Name).Definition, EdgeFeatureData).Edges, Object())
    End Function

    ''' <summary>
    ''' The sheet-metal part Folder\Blech.SLDPRT (t = 2 mm), read from its file: a base flange (sketch normal Z) and an
    ''' edge flange (normal Y, one bend), a through hole with a smaller child hole, a deep and a shallow blind hole, a
    ''' blind hole up to a surface, a through slot, a fillet on a thickness edge of the edge flange and on a loop, and a
    ''' chamfer on a thickness edge of the base flange and on a long edge.
    ''' </summary>
    Private Shared Function Blech(h As Harness, App As SldWorks, Optional [ReadOnly] As Boolean = True) As DrawingDoc
        Dim path = h.Folder & "\Blech.SLDPRT"
        Dim file As New DrawingDoc With {.App = App, .PathName = path}
        file.SaveTo(path)
        Dim d = CType(App.AddDocument(New DrawingDoc With {.PathName = path, .ReadOnlyFlag = [ReadOnly]}), DrawingDoc)
        d.Configurations(0).Type = 0
        Dim basis = Flange(d, "Basis-Blech", "SMBaseFlange", {1, 0, 0, 0, 1, 0, 0, 0, 1})
        Dim lasche = Flange(d, "Kante-Lasche1", "EdgeFlange", {1, 0, 0, 0, 0, -1, 0, 1, 0})
        lasche.AddSubFeature(New Feature With {.Name = "Biegung1", .TypeName = "OneBend"})
        Dim b1 = Hole(d, "Bohrung1", 14, 3, T, 0.0066)
        Dim kind = Hole(d, "Bohrung5", 10, 0, 0.003, 0.004)
        Dim skizze As New Sketch
        skizze.Relations.Relations = 2
        Wiz(d, "Bohrung5").SketchPoints.Add(New SketchPoint With {.Sketch = skizze})
        b1.Children.Add(kind)
        Hole(d, "Bohrung2", 10, 0, 0.001, 0.005)
        Hole(d, "Bohrung3", 10, 4, 0.001, 0.005)
        Hole(d, "Langloch1", 61, 3, T, 0.008)
        Dim fillet As New ISimpleFilletFeatureData2
        fillet.EdgeList.Add(EdgeOn(lasche, {0, 1, 0}, T))
        Dim rand As New [Loop] With {.Doc = d}
        rand.Edges.Add(EdgeOn(lasche, {1, 0, 0}, 0.03))
        fillet.LoopList.Add(rand)
        d.AddFeature(New Feature With {.Name = "Verrundung1", .TypeName = "Fillet", .Definition = fillet})
        Dim fase As New ChamferFeatureData
        fase.EdgeList.AddRange({EdgeOn(basis, {0, 0, -1}, T), EdgeOn(basis, {1, 0, 0}, 0.05)})
        d.AddFeature(New Feature With {.Name = "Fase1", .TypeName = "Chamfer", .Definition = fase})
        Return d
    End Function

    <Fact>
    Public Sub BlechStepSaveConvertsHolesAndEdgesAndSavesTheCopyInTheExportFolder()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim d = Blech(h, app)
            Dim fillet = Edges(d, "Verrundung1")(0)
            Dim fase = Edges(d, "Fase1")(0)
            ' A chamfer on a loop whose flipped thickness edge follows a long edge.
            Dim rand As New [Loop] With {.Doc = d}
            Dim dick = EdgeOn(d.FindFeature("Basis-Blech"), {0, 0, 1}, T)
            rand.Edges.AddRange({EdgeOn(d.FindFeature("Basis-Blech"), {1, 0, 0}, 0.05), dick})
            d.AddFeature(New Feature With {.Name = "Fase2", .TypeName = "Chamfer", .Definition = New ChamferFeatureData With {.Loops = {rand}, .Flipped = New HashSet(Of Object) From {dick}}})
            ' The default export folder: under Mono a drive path lies in the working folder, its backslashes as separators.
            Directory.CreateDirectory("C:/Temp/MakroBox/BlechStepSave/Neutralformate")
            h.Connect(app)
            h.RunChain(h.NewChain("BlechStepSave", "Dokument"))

            Dim lkt = d.Configurations.Single(Function(c) c.Name = "StandardLKT")
            Assert.Equal("Standard", lkt.Parent.Name)
            Assert.Equal("Nur für Laser- Kantteile", lkt.Description)
            Assert.Equal("Standard", d.ActiveConfigurationItem.Name)

            For Each b In {New With {.Name = "Bohrung1", .Type = 22, .Diameter = 0.0066, .Depth = T},
                           New With {.Name = "Bohrung5", .Type = 22, .Diameter = 0.0066, .Depth = 0.003},
                           New With {.Name = "Bohrung3", .Type = 22, .Diameter = 0.005, .Depth = T},
                           New With {.Name = "Langloch1", .Type = 69, .Diameter = 0.008, .Depth = T}}
                Dim w = Wiz(d, b.Name)
                Assert.Equal({b.Type, 0}, {w.Type, w.EndCondition})
                Assert.Equal({b.Diameter, b.Depth, 2.0594885477777778}, {w.HoleDiameter, w.HoleDepth, w.DrillAngle})
                Assert.False(d.FindFeature(b.Name).Suppressed)
            Next
            Assert.Equal(0, CType(Wiz(d, "Bohrung5").SketchPoints(0).Sketch, Sketch).Relations.Relations)
            Assert.True(d.FindFeature("Bohrung2").Suppressed)
            Assert.Equal(10, Wiz(d, "Bohrung2").Type)

            Assert.True(d.FindFeature("Verrundung1").Suppressed)
            Assert.True(d.FindFeature("Fase1").Suppressed)
            Assert.Equal({"Fillet", "Chamfer"}, {d.FindFeature("Verrundung1 LKT").TypeName, d.FindFeature("Fase1 LKT").TypeName})
            Assert.False(d.FindFeature("Verrundung1 LKT").Suppressed)
            Assert.Equal({fillet}, Edges(d, "Verrundung1 LKT"))
            Assert.Equal({fase}, Edges(d, "Fase1 LKT"))
            Assert.Equal({dick}, Edges(d, "Fase2 LKT"))
            Assert.True(CType(d.FindFeature("Fase2 LKT").Definition, ChamferFeatureData).GetIsFlipped(dick))
            Assert.All({"Verrundung1", "Verrundung1 LKT", "Fase1", "Fase2"}, Sub(n) Assert.False(CType(d.FindFeature(n).Definition, FeatureData).Accessed))

            Dim copy = "C:\Temp\MakroBox\BlechStepSave\Neutralformate\Blech_Part.SLDPRT"
            Assert.Equal(copy, d.PathName)
            Assert.Same(d, app.Saved(copy.ToLowerInvariant))
            Assert.True(File.Exists(copy.Replace("\", "/")))
            Assert.Equal(h.Folder & "\Blech.SLDPRT", app.ActiveDocument.PathName)
            Assert.NotSame(d, app.ActiveDocument)
            ' The program made the export folder under its literal name beside the mapped one.
            Assert.Equal(0, rmdir(h.Folder & "/C:\Temp\MakroBox\BlechStepSave\Neutralformate"))
        End Using
    End Sub

    <Fact>
    Public Sub BlechStepSaveWithDocumentFolderSavesBesideThePartAndOpensTheCopy()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim d = Blech(h, app, False)
            Dim chain = h.NewChain("BlechStepSave", "Dokument")
            h.SetOption(chain, "Dokument muss schreibgeschützt sein", "False")
            h.SetOption(chain, "Export Ordner", "Dokument Ordner")
            h.SetOption(chain, "Export Unterordner", "0~0")
            h.SetOption(chain, "Neues Teil öffnen", "True")
            ' An edge flange without a bend, and one whose sketch lies on a face of the part.
            Flange(d, "Kante-Lasche2", "EdgeFlange", {1, 0, 0, 0, 1, 0, 0, 0, 1})
            CType(Flange(d, "Kante-Lasche3", "EdgeFlange", {1, 0, 0, 0, 1, 0, 0, 0, 1}).SubFeatures(0).SpecificFeature, Sketch).ReferenceEntity = New Face2
            h.Connect(app)
            h.RunChain(chain)
            Dim copy = h.Folder & "\Blech_Part.SLDPRT"
            Assert.Equal(copy, d.PathName)
            Assert.True(File.Exists(copy))
            Assert.Same(d, app.ActiveDocument)
            Assert.Contains(app.Documents, Function(x) x.PathName = h.Folder & "\Blech.SLDPRT")
            Assert.NotNull(d.FindFeature("Fase1 LKT"))
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub BlechStepSaveRefusesWritablePartsAnExistingLktConfigurationAndPartsWithoutSheetMetal()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim chain = h.NewChain("BlechStepSave", "Dokument")
            h.SetOption(chain, "Export Ordner", "Dokument Ordner")
            Dim d = Blech(h, app, False)
            Dim run = Sub()
                          h.Connect(app)
                          h.RunChain(chain)
                      End Sub
            run()
            Assert.Contains("Option schreibgeschütz = True", h.Dialogs.Single)
            Assert.Single(d.Configurations)

            d.ReadOnlyFlag = True
            d.AddConfiguration("StandardLKT", d.Configurations(0))
            run()
            Assert.Contains("Gibt es schon Derived Konfiguration mit LKT am Ende?", h.Dialogs(1))
            Assert.Equal(2, d.Configurations.Count)

            d.Features.RemoveAll(Function(f) f.TypeName = "SMBaseFlange")
            d.Configurations.RemoveAt(1)
            run()
            Assert.Contains("Blechfeature sind nicht zu finden!!", h.Status.Items.Cast(Of String))
            Assert.Equal(2, h.Dialogs.Count)
            Assert.Equal(14, Wiz(d, "Bohrung1").Type)
            Assert.False(d.FindFeature("Fase1").Suppressed)
            Assert.Equal({h.Folder & "\Blech.SLDPRT"}, app.Saved.Values.Select(Function(x) x.PathName))
            Assert.Same(d, app.ActiveDocument)

            d.Configurations.RemoveAt(1)
            d.PathName = ""
            run()
            Assert.Contains("Teil ist nicht gespeichert!", h.Status.Items.Cast(Of String))
            Assert.Single(d.Configurations)
        End Using
    End Sub

End Class
