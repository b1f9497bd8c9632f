''' <summary>J33 Eigenschaften (with EigAdd3), J36 Eigenschaften aus Tabelle, J43 ExcludeFromCutList.</summary>
Public Class PropertyTests

    Private Shared Function Doc(App As SldWorks, Path As String, Type As Integer) As DrawingDoc
        Dim d As New DrawingDoc With {.DocType = Type, .PathName = Path}
        App.AddDocument(d)
        Return d
    End Function

    ''' <summary>The stored value of a property in a configuration ("" for the document's own), Nothing if absent.</summary>
    Private Shared Function Prop(d As IModelDoc2, Conf As String, Name As String) As String
        ' Get2 fills v and reports whether the property exists; a missing one gives Nothing, and
        ' "" as configuration means the document's own properties.
        Dim v = "", r = ""
        Return If(d.Extension.CustomPropertyManager(Conf).Get2(Name, v, r), v, Nothing)
    End Function

    Private Shared Sub Run(h As Harness, App As SldWorks, ChainName As String)
        ' Connects before each run so the chain sees the application's current documents.
        h.Connect(App)
        h.RunChain(ChainName)
    End Sub

    <Fact>
    Public Sub EigPresetsWriteTheLinkedPropertiesIntoEveryConfiguration()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim d = Doc(app, "C:\Proj\Blech.SLDPRT", 1)
            ' Var2 is derived from the first configuration.
            d.AddConfiguration("Var2", d.Configurations(0))
            ' An existing Werkstoff value of another type in Var2 must be replaced.
            d.Extension.CustomPropertyManager("Var2").Add3("Werkstoff", 11, "Alt", 0)
            Run(h, app, h.Chain("Eig: Blechdicke (nur Blechteile)"))
            Run(h, app, h.Chain("Eig: Werkstoff"))
            For Each c In {"Standard", "Var2"}
                ' Each configuration gets links that name itself, and the three leading spaces are
                ' kept.
                Assert.Equal("   Platte t= ""Dicke@" & c & "@Blech.SLDPRT""", Prop(d, c, "Benennung"))
                Assert.Equal("   Plate t= ""Dicke@" & c & "@Blech.SLDPRT""", Prop(d, c, "Designation"))
                Assert.Equal("""SW-Material@@" & c & "@Blech.SLDPRT""", Prop(d, c, "Werkstoff"))
                ' The replaced property ends with type 30.
                Assert.Equal(30, d.Extension.CustomPropertyManager(c).GetType2("Werkstoff"))
            Next
            ' The document's own properties get no Werkstoff.
            Assert.Null(Prop(d, "", "Werkstoff"))
            Assert.Contains("NeueWert: ""SW-Material@@Var2@Blech.SLDPRT""", h.Status.Items.Cast(Of String))

            ' The "-ND-" preset overwrites the linked value in every configuration.
            Run(h, app, h.Chain("Eig: Werkstoff= -ND-"))
            Assert.Equal("-ND-", Prop(d, "Standard", "Werkstoff"))
            Assert.Equal("-ND-", Prop(d, "Var2", "Werkstoff"))
        End Using
    End Sub

    <Fact>
    Public Sub EigenschaftenWritesOnlyTheChosenConfigurations()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim d = Doc(app, "C:\Proj\Teil.SLDPRT", 1)
            Dim std = d.Configurations(0)
            d.AddConfiguration("Var2", std)
            d.AddConfiguration("StandardSM-FLAT-PATTERN", std)
            d.AddConfiguration("Var3")
            d.AddConfiguration("Var4")
            Dim chain = h.NewChain("Eigenschaften", "Dokument")
            ' With Alle False, derived and custom on and Var3 chosen, the chain writes Var3, Var2
            ' (derived from Standard) and the document's own properties; Standard, the flat
            ' pattern configuration and Var4 stay without it.
            h.SetOption(chain, "Konfiguration-Alle", "False")
            h.SetOption(chain, "Konfiguration-abgeleitete", "True")
            h.SetOption(chain, "Konfiguration-Benutzerdefiniert", "True")
            h.SetOption(chain, "Konfigurationen", "Var3")
            Run(h, app, chain)
            For Each c In {"Var3", "Var2", ""}
                Assert.Equal("   Material: ""SW-Material@@" & c & "@Teil.SLDPRT""---Gewicht: ""SW-Mass@@" & c & "@Teil.SLDPRT""", Prop(d, c, "GrundMakro"))
            Next
            For Each c In {"Standard", "StandardSM-FLAT-PATTERN", "Var4"}
                Assert.Null(Prop(d, c, "GrundMakro"))
            Next

            h.SetOption(chain, "Konfiguration-Alle", "True")
            ' With AktKonf only the active configuration, Var4, gets Aktiv, and the document level
            ' gets nothing.
            h.SetOption(chain, "Konfigurationen", "AktKonf")
            h.SetOption(chain, "Eigenschaften Name", "Aktiv")
            d.ShowConfiguration2("Var4")
            Run(h, app, chain)
            Assert.Equal({"Var4"}, d.Configurations.Where(Function(c) c.CustomPropertyManager.Names.Contains("Aktiv")).Select(Function(c) c.Name))
            Assert.Null(Prop(d, "", "Aktiv"))
        End Using
    End Sub

    <Fact>
    Public Sub EigenschaftenWritesADrawingsOwnPropertiesAndRefusesTheUnsetName()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim drw = Doc(app, "C:\Proj\Teil.SLDDRW", 3)
            Dim chain = h.NewChain("Eigenschaften", "Dokument")
            Run(h, app, chain)
            ' A drawing's link holds no configuration name, so it reads "@@@".
            Assert.Equal("   Material: ""SW-Material@@@Teil.SLDDRW""---Gewicht: ""SW-Mass@@@Teil.SLDDRW""", Prop(drw, "", "GrundMakro"))

            ' The name 0~0 is refused: no property is written, only a log line.
            h.SetOption(chain, "Eigenschaften Name", "0~0")
            Run(h, app, chain)
            Assert.Null(Prop(drw, "", "0~0"))
            Assert.Contains(h.Status.Items.Cast(Of String), Function(s) s.Contains("Eigenschaftenname darf nicht '0~0' sein"))
        End Using
    End Sub

    <Fact>
    Public Sub TabelleAIsWrittenIntoPartAndAssemblyAndRefusedOnADrawing()
        Using h As New Harness()
            h.BuildPresets()
            Dim chain = h.Chain("Eigenschaften Tabelle A")
            Dim app As New SldWorks
            Dim prt = Doc(app, "C:\Proj\Teil.SLDPRT", 1)
            prt.AddConfiguration("Var2", prt.Configurations(0))
            prt.ShowConfiguration2("Var2")
            Dim std = prt.Extension.CustomPropertyManager("Standard")
            std.Add3("Mat", 30, "Stahl", 0)
            std.Add3("Alt", 30, "weg", 0)
            Run(h, app, chain)
            For Each c In {"Standard", "Var2"}
                ' Alt is removed and Mat is overwritten with the material link, leaving exactly
                ' the five names of table A in each configuration.
                Assert.Equal({"Den", "Gewicht", "Mat", "Surf", "Vo"}, prt.Extension.CustomPropertyManager(c).Names.OrderBy(Function(n) n))
                Assert.Equal("""SW-Material@@" & c & "@Teil.SLDPRT""", Prop(prt, c, "Mat"))
                Assert.Equal("""SW-Mass@@" & c & "@Teil.SLDPRT""", Prop(prt, c, "Gewicht"))
            Next
            ' Var2 is active again after all configurations were written.
            Assert.Equal("Var2", prt.ActiveConfigurationItem.Name)

            Dim asm = Doc(app, "C:\Proj\Bg.SLDASM", 2)
            Run(h, app, chain)
            ' An assembly gets the volume link in its Standard configuration.
            Assert.Equal("""SW-Volumen@@Standard@Bg.SLDASM""", Prop(asm, "Standard", "Vo"))

            Dim drw = Doc(app, "C:\Proj\Bg.SLDDRW", 3)
            Run(h, app, chain)
            ' A drawing is refused with a dialog and gets no properties at all.
            Assert.Contains(h.Dialogs, Function(s) s.Contains("Nicht für SLDDRW !!!"))
            Assert.Null(drw.DocumentProperties.GetNames)
            Assert.Null(drw.Configurations(0).CustomPropertyManager.GetNames)
        End Using
    End Sub

    <Fact>
    Public Sub TabelleWithoutOverwriteKeepsValuesAndOtherProperties()
        Using h As New Harness()
            Dim app As New SldWorks
            Dim prt = Doc(app, "C:\Proj\Teil.SLDPRT", 1)
            prt.AddConfiguration("Var2")
            Dim std = prt.Extension.CustomPropertyManager("Standard")
            std.Add3("Mat", 30, "Stahl", 0)
            std.Add3("Alt", 30, "bleibt", 0)
            Dim chain = h.NewChain("Eigenschaften aus Tabelle", "Dokument")
            ' Without overwrite and without deleting, Mat keeps Stahl and Alt stays, while a
            ' missing property such as Den is added to each configuration with its own name.
            h.SetOption(chain, "Werte überschreiben", "False")
            h.SetOption(chain, "Andere Eigenschaften löschen", "False")
            Run(h, app, chain)
            Assert.Equal("Stahl", Prop(prt, "Standard", "Mat"))
            Assert.Equal("bleibt", Prop(prt, "Standard", "Alt"))
            Assert.Equal("""SW-Density@@Standard@Teil.SLDPRT""", Prop(prt, "Standard", "Den"))
            Assert.Equal("""SW-Density@@Var2@Teil.SLDPRT""", Prop(prt, "Var2", "Den"))
        End Using
    End Sub

    <Fact>
    Public Sub ExcludeFromCutListExcludesEveryFilledCutListFolderAndRebuilds()
        Using h As New Harness()
            h.BuildPresets()
            Dim app As New SldWorks
            Dim prt = Doc(app, "C:\Proj\Blech.SLDPRT", 1)
            Dim folders As New List(Of Feature)
            ' Body counts 0, 2, 0, 1; names use the list count before each add, so the pairs run
            ' from Feature0/Folder0 to Feature3/Folder3.
            For Each n In {0, 2, 0, 1}
                prt.AddFeature(New Feature With {.Name = "Feature" & folders.Count, .TypeName = "Extrusion"})
                folders.Add(prt.AddFeature(New Feature With {.Name = "Folder" & folders.Count, .TypeName = "CutListFolder", .SpecificFeature = New BodyFolder With {.Bodies = n}}))
            Next
            Run(h, app, h.Chain("Blechteile - ExcludeFromCutList"))
            ' Only folders holding bodies are excluded: 0, 2, 0, 1 give False, True, False, True.
            Assert.Equal({False, True, False, True}, folders.Select(Function(f) f.ExcludeFromCutList))
            Assert.False(prt.Features.Any(Function(f) f.TypeName = "Extrusion" AndAlso f.ExcludeFromCutList))
            ' One rebuild for the whole run.
            Assert.Equal(1, prt.Rebuilds)
            Assert.False(app.CommandInProgress)
            ' Folder3, holding one body, is logged.
            Assert.Contains("Feature name: Folder3", h.Status.Items.Cast(Of String))
            ' Refused where no part is active, it leaves no command in progress.
            Doc(app, "C:\Proj\Bg.SLDASM", 2)
            Run(h, app, h.Chain("Blechteile - ExcludeFromCutList"))
            Assert.Contains(h.Dialogs, Function(s) s.Contains("Nur für SLDPRT !!!"))
            Assert.False(app.CommandInProgress)
        End Using
    End Sub

End Class
