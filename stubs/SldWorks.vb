' Stand-in for the CAD program's API (the host stand-in). The CAD program cannot run here, so this
' library gives the namespaces that src/ imports, with only the types and members that src/ uses,
' written from those callers. It holds plain in-memory state: documents, configurations,
' properties, features, sheets, views, annotations and a selection. Tests and tries build their
' documents through its public members. One family of names shares one class chain, so that the
' casts between them that the program makes work; the members sit on the first class of a chain.
Imports System.Collections.Generic

Namespace SolidWorks.Interop.sldworks

    ''' <summary>Something that belongs to a document and can be selected.</summary>
    Public Class SwItem
        Public Doc As IModelDoc2
        Public Name As String = ""
        Public SelType As Integer

        ''' <summary>Puts this item into its document's selection.</summary>
        Public Function SelectInDoc(Append As Boolean) As Boolean
            If Doc Is Nothing Then Return False
            If Not Append Then Doc.ClearSelection2(True)
            Doc.SelMgr.Add(Me, SelType)
            Return True
        End Function
    End Class

    ' ---------------------------------------------------------------- the application

    Public Class ISldWorks
        Public Documents As New List(Of IModelDoc2)
        Public ActiveDocument As IModelDoc2
        Public CommandInProgress As Boolean
        Public ProcessId As Integer = Process.GetCurrentProcess().Id

        Public ReadOnly Property ActiveDoc As Object
            Get
                Return ActiveDocument
            End Get
        End Property

        ''' <summary>Opens a document in the stand-in and makes it the active one.</summary>
        Public Function AddDocument(Doc As IModelDoc2) As IModelDoc2
            Documents.Add(Doc)
            Doc.App = Me
            ActiveDocument = Doc
            Return Doc
        End Function

        Public Function FindDocument(Name As String) As IModelDoc2
            For Each d In Documents
                If String.Equals(d.GetPathName, Name, StringComparison.OrdinalIgnoreCase) Then Return d
            Next
            For Each d In Documents
                If String.Equals(d.GetTitle, Name, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(IO.Path.GetFileNameWithoutExtension(d.GetTitle), Name, StringComparison.OrdinalIgnoreCase) Then Return d
            Next
            Return Nothing
        End Function

        Public Function ActivateDoc(Name As String) As Object
            Dim d = FindDocument(Name)
            If d IsNot Nothing Then ActiveDocument = d
            Return d
        End Function

        Public Function ActivateDoc2(Name As String, Silent As Boolean, ByRef Errors As Integer) As Object
            Dim d = ActivateDoc(Name)
            Errors = If(d Is Nothing, 1, 0)
            Return d
        End Function

        Public Sub CloseDoc(Name As String)
            Dim d = FindDocument(Name)
            If d Is Nothing Then Return
            Documents.Remove(d)
            If ActiveDocument Is d Then ActiveDocument = If(Documents.Count > 0, Documents(Documents.Count - 1), Nothing)
        End Sub

        ''' <summary>Opens the document at Path: the open one, else the one that a save wrote there.</summary>
        Public Function OpenDoc6(Path As String, Type As Integer, Options As Integer, Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As Object
            Dim d = FindDocument(Path)
            If d Is Nothing AndAlso IO.File.Exists(Path) AndAlso Saved.ContainsKey(Path.ToLowerInvariant) Then
                d = Saved(Path.ToLowerInvariant)
                AddDocument(d)
            End If
            Errors = If(d Is Nothing, 2, 0)
            If d IsNot Nothing Then ActiveDocument = d
            Return d
        End Function

        ''' <summary>The documents that Save and SaveAs wrote, by lower-case path.</summary>
        Public Saved As New Dictionary(Of String, IModelDoc2)

        ''' <summary>Creates a new drawing from a template file: each line "sheet;paper size;width;height".</summary>
        Public Function NewDocument(Template As String, PaperSize As Integer, Width As Double, Height As Double) As Object
            ' Reads the template as a plain text file of "sheet;paper size;width;height" lines and
            ' ignores the PaperSize, Width and Height arguments, whereas SolidWorks opens a
            ' drawing template document and uses those arguments.
            If Not IO.File.Exists(Template) Then Return Nothing
            Dim d As New DrawingDoc With {.DocType = 3, .Template = Template}
            For Each line In IO.File.ReadAllLines(Template)
                Dim p = line.Split(";"c)
                If p.Length < 4 OrElse p(0).StartsWith("'") Then Continue For
                d.AddSheet(p(0), CInt(p(1)), Val(p(2)), Val(p(3)))
            Next
            Return AddDocument(d)
        End Function

        Public Function GetMathUtility() As MathUtility
            Return New MathUtility
        End Function

        ''' <summary>The bitmap files that GetPreviewBitmapFile was asked to write, in order.</summary>
        Public Previews As New List(Of String)

        ''' <summary>
        ''' Only records the requested bitmap path and returns False; no file is written, whereas
        ''' SolidWorks writes the preview bitmap and returns True on success.
        ''' </summary>
        Public Function GetPreviewBitmapFile(Document As String, Configuration As String, Bitmap As String) As Boolean
            Previews.Add(Bitmap)
            Return False
        End Function

        Public Function GetProcessID() As Integer
            Return ProcessId
        End Function
    End Class

    Public Class SldWorks
        Inherits ISldWorks
    End Class

    ' ---------------------------------------------------------------- documents

    ''' <summary>A part (1), assembly (2) or drawing (3) document.</summary>
    Public Class IModelDoc2
        Public App As ISldWorks
        Public DocType As Integer = 1
        Public PathName As String = ""
        ' The title the host shows (an unsaved document's, or a file name without its extension); "" shows the file name.
        Public Title As String = ""
        Public ReadOnlyFlag As Boolean
        Public Template As String = ""
        Public SaveCount As Integer
        Public Configurations As New List(Of Configuration)
        Public ActiveConfigurationItem As Configuration
        Public Features As New List(Of Feature)
        Public Sheets As New List(Of Sheet)
        Public CurrentSheet As Sheet
        Public ActiveViewItem As View
        Public Toggles As New Dictionary(Of Integer, Boolean)
        Public IntegerPreferences As New Dictionary(Of Integer, Integer)
        Public DoublePreferences As New Dictionary(Of Integer, Double)
        Public SelMgr As New SelectionMgr
        Public Ext As ModelDocExtension
        Public FeatMgr As FeatureManager
        Public ConfMgr As ConfigurationManager
        Public Rebuilds As Integer
        Public Sub New()
            Ext = New ModelDocExtension With {.Doc = Me}
            FeatMgr = New FeatureManager With {.Doc = Me}
            ConfMgr = New ConfigurationManager With {.Doc = Me}
            SelMgr.Doc = Me
            AddConfiguration("Standard")
        End Sub

        Public Shadows Function [GetType]() As Integer
            Return DocType
        End Function

        Public Function GetPathName() As String
            Return PathName
        End Function

        Public Function GetTitle() As String
            If PathName <> "" AndAlso Title = "" Then Return IO.Path.GetFileName(PathName.Replace("\", "/"))
            Return Title
        End Function

        Public Function IsOpenedReadOnly() As Boolean
            Return ReadOnlyFlag
        End Function

        ' configurations

        Public Function AddConfiguration(Name As String, Optional Parent As Configuration = Nothing) As Configuration
            Dim c As New Configuration With {.Doc = Me, .Name = Name, .Parent = Parent}
            Configurations.Add(c)
            If ActiveConfigurationItem Is Nothing Then ActiveConfigurationItem = c
            Return c
        End Function

        Public Function GetActiveConfiguration() As Object
            Return ActiveConfigurationItem
        End Function

        Public Function IGetActiveConfiguration() As Configuration
            Return ActiveConfigurationItem
        End Function

        Public Function GetConfigurationByName(Name As String) As Object
            Return Configurations.Find(Function(c) c.Name = Name)
        End Function

        Public Function GetConfigurationNames() As String()
            Return Configurations.ConvertAll(Function(c) c.Name).ToArray
        End Function

        Public Function ShowConfiguration2(Name As String) As Boolean
            Dim c = Configurations.Find(Function(x) x.Name = Name)
            If c Is Nothing Then Return False
            ActiveConfigurationItem = c
            Return True
        End Function

        Public ReadOnly Property ConfigurationManager As ConfigurationManager
            Get
                Return ConfMgr
            End Get
        End Property

        Public ReadOnly Property Extension As ModelDocExtension
            Get
                Return Ext
            End Get
        End Property

        Public ReadOnly Property FeatureManager As FeatureManager
            Get
                Return FeatMgr
            End Get
        End Property

        Public ReadOnly Property SelectionManager As Object
            Get
                Return SelMgr
            End Get
        End Property

        ' features

        Public Function AddFeature(f As Feature) As Feature
            f.Doc = Me
            Features.Add(f)
            Return f
        End Function

        Public Function FirstFeature() As Object
            Return If(Features.Count > 0, Features(0), Nothing)
        End Function

        Public Function IFirstFeature() As Feature
            Return CType(FirstFeature(), Feature)
        End Function

        ''' <summary>
        ''' Only counts rebuilds; SolidWorks rebuilds the model here.
        ''' </summary>
        Public Function EditRebuild3() As Boolean
            Rebuilds += 1
            Return True
        End Function

        ''' <summary>
        ''' TopOnly is ignored: each call counts as one rebuild, the same as EditRebuild3.
        ''' </summary>
        Public Function ForceRebuild3(TopOnly As Boolean) As Boolean
            Return EditRebuild3()
        End Function

        Public Function EditRebuild() As Boolean
            Return EditRebuild3()
        End Function

        ''' <summary>
        ''' Empty here; in SolidWorks it redraws the graphics area.
        ''' </summary>
        Public Sub GraphicsRedraw2()
        End Sub

        ''' <summary>
        ''' Empty here; in SolidWorks it zooms the view to fit the model.
        ''' </summary>
        Public Sub ViewZoomtofit2()
        End Sub

        Public Sub BlankSketch()
            For Each o In SelMgr.Items
                If TypeOf o Is Feature Then CType(o, Feature).Visible = False
            Next
        End Sub

        Public Sub EditUnsuppress2()
            For Each o In SelMgr.Items
                If TypeOf o Is Feature Then CType(o, Feature).Suppressed = False
            Next
        End Sub

        ''' <summary>Deletes the selected annotations, features and views; False when a selected feature is locked and stays.</summary>
        Public Function EditDelete() As Boolean
            Dim deleted = True
            For Each o In SelMgr.Items.ToArray
                If TypeOf o Is Annotation Then
                    Dim a = CType(o, Annotation)
                    If a.Owner IsNot Nothing Then a.Owner.Annotations.Remove(a)
                ElseIf TypeOf o Is Feature AndAlso CType(o, Feature).Locked Then
                    deleted = False
                ElseIf TypeOf o Is Feature Then
                    Features.Remove(CType(o, Feature))
                ElseIf TypeOf o Is View Then
                    Dim v = CType(o, View)
                    If v.Sheet IsNot Nothing Then v.Sheet.Views.Remove(v)
                End If
            Next
            ClearSelection2(True)
            Return deleted
        End Function

        Public Function ClearSelection2(All As Boolean) As Boolean
            SelMgr.Items.Clear()
            SelMgr.Types.Clear()
            Return True
        End Function

        ''' <summary>Sets the feature properties of the selected features (here: the name of the first).</summary>
        Public Function SelectedFeatureProperties(Color As Integer, Ambient As Double, Diffuse As Double, Specular As Double, Shininess As Double, Transparency As Double, Emission As Double, UsePartProps As Boolean, Suppressed As Boolean, FeatureName As String) As Boolean
            ' Only the FeatureName is applied, and only to the first selected feature; the color,
            ' lighting, transparency and Suppressed arguments are ignored, whereas SolidWorks
            ' applies them to the selected features.
            If SelMgr.Items.Count = 0 OrElse Not TypeOf SelMgr.Items(0) Is Feature Then Return False
            CType(SelMgr.Items(0), Feature).Name = FeatureName
            Return True
        End Function

        ' user preferences

        Public Function SetUserPreferenceToggle(Id As Integer, Value As Boolean) As Boolean
            Toggles(Id) = Value
            Return True
        End Function

        ' saving

        ''' <summary>Writes a small file at Path and remembers this document there.</summary>
        Public Function SaveTo(Path As String) As Boolean
            If Path = "" Then Return False
            Try
                ' Writes one line of text, not a document file that SolidWorks could open;
                ' OpenDoc6 gets the document back only through App.Saved.
                IO.File.WriteAllText(Path, "stand-in document type " & DocType & ": " & GetTitle())
            Catch
                Return False
            End Try
            SaveCount += 1
            If App IsNot Nothing Then App.Saved(Path.ToLowerInvariant) = Me
            Return True
        End Function

        ''' <summary>Saves at the document's path; a read-only document only with option 512, as SpeichernAlsNeu saves them.</summary>
        Public Function Save3(Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
            Dim ok = (Not ReadOnlyFlag OrElse (Options And 512) <> 0) AndAlso SaveTo(PathName)
            Errors = If(ok, 0, 1)
            Return ok
        End Function

        Public Function SaveAs(NewName As String) As Boolean
            If Not SaveTo(NewName) Then Return False
            PathName = NewName
            Return True
        End Function

        ''' <summary>
        ''' Version and Options are ignored; the result is 0 on success and 1 on any failure.
        ''' </summary>
        Public Function SaveAs3(NewName As String, Version As Integer, Options As Integer) As Integer
            Return If(SaveAs(NewName), 0, 1)
        End Function

        ' assemblies

        Public RootComponent As Component2

        Public Sub HideComponent2()
            ShowSelected(False)
        End Sub

        Public Sub ShowComponent2()
            ShowSelected(True)
        End Sub

        Private Sub ShowSelected(Show As Boolean)
            Dim state = ActiveConfigurationItem.ActiveDisplayState
            For Each o In SelMgr.Items
                If TypeOf o Is Component2 Then CType(o, Component2).SetVisible(state, Show)
            Next
        End Sub

        ' drawings

        Public Function AddSheet(Name As String, Optional PaperSize As Integer = 12, Optional Width As Double = 0.42, Optional Height As Double = 0.297) As Sheet
            Dim s As New Sheet With {.Doc = Me, .Name = Name, .PaperSize = PaperSize, .Width = Width, .Height = Height}
            Sheets.Add(s)
            If CurrentSheet Is Nothing Then CurrentSheet = s
            Return s
        End Function

        Public Function GetCurrentSheet() As Object
            Return CurrentSheet
        End Function

        Public Function GetSheetNames() As String()
            Return Sheets.ConvertAll(Function(s) s.Name).ToArray
        End Function

        Public Function Item(Name As String) As Object
            Return Sheets.Find(Function(s) s.Name = Name)
        End Function

        Public Function ActivateSheet(Name As String) As Boolean
            Dim s = Sheets.Find(Function(x) x.Name = Name)
            If s Is Nothing Then Return False
            CurrentSheet = s
            ActiveViewItem = Nothing
            Return True
        End Function

        Public Function FindView(Name As String) As View
            For Each s In Sheets
                Dim v = s.Views.Find(Function(x) x.Name = Name)
                If v IsNot Nothing Then Return v
            Next
            Return Nothing
        End Function

        Public Function ActivateView(Name As String) As Boolean
            Dim v = FindView(Name)
            If v Is Nothing Then Return False
            ActiveViewItem = v
            Return True
        End Function

        Public ReadOnly Property ActiveDrawingView As Object
            Get
                Return ActiveViewItem
            End Get
        End Property

        Public Editing As String = "Sheet"

        Public Sub EditSheet()
            Editing = "Sheet"
        End Sub

        Public Sub EditTemplate()
            Editing = "Template"
        End Sub

        Public Function SetupSheet5(Name As String, PaperSize As Integer, TemplateIn As Integer, Scale1 As Double, Scale2 As Double, FirstAngle As Boolean, TemplateName As String, Width As Double, Height As Double, PropertyViewName As String, RemoveModifiedNotes As Boolean) As Boolean
            Dim s = CurrentSheet
            If s Is Nothing Then Return False
            s.Name = Name
            s.PaperSize = PaperSize
            s.TemplateSize = TemplateIn
            s.Scale1 = Scale1
            s.Scale2 = Scale2
            s.FirstAngle = FirstAngle
            s.TemplateName = TemplateName
            s.Resize(Width, Height)
            s.PropertyView = PropertyViewName
            Return True
        End Function

        Public PaletteViewNames As String()
        Public PaletteSource As String

        Public Function GenerateViewPaletteViews(FileName As String) As Boolean
            PaletteSource = FileName
            Dim m = If(App Is Nothing, Nothing, App.FindDocument(FileName))
            If m IsNot Nothing Then PaletteViewNames = m.ModelViews
            Return PaletteViewNames IsNot Nothing
        End Function

        Public Function GetDrawingPaletteViewNames() As Object
            Return PaletteViewNames
        End Function

        Public Function AddView(Name As String, X As Double, Y As Double) As View
            Dim v As New View With {.Doc = Me, .Name = Name, .Sheet = CurrentSheet}
            v.Position = New Double() {X, Y}
            CurrentSheet.Views.Add(v)
            ActiveViewItem = v
            Return v
        End Function

        Public Function DropDrawingViewFromPalette2(Name As String, X As Double, Y As Double, Z As Double) As Object
            If PaletteViewNames Is Nothing OrElse Array.IndexOf(PaletteViewNames, Name) < 0 Then Return Nothing
            Dim v = AddView(Name, X, Y)
            v.OrientationName = Name
            IView.StandardAxes.TryGetValue(Name, v.Axes)
            v.ReferencedDocumentItem = If(App Is Nothing, Nothing, App.FindDocument(PaletteSource))
            Return v
        End Function

        Public Function CreateUnfoldedViewAt3(X As Double, Y As Double, Z As Double, NotAligned As Boolean) As Object
            If ActiveViewItem Is Nothing Then Return Nothing
            Dim parent = ActiveViewItem
            Dim v = AddView("Drawing View" & (CurrentSheet.Views.Count + 1), X, Y)
            v.ReferencedDocumentItem = parent.ReferencedDocumentItem
            v.ReferencedConfiguration = parent.ReferencedConfiguration
            v.ParentView = parent
            v.ProjectFrom(parent)
            ClearSelection2(True)
            Return v
        End Function

        Public Function CreateFlatPatternViewFromModelView3(ModelName As String, Configuration As String, X As Double, Y As Double, Z As Double, HideBendLines As Boolean, FlipView As Boolean) As Object
            Dim v = AddView("Flat Pattern" & (CurrentSheet.Views.Count + 1), X, Y)
            v.ReferencedDocumentItem = If(App Is Nothing, Nothing, App.FindDocument(ModelName))
            v.ReferencedConfiguration = Configuration
            v.FlatPattern = True
            v.ShowFlatPattern()
            Return v
        End Function

        Public Function DrawingViewRotate(Angle As Double) As Boolean
            If ActiveViewItem Is Nothing Then Return False
            ActiveViewItem.Angle += Angle
            Return True
        End Function

        ''' <summary>Adds a dimension on the selected sketch entities to the active view.</summary>
        Public Function AddDimension2(X As Double, Y As Double, Z As Double) As Object
            If ActiveViewItem Is Nothing OrElse SelMgr.Items.Count = 0 Then Return Nothing
            Dim value As Double = 0
            For Each o In SelMgr.Items
                If TypeOf o Is SketchLine Then value = CType(o, SketchLine).Length
            Next
            Dim d = ActiveViewItem.AddDimension(value)
            d.Position = New Double() {X, Y, Z}
            Return d
        End Function
    End Class

    Public Class ModelDoc2
        Inherits IModelDoc2
    End Class

    Public Class IPartDoc
        Inherits ModelDoc2
    End Class

    Public Class PartDoc
        Inherits IPartDoc
    End Class

    Public Class IAssemblyDoc
        Inherits PartDoc
    End Class

    Public Class AssemblyDoc
        Inherits IAssemblyDoc
    End Class

    Public Class IDrawingDoc
        Inherits AssemblyDoc
    End Class

    ''' <summary>The one concrete document class: a part, assembly or drawing by its DocType.</summary>
    Public Class DrawingDoc
        Inherits IDrawingDoc
    End Class

    Public Class IModelDocExtension
        Inherits SwItem

        Public Function CustomPropertyManager(ConfigName As String) As CustomPropertyManager
            If ConfigName = "" Then Return Doc.DocumentProperties
            Dim c = Doc.Configurations.Find(Function(x) x.Name = ConfigName)
            Return If(c Is Nothing, Nothing, c.CustomPropertyManager)
        End Function

        ''' <summary>Selects a view, sheet, feature or annotation of the document by its name.</summary>
        Public Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, Options As Integer) As Boolean
            ' The Type string matters only for "EXTSKETCHSEGMENT"; any other name is tried against
            ' views, sheets, features and components in that order. X, Y, Z, Mark, Callout and
            ' Options are ignored, whereas SolidWorks selects the entity of the given type.
            If Type = "EXTSKETCHSEGMENT" Then Return Doc.SelectSketchSegment(Name, Append)
            Dim found As SwItem = Doc.FindView(Name)
            If found Is Nothing Then found = Doc.Sheets.Find(Function(s) s.Name = Name)
            If found Is Nothing Then found = Doc.FindFeature(Name)
            If found Is Nothing Then found = Doc.FindComponent(Name)
            If found Is Nothing Then Return False
            Return found.SelectInDoc(Append)
        End Function

        Public Function DeleteSelection2(Options As Integer) As Boolean
            Return Doc.EditDelete()
        End Function

        Public Function GetUserPreferenceDouble(Id As Integer, Options As Integer) As Double
            Dim v As Double
            ' An id that was never stored gives 0 here, whereas SolidWorks returns the document's
            ' current setting.
            Doc.DoublePreferences.TryGetValue(Id, v)
            Return v
        End Function

        Public Function SetUserPreferenceInteger(Id As Integer, Options As Integer, Value As Integer) As Boolean
            Doc.IntegerPreferences(Id) = Value
            Return True
        End Function

        Public ToolboxType As Integer

        Public Property ToolboxPartType As Integer
            Get
                Return ToolboxType
            End Get
            Set(value As Integer)
                ToolboxType = value
            End Set
        End Property

        Public ZoomedToSheet As Integer

        ''' <summary>
        ''' Only counts calls; nothing is zoomed.
        ''' </summary>
        Public Sub ViewZoomtoSheet()
            ZoomedToSheet += 1
        End Sub
    End Class

    Public Class ModelDocExtension
        Inherits IModelDocExtension
    End Class

    ' ---------------------------------------------------------------- selection

    Public Class ISelectionMgr
        Public Doc As IModelDoc2
        Public Items As New List(Of Object)
        Public Types As New List(Of Integer)

        Public Sub Add(Item As Object, Type As Integer)
            Items.Add(Item)
            Types.Add(Type)
        End Sub

        Public Function CreateSelectData() As Object
            Return New SelectData
        End Function

        Public Function GetSelectedObjectCount2(Mark As Integer) As Integer
            ' Mark is ignored: every selected object is counted, whatever mark it was selected
            ' with.
            Return Items.Count
        End Function

        Public Function GetSelectedObject6(Index As Integer, Mark As Integer) As Object
            If Index < 1 OrElse Index > Items.Count Then Return Nothing
            Return Items(Index - 1)
        End Function

        Public Function GetSelectedObject(Index As Integer) As Object
            Return GetSelectedObject6(Index, -1)
        End Function

        Public Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer
            If Index < 1 OrElse Index > Types.Count Then Return 0
            Return Types(Index - 1)
        End Function

        Public Function GetSelectedObjectsComponent4(Index As Integer, Mark As Integer) As Object
            Dim o = GetSelectedObject6(Index, Mark)
            If TypeOf o Is Component2 Then Return o
            Return Nothing
        End Function
    End Class

    Public Class SelectionMgr
        Inherits ISelectionMgr
    End Class

    Public Class ISelectData
        Public Mark As Integer
        Public View As Object
    End Class

    Public Class SelectData
        Inherits ISelectData
    End Class

End Namespace
