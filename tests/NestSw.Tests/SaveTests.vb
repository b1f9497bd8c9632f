Imports System.IO

''' <summary>J34 Speichern Schliessen Öffnen, J35 DokumentPath, J40 SpeichernAlsNeu, and BgKompSpeichern (no job).</summary>
Public Class SaveTests

    ''' <summary>A stand-in host handed to the form, holding the active document Folder\Name.Ext and then a part "Welle".</summary>
    Private Shared Function Host(h As Harness, Typ As Integer, Name As String, Optional ReadOnlyFlag As Boolean = False) As SldWorks
        Dim app As New SldWorks
        h.Connect(app)
        ' The named document is added first, so it is Documents(0) in every test that uses this
        ' host.
        Dim d = app.AddDocument(New DrawingDoc With {.DocType = Typ, .PathName = h.Folder & "\" & Name, .ReadOnlyFlag = ReadOnlyFlag})
        app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = h.Folder & "\Welle.SLDPRT"})
        ' "Welle" was added last, so the named document is activated explicitly to make it the one
        ' the chain works on.
        app.ActivateDoc(d.PathName)
        Return app
    End Function

    Private Shared Function Lines(h As Harness) As String()
        Return h.Status.Items.Cast(Of String).ToArray
    End Function

    <Fact>
    Public Sub SpeichernSchliessenOffnenSavesClosesAndReopensTheDocument()
        Using h As New Harness()
            Dim app = Host(h, 1, "Bolzen.SLDPRT")
            ' The indices follow the order of AddDocument in Host.
            Dim d = app.Documents(0), welle = app.Documents(1)
            h.RunChain(h.NewChain("Speichern Schliessen Öffnen", "Dokument"))
            Assert.True(File.Exists(h.Folder & "\Bolzen.SLDPRT"))
            Assert.Equal(1, d.SaveCount)
            ' Saved is keyed by the lower-cased full path.
            Assert.Same(d, app.Saved((h.Folder & "\Bolzen.SLDPRT").ToLowerInvariant))
            ' After closing and reopening, the same document object comes back at the end of the
            ' list, behind "Welle", and is active again.
            Assert.Equal({welle, d}, app.Documents.ToArray)
            Assert.Same(d, app.ActiveDocument)
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub SpeichernSchliessenOffnenStopsForReadOnlyOrFailedSave()
        Using h As New Harness()
            ' Read-only, not to be saved: "Abgebrochen", and the document stays open as it was.
            Dim app = Host(h, 2, "Motor.SLDASM", ReadOnlyFlag:=True)
            Dim chain = h.NewChain("Speichern Schliessen Öffnen", "Dokument")
            ' With "Speichern" off and the document read-only, the chain has nothing it may save
            ' and must abort.
            h.SetOption(chain, "Speichern", "False")
            Dim before = app.Documents.ToArray
            h.RunChain(chain)
            Assert.Contains("  **********************   Abgebrochen !!!   *****************************  ", Lines(h))
            Assert.Equal(before, app.Documents.ToArray)
            Assert.Empty(h.Dialogs)
            ' A save that fails (no such folder) leaves the document open.
            app = Host(h, 1, "Fehlt\Bolzen.SLDPRT")
            before = app.Documents.ToArray
            h.RunChain(h.NewChain("Speichern Schliessen Öffnen", "Dokument"))
            Assert.Contains("Dokument ist nicht gespeichert !    " & h.Folder & "\Fehlt\Bolzen.SLDPRT", Lines(h))
            Assert.Equal(before, app.Documents.ToArray)
            ' The failed save leaves the document's save count at zero.
            Assert.Equal(0, before(0).SaveCount)
        End Using
    End Sub

    <Fact>
    Public Sub DokumentPathPresetsPutTheFolderOnTheClipboardAndOpenIt()
        Using h As New Harness()
            h.BuildPresets()
            Host(h, 1, "Bolzen.SLDPRT")
            ' Clearing the clipboard first means the text checked below can only come from the
            ' chain.
            Clipboard.Clear()
            h.RunChain(h.Chain("Dokument Ordner in Zwischenablage"))
            Assert.Equal(h.Folder, Clipboard.GetText())
            Assert.Contains("strActDocOrdner: " & h.Folder, Lines(h))
            ' "Öffnen" also starts the file explorer, which cannot run here: the call is reached and fails.
            Host(h, 2, "Sub\Motor.SLDASM")
            h.RunChain(h.Chain("Dokument Ordner öffnen"))
            ' The clipboard holds the active document's path up to its last backslash: "...\Sub"
            ' for "...\Sub\Motor.SLDASM".
            Assert.Equal(h.Folder & "\Sub", Clipboard.GetText())
            ' The failed start of the file explorer shows up as a status line with this prefix.
            Assert.Contains(Lines(h), Function(s) s.StartsWith("DokumentPath: :::"))
        End Using
    End Sub

    <Fact>
    Public Sub SpeichernAlsNeuSavesTheReadOnlyModelAndItsDrawingBesideIt()
        Using h As New Harness()
            ' The drawing of the same name is open before its model.
            Dim app As New SldWorks
            h.Connect(app)
            Dim drw = app.AddDocument(New DrawingDoc With {.DocType = 3, .PathName = h.Folder & "\Bolzen.SLDDRW", .ReadOnlyFlag = True})
            Dim model = app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = h.Folder & "\Bolzen.SLDPRT", .ReadOnlyFlag = True})
            ' The empty file puts the drawing on disk under the model's name with the extension
            ' ".SLDDRW".
            File.WriteAllText(drw.PathName, "")
            h.RunChain(h.NewChain("SpeichernAlsNeu", "Dokument"))
            Assert.Empty(h.Dialogs)
            ' Each of the model and the drawing is saved exactly once.
            Assert.Equal({1, 1}, {model.SaveCount, drw.SaveCount})
            Assert.Same(model, app.Saved(model.PathName.ToLowerInvariant))
            Assert.Same(drw, app.Saved((h.Folder & "\Bolzen.SLDDRW").ToLowerInvariant))
            ' The drawing keeps its path, because it is saved beside the model under the same
            ' name.
            Assert.Equal(h.Folder & "\Bolzen.SLDDRW", drw.PathName)
        End Using
    End Sub

    <Fact>
    Public Sub SpeichernAlsNeuRefusesAWritableModelUnlessTheOptionAllowsIt()
        Using h As New Harness()
            Dim app = Host(h, 2, "Motor.SLDASM")
            Dim model = app.Documents(0)
            Dim chain = h.NewChain("SpeichernAlsNeu", "Dokument")
            h.RunChain(chain)
            Assert.Contains(h.Dialogs, Function(d) d.Contains("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!"))
            Assert.Equal(0, model.SaveCount)
            ' Allowed, it saves the model, which has no drawing.
            h.SetOption(chain, "Nur schreibgeschutzte Dokumente", "False")
            ' The same application is connected again before the second run with the option
            ' allowed.
            h.Connect(app)
            h.RunChain(chain)
            Assert.Equal(1, model.SaveCount)
            ' Motor.SLDASM has no drawing file in the folder, so only the model is saved and the
            ' missing drawing is logged.
            Assert.Contains("Keine Zeichnung für    " & model.PathName, Lines(h))
        End Using
    End Sub

    <Fact>
    Public Sub BgKompSpeichernSavesTheSelectedPartAndItsDrawingUnderTheAssemblyName()
        Using h As New Harness()
            Dim app As New SldWorks
            h.Connect(app)
            ' The part's title shows no extension, as where the system hides them.
            Dim part = app.AddDocument(New DrawingDoc With {.DocType = 1, .PathName = h.Folder & "\Blech.SLDPRT", .Title = "Blech"})
            Dim drw = app.AddDocument(New DrawingDoc With {.DocType = 3, .PathName = h.Folder & "\Blech.SLDDRW"})
            Dim asm = app.AddDocument(New DrawingDoc With {.DocType = 2, .PathName = h.Folder & "\Top.SLDASM"})
            File.WriteAllText(drw.PathName, "")
            ' The assembly file is given content so that the test can later prove it was not
            ' overwritten.
            File.WriteAllText(asm.PathName, "Baugruppe")
            ' Suppressed or lightweight: the component has no model document.
            Dim komp As New Component2 With {.Doc = asm, .Name = "Blech-1"}
            komp.SelectInDoc(False)
            ' The method is called directly by name with an empty argument, not through a chain.
            h.Call("BgKompSpeichern", "")
            Assert.Contains(h.Dialogs, Function(s) s.Contains("Ausgewählte Objekt ist nicht zu kopieren!!!"))
            Assert.Equal(0, part.SaveCount)
            komp.ModelDoc = part
            h.Call("BgKompSpeichern", "")
            Assert.Equal(1, part.SaveCount)
            ' The drawing is renamed to the assembly's name with the drawing extension, so
            ' "Blech.SLDDRW" becomes "Top.SLDDRW".
            Assert.Equal(h.Folder & "\Top.SLDDRW", drw.PathName)
            Assert.Equal("Baugruppe", File.ReadAllText(asm.PathName))
        End Using
    End Sub

End Class
