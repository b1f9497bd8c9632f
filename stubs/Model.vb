' Stand-in for the CAD program's API (the host stand-in): configurations, custom properties,
' features, components, geometry, sketches and math of a part or assembly, held as plain
' in-memory state.
Imports System.Collections.Generic
Imports System.Linq

Namespace SolidWorks.Interop.sldworks

    Partial Public Class IModelDoc2
        ''' <summary>The custom properties of the document itself (configuration "").</summary>
        Public DocumentProperties As New CustomPropertyManager

        Public Function FindFeature(Name As String) As Feature
            For Each f In Features
                If f.Name = Name Then Return f
                For Each s In f.SubFeatures
                    If s.Name = Name Then Return s
                Next
            Next
            Return Nothing
        End Function
    End Class

    ' ---------------------------------------------------------------- configurations

    Public Class IConfiguration
        Inherits SwItem
        Public Parent As Configuration
        Public Type As Integer = 1
        Public Description As String = ""
        Public CustomPropertyManager As New CustomPropertyManager
        Public DisplayStates As New List(Of String) From {"Anzeigestatus-1"}
        Public ActiveDisplayState As String = "Anzeigestatus-1"
        Public RootComponent As Component2

        Public Function IsDerived() As Boolean
            Return Parent IsNot Nothing
        End Function

        Public Function GetDisplayStates() As Object
            Return DisplayStates.ToArray
        End Function

        Public Function GetDisplayStatesCount() As Integer
            Return DisplayStates.Count
        End Function

        Public Function CreateDisplayState(Name As String) As Boolean
            If DisplayStates.Contains(Name) Then Return False
            DisplayStates.Add(Name)
            Dim from = ActiveDisplayState
            ActiveDisplayState = Name
            If RootComponent IsNot Nothing Then RootComponent.CopyState(from, Name)
            Return True
        End Function

        Public Function ApplyDisplayState(Name As String) As Boolean
            If Not DisplayStates.Contains(Name) Then Return False
            ActiveDisplayState = Name
            Return True
        End Function

        Public Function DeleteDisplayState(Name As String) As Boolean
            If Name = ActiveDisplayState OrElse Not DisplayStates.Remove(Name) Then Return False
            Return True
        End Function

        Public Function GetRootComponent3(Resolve As Boolean) As Component2
            Return RootComponent
        End Function
    End Class

    Public Class Configuration
        Inherits IConfiguration
    End Class

    Public Class IConfigurationManager
        Inherits SwItem

        Public ReadOnly Property ActiveConfiguration As Configuration
            Get
                Return Doc.ActiveConfigurationItem
            End Get
        End Property

        ''' <summary>
        ''' Comment and AlternateName are ignored, and only the DontActivate bit of Options is read,
        ''' whereas the real call also stores the comment and the alternate name with the
        ''' configuration.
        ''' </summary>
        Public Function AddConfiguration(Name As String, Comment As String, AlternateName As String, Options As Integer, ParentConfigName As String, Description As String) As Configuration
            If Doc.Configurations.Exists(Function(c) c.Name = Name) Then Return Nothing
            Dim parent = Doc.Configurations.Find(Function(c) c.Name = ParentConfigName)
            Dim c2 = Doc.AddConfiguration(Name, parent)
            c2.Description = Description
            If (Options And swconst.swConfigurationOptions2_e.swConfigOption_DontActivate) = 0 Then Doc.ActiveConfigurationItem = c2
            Return c2
        End Function
    End Class

    Public Class ConfigurationManager
        Inherits IConfigurationManager
    End Class

    ''' <summary>Custom properties: name, type, value, in the order they were added.</summary>
    Public Class ICustomPropertyManager
        Public Names As New List(Of String)
        Public Types As New Dictionary(Of String, Integer)
        Public Values As New Dictionary(Of String, String)

        ''' <summary>Option 0 adds only a new property, 1 replaces it, 2 replaces its value.</summary>
        Public Function Add3(Name As String, Type As Integer, Value As String, Options As Integer) As Integer
            If Names.Contains(Name) Then
                If Options = 0 Then Return 1
            Else
                Names.Add(Name)
            End If
            Types(Name) = Type
            Values(Name) = Value
            Return 0
        End Function

        Public Function Delete2(Name As String) As Integer
            If Not Names.Remove(Name) Then Return 1
            Values.Remove(Name)
            Types.Remove(Name)
            Return 0
        End Function

        ''' <summary>
        ''' UseCached is ignored, so the value always comes from the stored list.
        ''' </summary>
        Public Function Get4(Name As String, UseCached As Boolean, ByRef Value As String, ByRef Resolved As String) As Boolean
            Return Get2(Name, Value, Resolved)
        End Function

        Public Function Get2(Name As String, ByRef Value As String, ByRef Resolved As String) As Boolean
            Value = ""
            Resolved = ""
            If Not Names.Contains(Name) Then Return False
            Value = Values(Name)
            ' The resolved value is the stored text unchanged; linked expressions are not
            ' evaluated, whereas the real call resolves links such as references to other
            ' properties or mass values.
            Resolved = Value
            Return True
        End Function

        Public Function GetType2(Name As String) As Integer
            Dim t As Integer
            Types.TryGetValue(Name, t)
            Return t
        End Function

        Public Function GetNames() As Object
            If Names.Count = 0 Then Return Nothing
            Return Names.ToArray
        End Function
    End Class

    Public Class CustomPropertyManager
        Inherits ICustomPropertyManager
    End Class

    ' ---------------------------------------------------------------- features

    ''' <summary>A feature of the feature tree, by its type name, with sub-features and a definition.</summary>
    Public Class IFeature
        Inherits Entity
        Public TypeName As String = ""
        Public SubFeatures As New List(Of Feature)
        Public ParentFeature As Feature
        Public Definition As Object
        Public SpecificFeature As Object
        Public Children As New List(Of Feature)
        Public Suppressed As Boolean
        Public Visible As Boolean = True
        Public ExcludeFromCutList As Boolean
        ''' <summary>A locked feature cannot be deleted.</summary>
        Public Locked As Boolean
        Public MaterialValues As New Dictionary(Of String, Double())
        Public Box As Double()

        Public Function AddSubFeature(f As Feature) As Feature
            f.Doc = Doc
            f.ParentFeature = CType(Me, Feature)
            SubFeatures.Add(f)
            Return f
        End Function

        Public Function GetTypeName2() As String
            Return TypeName
        End Function

        Public Function GetTypeName() As String
            Return TypeName
        End Function

        Private Function Siblings() As List(Of Feature)
            If ParentFeature IsNot Nothing Then Return ParentFeature.SubFeatures
            Return Doc.Features
        End Function

        Public Function GetNextFeature() As Object
            Dim l = Siblings()
            Dim i = l.IndexOf(CType(Me, Feature))
            Return If(i >= 0 AndAlso i + 1 < l.Count, l(i + 1), Nothing)
        End Function

        Public Function GetNextSubFeature() As Object
            Return GetNextFeature()
        End Function

        Public Function GetFirstSubFeature() As Object
            Return If(SubFeatures.Count > 0, SubFeatures(0), Nothing)
        End Function

        Public Function GetChildren() As Object
            If Children.Count = 0 Then Return Nothing
            Return Children.ConvertAll(Function(c) CObj(c)).ToArray
        End Function

        Public Function IGetChildCount() As Integer
            Return Children.Count
        End Function

        Public Function GetDefinition() As Object
            Return Definition
        End Function

        Public Function IGetDefinition() As Object
            Return Definition
        End Function

        ''' <summary>
        ''' Only stores the new definition, and Model and Component are ignored; no rebuild follows,
        ''' whereas the real call applies the definition to the feature in the model.
        ''' </summary>
        Public Function ModifyDefinition(Data As Object, Model As Object, Component As Object) As Boolean
            If Data IsNot Nothing Then Definition = Data
            Return Data IsNot Nothing
        End Function

        Public Function IModifyDefinition2(Data As Object, Model As Object, Component As Object) As Boolean
            Return ModifyDefinition(Data, Model, Component)
        End Function

        Public Function GetSpecificFeature2() As Object
            Return SpecificFeature
        End Function

        ''' <summary>
        ''' Every feature reports the selection type "BODYFEATURE", whereas the real call gives a
        ''' type that depends on the feature's kind, such as a plane or a sketch.
        ''' </summary>
        Public Function GetNameForSelection(ByRef TypeName As String) As String
            TypeName = "BODYFEATURE"
            Return Name
        End Function

        ''' <summary>
        ''' Mark is ignored, so a selection made here carries no mark, unlike the real call.
        ''' </summary>
        Public Function Select2(Append As Boolean, Mark As Integer) As Boolean
            Return SelectInDoc(Append)
        End Function

        ''' <summary>
        ''' Options and Configs are ignored, so the suppression state is shared by all
        ''' configurations rather than set for the chosen ones.
        ''' </summary>
        Public Function SetSuppression2(Action As Integer, Options As Integer, Configs As Object) As Boolean
            Suppressed = (Action = swconst.swFeatureSuppressionAction_e.swSuppressFeature)
            Return True
        End Function

        Public Function GetBox(ByRef BoxArray As Object) As Boolean
            BoxArray = Box
            Return Box IsNot Nothing
        End Function

        ' material property values (colour) per configuration option

        Private Function ColourKey(Options As Integer, Configs As Object) As String
            ' Options and Configs are ignored, so values are always keyed by the active
            ' configuration, even when the options ask for all configurations or for named ones.
            Return If(Doc Is Nothing OrElse Doc.ActiveConfigurationItem Is Nothing, "", Doc.ActiveConfigurationItem.Name)
        End Function

        Public Function GetMaterialPropertyValues2(Options As Integer, Configs As Object) As Object
            Dim v As Double() = Nothing
            ' A feature with no material values of its own gives nine values of -1.
            If Not MaterialValues.TryGetValue(ColourKey(Options, Configs), v) Then v = New Double() {-1, -1, -1, -1, -1, -1, -1, -1, -1}
            Return v
        End Function

        Public Function SetMaterialPropertyValues2(Values As Object, Options As Integer, Configs As Object) As Boolean
            MaterialValues(ColourKey(Options, Configs)) = MathUtility.ToDoubles(Values)
            Return True
        End Function

        Public Function RemoveMaterialProperty2(Options As Integer, Configs As Object) As Boolean
            Return MaterialValues.Remove(ColourKey(Options, Configs))
        End Function

        Public Function ReleaseSelectionAccess() As Boolean
            Return True
        End Function
    End Class

    Public Class Feature
        Inherits IFeature
    End Class

    ''' <summary>A reference plane: a feature with the transform of its plane.</summary>
    Public Class RefPlane
        Inherits Feature
        Public Transform As New MathTransform
    End Class

    Public Class IFeatureManager
        Inherits SwItem
        Public FreezeBar As String = ""
        Public RollbackToEnd As Integer

        ''' <summary>A new definition for CreateFeature; the bounding box is the only kind asked for.</summary>
        Public Function CreateDefinition(Type As Integer) As Object
            Return New BoundingBoxFeatureData
        End Function

        ''' <summary>Creates the feature of a definition: a bounding box of the model's size, or a fillet of the
        ''' definition's size on the selected edges, faces and loops.</summary>
        Public Function CreateFeature(Data As Object) As Object
            If Data Is Nothing Then Return Nothing
            Dim f As New Feature With {.Name = If(TypeOf Data Is BoundingBoxFeatureData, "Bounding Box", "Feature" & Doc.Features.Count + 1), .Definition = Data}
            If TypeOf Data Is BoundingBoxFeatureData Then
                f.TypeName = "BoundingBoxProfileFeat"
                f.Box = Doc.BoxIn(Doc.ActiveConfigurationItem.Name)
            End If
            If TypeOf Data Is ISimpleFilletFeatureData2 Then
                Dim s = Doc.SelMgr.Items
                f.TypeName = "Fillet"
                f.Definition = New ISimpleFilletFeatureData2 With {.Width = CType(Data, EdgeFeatureData).Width, .Edges = s.OfType(Of Edge).ToArray, .Faces = s.OfType(Of Face2).ToArray, .Loops = s.OfType(Of [Loop]).ToArray}
            End If
            Return Doc.AddFeature(f)
        End Function

        ''' <summary>
        ''' Only the name is stored, and Where, Rebuild and Prompt are ignored; nothing in the
        ''' feature tree is frozen or rebuilt.
        ''' </summary>
        Public Function EditFreeze2(Where As Integer, Name As String, Rebuild As Boolean, Prompt As Boolean) As Integer
            FreezeBar = Name
            Return 0
        End Function

        ''' <summary>
        ''' Only counts calls, and Where and Name are ignored; no features are rolled back or
        ''' forward.
        ''' </summary>
        Public Function EditRollback(Where As Integer, Name As String) As Boolean
            RollbackToEnd += 1
            Return True
        End Function

        ''' <summary>Inserts a chamfer on the selected edges, faces and loops.</summary>
        Public Function InsertFeatureChamfer(Options As Integer, ChamferType As Integer, Width As Double, Angle As Double, OtherDist As Double, VertexDist1 As Double, VertexDist2 As Double, VertexDist3 As Double) As Object
            If Doc.SelMgr.Items.Count = 0 Then Return Nothing
            Dim f As New Feature With {.Name = "Chamfer" & Doc.Features.Count + 1, .TypeName = "Chamfer"}
            Dim s = Doc.SelMgr.Items
            f.Definition = New ChamferFeatureData With {.Width = Width, .Angle = Angle, .Edges = s.OfType(Of Edge).ToArray, .Faces = s.OfType(Of Face2).ToArray, .Loops = s.OfType(Of [Loop]).ToArray}
            Return Doc.AddFeature(f)
        End Function
    End Class

    Public Class FeatureManager
        Inherits IFeatureManager
    End Class

    Partial Public Class IModelDoc2
        ''' <summary>The model's box: two corners x, y, z (metres).</summary>
        Public ModelBox As Double() = {0, 0, 0, 0.1, 0.1, 0.1}
    End Class

    Public Class BoundingBoxFeatureData
        Public ReferenceFaceOrPlane As Integer
    End Class

    ''' <summary>A feature's definition, whose selections are opened and released around a change.</summary>
    Public Class FeatureData
        Public Accessed As Boolean

        ''' <summary>
        ''' Only sets a flag, whereas the real call also rolls the model back so that the feature's
        ''' selections can be changed.
        ''' </summary>
        Public Function AccessSelections(Model As Object, Component As Object) As Boolean
            Accessed = True
            Return True
        End Function

        Public Sub ReleaseSelectionAccess()
            Accessed = False
        End Sub
    End Class

    Public Class IWizardHoleFeatureData2
        Inherits FeatureData
        Public Type As Integer
        Public EndCondition As Integer
        Public HoleDepth As Double
        Public HoleDiameter As Double
        Public TapDrillDiameter As Double
        Public TapDrillDepth As Double
        Public ThruHoleDiameter As Double
        Public ThruHoleDepth As Double
        Public ThruTapDrillDiameter As Double
        Public ThruTapDrillDepth As Double
        Public DrillAngle As Double
        Public SketchPoints As New List(Of SketchPoint)

        Public Function GetSketchPoints() As Object
            Return SketchPoints.ConvertAll(Function(p) CObj(p)).ToArray
        End Function
    End Class

    Public Class WizardHoleFeatureData2
        Inherits IWizardHoleFeatureData2
    End Class

    Public Class IBaseFlangeFeatureData
        Public Thickness As Double
    End Class

    ''' <summary>The definition of a fillet or chamfer: its edges, faces and loops.</summary>
    Public Class EdgeFeatureData
        Inherits FeatureData
        Public Width As Double
        Public Angle As Double
        Public EdgeList As New List(Of Object)
        Public FaceList As New List(Of Object)
        Public LoopList As New List(Of Object)
        Public Flipped As New HashSet(Of Object)

        Private Shared Function ToArray(l As List(Of Object)) As Object
            If l.Count = 0 Then Return Nothing
            Return l.ToArray
        End Function

        Private Shared Sub Fill(l As List(Of Object), Value As Object)
            l.Clear()
            If Value IsNot Nothing Then l.AddRange(CType(Value, IEnumerable).Cast(Of Object))
        End Sub

        Public Property Edges As Object
            Get
                Return ToArray(EdgeList)
            End Get
            Set(value As Object)
                Fill(EdgeList, value)
            End Set
        End Property

        Public Property Faces As Object
            Get
                Return ToArray(FaceList)
            End Get
            Set(value As Object)
                Fill(FaceList, value)
            End Set
        End Property

        Public Property Loops As Object
            Get
                Return ToArray(LoopList)
            End Get
            Set(value As Object)
                Fill(LoopList, value)
            End Set
        End Property

        Public Function GetEdgeCount() As Integer
            Return EdgeList.Count
        End Function

        ''' <summary>
        ''' Which is ignored here and in GetFaces and SetFaces, so every face set shares one list;
        ''' the real fillet data keeps a separate face set for each Which.
        ''' </summary>
        Public Function GetFaceCount(Optional Which As Integer = 0) As Integer
            Return FaceList.Count
        End Function

        Public Function GetFaces(Which As Integer) As Object
            Return Faces
        End Function

        Public Sub SetFaces(Which As Integer, Value As Object)
            Faces = Value
        End Sub

        Public Sub ISetFaces(Count As Integer, Value As Object)
            Faces = Value
        End Sub

        Public ReadOnly Property LoopCount As Integer
            Get
                Return LoopList.Count
            End Get
        End Property

        Public Function GetLoopCount() As Integer
            Return LoopList.Count
        End Function

        Public Sub ISetLoops(Count As Integer, Value As Object)
            Loops = Value
        End Sub

        Public Function GetIsFlipped(Edge As Object) As Boolean
            Return Flipped.Contains(Edge)
        End Function

        Public Function SetIsFlipped(Edge As Object, Flip As Boolean) As Boolean
            If Flip Then Flipped.Add(Edge) Else Flipped.Remove(Edge)
            Return True
        End Function
    End Class

    Public Class ISimpleFilletFeatureData2
        Inherits EdgeFeatureData
    End Class

    Public Class IChamferFeatureData2
        Inherits EdgeFeatureData
    End Class

    Public Class ChamferFeatureData
        Inherits IChamferFeatureData2
    End Class

    ''' <summary>A plane's definition: the three points that give it, by index.</summary>
    Public Class RefPlaneFeatureData
        Inherits FeatureData
        Public Points As Object() = {Nothing, Nothing, Nothing}

        Default Public ReadOnly Property Item(Index As Integer) As Object
            Get
                Return Points(Index)
            End Get
        End Property
    End Class

    Public Class IBomFeature
        Inherits Feature
        Public Table As BomTableAnnotation
        Public DisplayAsOneItem As Boolean
        Public FollowAssemblyOrder2 As Boolean
        Public Sub New()
            TypeName = "BomFeat"
            SelType = swconst.swSelectType_e.swSelBOMFEATURES
            SpecificFeature = Me
        End Sub
    End Class

    Public Class BomFeature
        Inherits IBomFeature
    End Class

    Public Class BodyFolder
        Public Bodies As Integer

        Public Function GetBodyCount() As Integer
            Return Bodies
        End Function
    End Class

    ' ---------------------------------------------------------------- components

    ''' <summary>A component of an assembly: shown or hidden per display state.</summary>
    Public Class Component2
        Inherits SwItem
        Public Children As New List(Of Component2)
        Public ModelDoc As IModelDoc2
        Public IsSuppressedFlag As Boolean
        Public PatternInstance As Boolean
        Public ReferencedConfiguration As String = "Standard"
        Public ReferencedDisplayState2 As String = ""
        Public Hidden As New HashSet(Of String)
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelCOMPONENTS
        End Sub

        Public Function AddChild(c As Component2) As Component2
            c.Doc = Doc
            Children.Add(c)
            Return c
        End Function

        Public Sub SetVisible(State As String, Show As Boolean)
            If Show Then Hidden.Remove(State) Else Hidden.Add(State)
        End Sub

        Public Function IsVisibleIn(State As String) As Boolean
            Return Not Hidden.Contains(State)
        End Function

        Public Sub CopyState(From As String, Target As String)
            SetVisible(Target, IsVisibleIn(From))
            For Each c In Children
                c.CopyState(From, Target)
            Next
        End Sub

        Public ReadOnly Property Name2 As String
            Get
                Return Name
            End Get
        End Property

        Public Function GetChildren() As Object
            Return Children.ConvertAll(Function(c) CObj(c)).ToArray
        End Function

        Public Function GetModelDoc2() As Object
            Return ModelDoc
        End Function

        Public Function IGetModelDoc() As ModelDoc2
            Return CType(ModelDoc, ModelDoc2)
        End Function

        Public Function GetPathName() As String
            Return If(ModelDoc Is Nothing, "", ModelDoc.GetPathName)
        End Function

        Public Function GetSelectByIDString() As String
            Return Name & "@" & If(Doc Is Nothing, "", IO.Path.GetFileNameWithoutExtension(Doc.GetTitle))
        End Function

        Public Function IsPatternInstance() As Boolean
            Return PatternInstance
        End Function

        Public Function IsSuppressed() As Boolean
            Return IsSuppressedFlag
        End Function

        Public Function Select4(Append As Boolean, Data As Object, ShowPopup As Boolean) As Boolean
            Return SelectInDoc(Append)
        End Function
    End Class

    ' ---------------------------------------------------------------- geometry

    Public Class Entity
        Inherits SwItem
        Public Function Select4(Append As Boolean, Data As Object) As Boolean
            Return SelectInDoc(Append)
        End Function
    End Class

    Public Class IEdge
        Inherits Entity
        Public Curve As New Curve
        Public Faces As Face2() = {}
        Public StartVertex As Vertex
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelEDGES
        End Sub

        Public Function GetCurve() As Curve
            Return Curve
        End Function

        Public Function GetStartVertex() As Object
            Return StartVertex
        End Function

        Public Function GetTwoAdjacentFaces() As Object
            Return Faces
        End Function
    End Class

    Public Class Edge
        Inherits IEdge
    End Class

    Public Class IFace2
        Inherits Entity
        Public Edges As New List(Of Edge)
        Public Feature As Feature
        Public Area As Double
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelFACES
        End Sub

        Public Function GetEdges() As Object
            Return Edges.ConvertAll(Function(e) CObj(e)).ToArray
        End Function

        Public Function GetFeature() As Object
            Return Feature
        End Function

        Public Function GetArea() As Double
            Return Area
        End Function
    End Class

    Public Class Face2
        Inherits IFace2
    End Class

    Public Class IVertex
        Inherits Entity
        Public Faces As New List(Of Face2)
        Public Sub New()
            SelType = swconst.swSelectType_e.swSelVERTICES
        End Sub

        Public Function GetAdjacentFaces() As Object
            Return Faces.ConvertAll(Function(e) CObj(e)).ToArray
        End Function
    End Class

    Public Class Vertex
        Inherits IVertex
    End Class

    Public Class [Loop]
        Public Edges As New List(Of Edge)

        Public Function GetEdges() As Object
            Return Edges.ConvertAll(Function(e) CObj(e)).ToArray
        End Function
    End Class

    ''' <summary>A curve: a line from a start to an end point, or not a line.</summary>
    Public Class Curve
        Public Line As Boolean = True
        Public StartPoint As Double() = {0, 0, 0}
        Public EndPoint As Double() = {0, 0, 0}

        Public Function IsLine() As Boolean
            Return Line
        End Function

        ''' <summary>
        ''' The parameters are ignored: the result is the straight distance from start to end, even
        ''' when Line is False, whereas the real call measures along the curve between the two
        ''' parameters.
        ''' </summary>
        Public Function GetLength3(StartParam As Double, EndParam As Double) As Double
            Return Math.Sqrt((EndPoint(0) - StartPoint(0)) ^ 2 + (EndPoint(1) - StartPoint(1)) ^ 2 + (EndPoint(2) - StartPoint(2)) ^ 2)
        End Function

        ''' <summary>
        ''' IsClosed and IsPeriodic are always False, even for a curve that is not a line, whereas
        ''' the real call reports closed curves such as full circles.
        ''' </summary>
        Public Function GetEndParams(ByRef StartParam As Double, ByRef EndParam As Double, ByRef IsClosed As Boolean, ByRef IsPeriodic As Boolean) As Boolean
            StartParam = 0
            EndParam = GetLength3(0, 0)
            IsClosed = False
            IsPeriodic = False
            Return True
        End Function

        ''' <summary>The root point and the unit direction.</summary>
        Public ReadOnly Property LineParams As Object
            Get
                Dim l = GetLength3(0, 0)
                If l = 0 Then l = 1
                Return New Double() {StartPoint(0), StartPoint(1), StartPoint(2), (EndPoint(0) - StartPoint(0)) / l, (EndPoint(1) - StartPoint(1)) / l, (EndPoint(2) - StartPoint(2)) / l}
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- sketches

    Public Class ISketch
        Inherits SwItem
        Public ReferenceEntity As Object
        Public Relations As New SketchRelationManager

        ''' <summary>
        ''' EntityType is never written, whereas the real call reports the kind of the reference
        ''' entity through it.
        ''' </summary>
        Public Function GetReferenceEntity(ByRef EntityType As Integer) As Object
            Return ReferenceEntity
        End Function

        Public ReadOnly Property RelationManager As ISketchRelationManager
            Get
                Return Relations
            End Get
        End Property
    End Class

    Public Class Sketch
        Inherits ISketch
    End Class

    Public Class ISketchRelationManager
        Public Relations As Integer

        Public Function DeleteAllRelations() As Boolean
            Relations = 0
            Return True
        End Function
    End Class

    Public Class SketchRelationManager
        Inherits ISketchRelationManager
    End Class

    Public Class ISketchPoint
        Inherits SwItem
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Sketch As Sketch

        Public Function GetSketch() As ISketch
            Return Sketch
        End Function
    End Class

    Public Class SketchPoint
        Inherits ISketchPoint
    End Class

    Public Class ISketchLine
        Inherits SwItem
        Public StartPoint As New SketchPoint
        Public EndPoint As New SketchPoint

        Public ReadOnly Property Angle As Double
            Get
                Return Math.Atan2(EndPoint.Y - StartPoint.Y, EndPoint.X - StartPoint.X)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt((EndPoint.X - StartPoint.X) ^ 2 + (EndPoint.Y - StartPoint.Y) ^ 2)
            End Get
        End Property

        Public Function GetStartPoint2() As Object
            Return StartPoint
        End Function

        Public Function GetEndPoint2() As Object
            Return EndPoint
        End Function
    End Class

    Public Class SketchLine
        Inherits ISketchLine
    End Class

    ' ---------------------------------------------------------------- math

    Public Class MathUtility
        Public Function CreatePoint(Data As Object) As MathPoint
            Return New MathPoint With {.Data = ToDoubles(Data)}
        End Function

        Public Function CreateVector(Data As Object) As MathVector
            Return New MathVector With {.Data = ToDoubles(Data)}
        End Function

        Friend Shared Function ToDoubles(Data As Object) As Double()
            Dim l As New List(Of Double)
            For Each x In CType(Data, IEnumerable)
                l.Add(CDbl(x))
            Next
            Return l.ToArray
        End Function
    End Class

    ''' <summary>A transform: a 3x3 rotation (rows), a translation and a scale.</summary>
    Public Class MathTransform
        Public ArrayData As Double() = {1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 1}
    End Class

    Public Class MathVector
        Public Data As Double()

        Public ReadOnly Property ArrayData As Object
            Get
                Return Data
            End Get
        End Property

        Public Function MultiplyTransform(T As MathTransform) As MathVector
            Dim m = T.ArrayData
            Dim r(2) As Double
            For i = 0 To 2
                r(i) = Data(0) * m(i) + Data(1) * m(3 + i) + Data(2) * m(6 + i)
            Next
            Return New MathVector With {.Data = r}
        End Function
    End Class

    Public Class MathPoint
        Inherits MathVector

        Public Shadows Function MultiplyTransform(T As MathTransform) As MathPoint
            Dim v = MyBase.MultiplyTransform(T)
            Dim r = v.Data
            For i = 0 To 2
                r(i) = r(i) * T.ArrayData(12) + T.ArrayData(9 + i)
            Next
            Return New MathPoint With {.Data = r}
        End Function
    End Class

End Namespace
