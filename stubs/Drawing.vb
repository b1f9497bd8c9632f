' Stand-in for the CAD program's API (the host stand-in): sheets, views, annotations and
' dimensions of a drawing, held as plain in-memory state.
Imports System.Collections.Generic

Namespace SolidWorks.Interop.sldworks

    Public Class ISheet
        Inherits SwItem
        Public PaperSize As Integer = 12
        Public TemplateSize As Integer = 12
        Public Width As Double = 0.42
        Public Height As Double = 0.297
        Public Scale1 As Double = 1
        Public Scale2 As Double = 1
        Public FirstAngle As Boolean = True
        Public TemplateName As String = ""
        Public PropertyView As String = ""
        Public Views As New List(Of View)
        Public TemplateReloads As Integer
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelSHEETS
        End Sub

        Public Function GetName() As String
            Return Name
        End Function

        Public Function GetViews() As Object
            If Views.Count = 0 Then Return Nothing
            Return Views.ToArray
        End Function

        Public Function GetSize(ByRef W As Double, ByRef H As Double) As Integer
            W = Width
            H = Height
            Return PaperSize
        End Function

        Public Function SetSize(Size As Integer, W As Double, H As Double) As Boolean
            PaperSize = Size
            Resize(W, H)
            Return True
        End Function

        ''' <summary>Width and height of 0 keep the sheet's size (the program passes 0 where it keeps the paper size).</summary>
        Public Sub Resize(W As Double, H As Double)
            If W <= 0 OrElse H <= 0 Then Return
            Width = W
            Height = H
        End Sub

        ''' <summary>Paper size, template size, scale 1 and 2, first angle, width, height, same custom property view.</summary>
        Public Function GetProperties2() As Object
            Return New Double() {PaperSize, TemplateSize, Scale1, Scale2, If(FirstAngle, 1, 0), Width, Height, 0}
        End Function

        Public Function SetProperties2(Size As Integer, Template As Integer, S1 As Double, S2 As Double, First As Boolean, W As Double, H As Double, SameView As Boolean) As Boolean
            PaperSize = Size
            TemplateSize = Template
            Scale1 = S1
            Scale2 = S2
            FirstAngle = First
            Resize(W, H)
            Return True
        End Function

        ''' <summary>
        ''' The FirstAngle and SameCustomProp arguments are ignored, so only the two scale numbers
        ''' change; the real call also sets the sheet's projection type from FirstAngle.
        ''' </summary>
        Public Function SetScale(S1 As Double, S2 As Double, FirstAngle As Boolean, SameCustomProp As Boolean) As Boolean
            If S1 <= 0 OrElse S2 <= 0 Then Return False
            Scale1 = S1
            Scale2 = S2
            Return True
        End Function

        Public Function GetTemplateName() As String
            Return TemplateName
        End Function

        ''' <summary>
        ''' Only counts the reload, and KeepModifications is ignored; the sheet itself is left
        ''' unchanged, whereas the real call reloads the sheet format from the template file.
        ''' </summary>
        Public Function ReloadTemplate(KeepModifications As Boolean) As Integer
            If Not IO.File.Exists(TemplateName) Then Return 1
            TemplateReloads += 1
            Return 0
        End Function

        Public Property CustomPropertyView As String
            Get
                Return PropertyView
            End Get
            Set(value As String)
                PropertyView = value
            End Set
        End Property

        Public SheetFormatName As String = ""

        Public Function GetSheetFormatName() As String
            Return SheetFormatName
        End Function

        ''' <summary>The sheet's table anchor for bills of materials.</summary>
        Public BomAnchor As New TableAnchor

        Public Function TableAnchor(Type As Integer) As TableAnchor
            Return BomAnchor
        End Function
    End Class

    Public Class Sheet
        Inherits ISheet
    End Class

    Public Class IView
        Inherits SwItem
        Public Sheet As Sheet
        Public Visible As Boolean = True
        Public PositionValue As Double() = {0, 0}
        Public Outline As Double() = {0, 0, 0.1, 0.1}
        Public ScaleRatioValue As Double() = {1, 1}
        Public UseSheetScale As Integer = 1
        Public UseParentScale As Boolean
        Public Angle As Double
        Public Type As Integer = 7
        Public OrientationName As String = ""
        Public ReferencedDocumentItem As IModelDoc2
        Public ReferencedConfiguration As String = ""
        Public DisplayState As String = ""
        Public DisplayMode As Integer
        Public TangentEdges As Integer = 1
        Public KeepLinkedToBom As Boolean
        Public KeepLinkedToBomName As String = ""
        Public ShowSheetMetalBendNotes As Boolean = True
        Public FlatPattern As Boolean
        Public ParentView As View
        Public AlignedWith As View
        Public Annotations As New List(Of Annotation)
        Public CenterMarksInserted As Integer
        Public RootComponent As DrawingComponent
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelDRAWINGVIEWS
        End Sub

        Public Function GetName2() As String
            Return Name
        End Function

        Public Function GetUniqueName() As String
            Return If(Sheet Is Nothing, "", Sheet.Name & "/") & Name
        End Function

        Public Function GetVisible() As Boolean
            Return Visible
        End Function

        ''' <summary>Read and set as a copy of the view's centre.</summary>
        Public Property Position As Object
            Get
                Return PositionValue.Clone
            End Get
            Set(value As Object)
                PositionValue = CType(CType(value, Double()).Clone, Double())
            End Set
        End Property

        ''' <summary>Read as a copy; setting it gives the view its own scale.</summary>
        Public Property ScaleRatio As Object
            Get
                Return ScaleRatioValue.Clone
            End Get
            Set(value As Object)
                ScaleRatioValue = New Double() {CDbl(value(0)), CDbl(value(1))}
                UseSheetScale = 0
            End Set
        End Property

        Public Property ScaleDecimal As Double
            Get
                Return ScaleRatioValue(0) / ScaleRatioValue(1)
            End Get
            Set(value As Double)
                ScaleRatioValue = New Double() {value, 1}
                UseSheetScale = 0
            End Set
        End Property

        Public Function GetOutline() As Object
            Return If(ModelOutline(), Outline)
        End Function

        Public Function GetReferencedModelName() As String
            Return If(ReferencedDocumentItem Is Nothing, "", ReferencedDocumentItem.GetPathName)
        End Function

        Public ReadOnly Property ReferencedDocument As Object
            Get
                Return ReferencedDocumentItem
            End Get
        End Property

        Public Function GetOrientationName() As String
            Return OrientationName
        End Function

        Public Function GetDisplayMode2() As Integer
            Return DisplayMode
        End Function

        ''' <summary>
        ''' Only Mode is stored; UseParent, Facetted and Edges are ignored and Tangent is never
        ''' written, whereas the real call applies all of these display settings to the view.
        ''' </summary>
        Public Function SetDisplayMode4(UseParent As Boolean, Mode As Integer, Facetted As Boolean, Edges As Boolean, ByRef Tangent As Boolean) As Boolean
            DisplayMode = Mode
            Return True
        End Function

        Public Function SetDisplayTangentEdges2(Mode As Integer) As Boolean
            TangentEdges = Mode
            Return True
        End Function

        Public Function GetKeepLinkedToBOM() As Boolean
            Return KeepLinkedToBom
        End Function

        Public Function GetKeepLinkedToBOMName() As String
            Return KeepLinkedToBomName
        End Function

        Public Function SetKeepLinkedToBOM(Link As Boolean, BomName As String) As Boolean
            KeepLinkedToBom = Link
            KeepLinkedToBomName = If(Link, BomName, "")
            Return True
        End Function

        ''' <summary>
        ''' Only records the other view; AlignType is ignored and neither view moves, whereas the
        ''' real call lines up this view's position with the other view.
        ''' </summary>
        Public Function AlignWithView(AlignType As Integer, Other As Object) As Boolean
            AlignedWith = CType(Other, View)
            Return True
        End Function

        ''' <summary>
        ''' Adds one plain center mark per call, whatever the options and the view's geometry,
        ''' whereas the real call places center marks on the holes, slots or fillets that Options
        ''' selects.
        ''' </summary>
        Public Function AutoInsertCenterMarks2(Options As Integer, Style As Integer, UseDefaults As Boolean, Connect As Boolean, PropagateToPattern As Boolean, GapSize As Double, ExtensionLength As Double, UseDocDefaults As Boolean, Rotate As Boolean, RotationAngle As Double) As Boolean
            CenterMarksInserted += 1
            Dim a = AddAnnotation(New CenterMark)
            Return True
        End Function

        Public ReadOnly Property RootDrawingComponent As DrawingComponent
            Get
                Return RootComponent
            End Get
        End Property

        ' annotations

        Public Function AddAnnotation(a As Annotation) As Annotation
            a.Doc = Doc
            a.Owner = Me
            Annotations.Add(a)
            Return a
        End Function

        Public Function AddDimension(Value As Double) As DisplayDimension
            Dim d As New DisplayDimension
            d.Dimension.Value = Value
            AddAnnotation(d)
            Return d
        End Function

        Public Function GetFirstAnnotation3() As Object
            Return If(Annotations.Count > 0, Annotations(0), Nothing)
        End Function

        Private Function FirstOf(Of T As Annotation)() As Object
            Return Annotations.Find(Function(a) TypeOf a Is T)
        End Function

        Public Function GetFirstCenterMark() As Object
            Return FirstOf(Of CenterMark)()
        End Function

        Public Function GetFirstCenterLine() As Object
            Return FirstOf(Of CenterLine)()
        End Function

        Public Function GetDisplayDimensions() As Object
            Dim l = Annotations.FindAll(Function(a) TypeOf a Is DisplayDimension)
            If l.Count = 0 Then Return Nothing
            Return l.ConvertAll(Function(a) CObj(a)).ToArray
        End Function

        ''' <summary>Inserts a bill of materials on this view from a table template.</summary>
        Public Function InsertBomTable4(UseAnchorPoint As Boolean, X As Double, Y As Double, AnchorType As Integer, BomType As Integer, Configuration As String, TableTemplate As String, Hidden As Boolean, IndentedNumbering As Integer, DetailedCutList As Boolean) As Object
            ' The Hidden, IndentedNumbering and DetailedCutList arguments are ignored and the
            ' table gets no rows, whereas the real call fills the rows from the assembly's
            ' components using those settings.
            If Not IO.File.Exists(TableTemplate) Then Return Nothing
            Dim t As New BomTableAnnotation With {.Doc = Doc, .View = Me, .Anchored = UseAnchorPoint, .Template = TableTemplate, .Configuration = Configuration, .AnchorType = AnchorType, .BomType = BomType}
            t.Position = New Double() {X, Y}
            Dim f As New BomFeature With {.Name = "Stückliste" & (Doc.Features.FindAll(Function(f2) TypeOf f2 Is BomFeature).Count + 1), .Table = t}
            t.BomFeatureItem = f
            Doc.AddFeature(f)
            If Sheet IsNot Nothing AndAlso UseAnchorPoint Then Sheet.BomAnchor.Table = t
            Return t
        End Function
    End Class

    Public Class View
        Inherits IView
    End Class

    ''' <summary>An annotation of a view; its kind is the type number that GetType gives.</summary>
    Public Class IAnnotation
        Inherits SwItem
        Public Owner As View
        Public AnnotationType As Integer = 1
        Public Dangling As Boolean
        Public Selectable As Boolean = True
        Public Visible As Boolean = True
        Public Position As Object = New Double() {0, 0, 0}

        Public Shadows Function [GetType]() As Integer
            Return AnnotationType
        End Function

        Public Function IsDangling() As Boolean
            Return Dangling
        End Function

        Public Function GetNext3() As Object
            Dim i = Owner.Annotations.IndexOf(CType(Me, Annotation))
            Return If(i + 1 < Owner.Annotations.Count, Owner.Annotations(i + 1), Nothing)
        End Function

        Public Function Select3(Append As Boolean, Data As Object) As Boolean
            If Not Selectable Then Return False
            Return SelectInDoc(Append)
        End Function

        Public Function GetAnnotation() As Object
            Return Me
        End Function

        ''' <summary>The next annotation of the same kind in the view.</summary>
        Public Function GetNext() As Object
            Dim i = Owner.Annotations.IndexOf(CType(Me, Annotation))
            For n = i + 1 To Owner.Annotations.Count - 1
                If Owner.Annotations(n).GetType() = AnnotationType Then Return Owner.Annotations(n)
            Next
            Return Nothing
        End Function
    End Class

    Public Class Annotation
        Inherits IAnnotation
    End Class

    Public Class ICenterMark
        Inherits Annotation
        Public Sub New()
            AnnotationType = 13
        End Sub
    End Class

    Public Class CenterMark
        Inherits ICenterMark
    End Class

    Public Class ICenterLine
        Inherits Annotation
        Public Sub New()
            AnnotationType = 15
        End Sub
    End Class

    Public Class CenterLine
        Inherits ICenterLine
    End Class

    ''' <summary>A dimension shown in a view, with its text, arrows, precision and tolerance.</summary>
    Public Class IDisplayDimension
        Inherits Annotation
        Public Dimension As New Dimension
        Public ArrowSide As Integer = -1
        Public CenterText As Boolean
        Public Scale2 As Double = 1
        Public Type2 As Integer = 2
        Public Texts As New Dictionary(Of Integer, String)
        Public LowerText As String = ""
        Public ArrowHeadsUseDoc As Boolean = True
        Public Arrow1 As Integer
        Public Arrow2 As Integer
        Public Precision As Integer() = {-1, -1, -1, -1}
        Public Sub New()
            AnnotationType = 4
            SelType = swconst.swSelectType_e.swSelDIMENSIONS
        End Sub

        Public Function GetDimension2(Index As Integer) As Dimension
            Return Dimension
        End Function

        Public Function GetNameForSelection() As String
            Return Name & "@" & If(Owner Is Nothing, "", Owner.Name)
        End Function

        Public Function SetText(Where As Integer, Text As String) As Integer
            Texts(Where) = Text
            Return 0
        End Function

        Public Function GetText(Where As Integer) As String
            Dim t As String = ""
            Texts.TryGetValue(Where, t)
            Return t
        End Function

        Public Function SetLowerText(Text As String) As Integer
            LowerText = Text
            Return 0
        End Function

        Public Function SetArrowHeadStyle2(UseDoc As Boolean, A1 As Integer, A2 As Integer) As Integer
            ArrowHeadsUseDoc = UseDoc
            Arrow1 = A1
            Arrow2 = A2
            Return 0
        End Function

        Public Function SetPrecision3(Primary As Integer, Dual As Integer, PrimaryTol As Integer, DualTol As Integer) As Integer
            Precision = New Integer() {Primary, Dual, PrimaryTol, DualTol}
            Return 0
        End Function
    End Class

    Public Class DisplayDimension
        Inherits IDisplayDimension
    End Class

    Public Class IDimension
        Public Value As Double
        Public Tolerance As New DimensionTolerance
    End Class

    Public Class Dimension
        Inherits IDimension
    End Class

    Public Class IDimensionTolerance
        Public Type As Integer
        Public FitDisplayStyle As Integer
        Public ShowParenthesis As Boolean
        Public MinValue As Double
        Public MaxValue As Double
        Public HoleFit As String
        Public ShaftFit As String

        Public Function SetValues(Min As Double, Max As Double) As Boolean
            MinValue = Min
            MaxValue = Max
            Return True
        End Function

        Public Function SetFitValues(Hole As String, Shaft As String) As Boolean
            HoleFit = Hole
            ShaftFit = Shaft
            Return True
        End Function
    End Class

    Public Class DimensionTolerance
        Inherits IDimensionTolerance
    End Class

    ''' <summary>A bill of materials table on a view.</summary>
    Public Class IBomTableAnnotation
        Inherits Annotation
        Public View As View
        Public Anchored As Boolean
        Public Template As String
        Public Configuration As String
        Public AnchorType As Integer
        Public BomType As Integer
        Public BomFeatureItem As BomFeature
        Public Sub New()
            AnnotationType = 14
            SelType = swconst.swSelectType_e.swSelANNOTATIONTABLES
        End Sub

        Public ReadOnly Property BomFeature As BomFeature
            Get
                Return BomFeatureItem
            End Get
        End Property
    End Class

    Public Class BomTableAnnotation
        Inherits IBomTableAnnotation
    End Class

    Public Class TableAnchor
        Public Position As Object = New Double() {0, 0}
        Public Table As BomTableAnnotation
    End Class

    ''' <summary>A component in a drawing view.</summary>
    Public Class DrawingComponent
        Inherits SwItem
        Public Component As Component2
        Public Children As New List(Of DrawingComponent)
        Public UseDocumentDefaults As Boolean = True

        Public Function GetChildren() As Object
            If Children.Count = 0 Then Return Nothing
            Return Children.ToArray
        End Function

        Public Function GetChildrenCount() As Integer
            Return Children.Count
        End Function

        Public Function [Select](Append As Boolean, Data As Object) As Boolean
            Return SelectInDoc(Append)
        End Function
    End Class

End Namespace
