' Stand-in for the CAD program's API (the host stand-in): what a new drawing of a model reads,
' the model's named views, boxes per configuration and sketch lines, and the views of the model
' with their axes, so that their outlines follow from the model's box, the angle and the scale.
Imports System.Collections.Generic

Namespace SolidWorks.Interop.sldworks

    Partial Public Class IModelDoc2
        ''' <summary>The model's named views, which the drawing palette offers.</summary>
        Public ModelViews As String()

        ''' <summary>The box of a configuration, else the model's box.</summary>
        Public Function BoxIn(ConfigName As String) As Double()
            Dim c = Configurations.Find(Function(x) x.Name = ConfigName)
            Return If(c Is Nothing OrElse c.Box Is Nothing, ModelBox, c.Box)
        End Function

        ''' <summary>Selects "line@sketch@component@view": a line of a sketch of the model that the view shows.</summary>
        Public Function SelectSketchSegment(Name As String, Append As Boolean) As Boolean
            Dim p = Name.Split("@"c)
            Dim v = If(p.Length = 4, FindView(p(3)), Nothing)
            If v Is Nothing OrElse v.RootComponent Is Nothing OrElse v.RootComponent.Name <> p(2) Then Return False
            Dim f = v.ReferencedDocumentItem.FindFeature(p(1))
            If f Is Nothing OrElse Not TypeOf f.SpecificFeature Is Sketch Then Return False
            Dim l = CType(f.SpecificFeature, Sketch).Lines.Find(Function(x) x.Name = p(0))
            If l Is Nothing Then Return False
            If Not Append Then ClearSelection2(True)
            SelMgr.Add(l, 0)
            Return True
        End Function
    End Class

    Partial Public Class IConfiguration
        ''' <summary>The box of the model in this configuration (Nothing: the model's box).</summary>
        Public Box As Double()
    End Class

    Partial Public Class ISketch
        Public Lines As New List(Of SketchLine)
    End Class

    Partial Public Class BoundingBoxFeatureData
        Public IncludeHiddenBodies As Boolean
        Public IncludeSurfaces As Boolean
    End Class

    Partial Public Class IView
        ''' <summary>The model axes (0 x, 1 y, 2 z) shown across and up the view before its turn.</summary>
        Public Axes As Integer()

        ''' <summary>The axes of the standard views, by the names the palette gives.</summary>
        Public Shared ReadOnly StandardAxes As New Dictionary(Of String, Integer()) From {
            {"*Vorderseite", {0, 1}}, {"*Rückseite", {0, 1}}, {"*Front", {0, 1}}, {"*Back", {0, 1}},
            {"*Oben", {0, 2}}, {"*Unten", {0, 2}}, {"*Top", {0, 2}}, {"*Bottom", {0, 2}},
            {"*Rechts", {2, 1}}, {"*Links", {2, 1}}, {"*Right", {2, 1}}, {"*Left", {2, 1}}}

        ''' <summary>The axes across and up the sheet, after the view's quarter turns.</summary>
        Public Function ShownAxes() As Integer()
            If CInt(Math.Round(Angle / (Math.PI / 2))) Mod 2 = 0 Then Return Axes
            Return {Axes(1), Axes(0)}
        End Function

        ''' <summary>A view projected from Parent shows the parent's depth axis on the side it lies.</summary>
        Public Sub ProjectFrom(Parent As View)
            If Parent.Axes Is Nothing Then Return
            Dim a = Parent.ShownAxes()
            Dim depth = 3 - a(0) - a(1)
            If Math.Abs(Position(0) - Parent.Position(0)) >= Math.Abs(Position(1) - Parent.Position(1)) Then
                Axes = {depth, a(1)}
            Else
                Axes = {a(0), depth}
            End If
        End Sub

        ''' <summary>Shows the model's flat pattern: its configuration of type 3 unless one is named, the two
        ''' largest axes of that box, and the model as the root component.</summary>
        Public Sub ShowFlatPattern()
            Dim m = ReferencedDocumentItem
            If m Is Nothing Then Return
            If ReferencedConfiguration = "" Then
                Dim c = m.Configurations.Find(Function(x) x.Type = 3)
                If c IsNot Nothing Then ReferencedConfiguration = c.Name
            End If
            Dim b = m.BoxIn(ReferencedConfiguration)
            Dim thin = 0
            For i = 1 To 2
                If Math.Abs(b(i) - b(i + 3)) < Math.Abs(b(thin) - b(thin + 3)) Then thin = i
            Next
            Axes = If(thin = 0, {1, 2}, If(thin = 1, {0, 2}, {0, 1}))
            RootComponent = New DrawingComponent With {.Doc = Doc, .Name = IO.Path.GetFileNameWithoutExtension(m.GetTitle)}
        End Sub

        ''' <summary>The outline of a view of a model: its box along the axes, turned by the angle, at the
        ''' view's scale, around its position (Nothing for a view without axes).</summary>
        Public Function ModelOutline() As Double()
            If Axes Is Nothing OrElse ReferencedDocumentItem Is Nothing Then Return Nothing
            Dim b = ReferencedDocumentItem.BoxIn(ReferencedConfiguration)
            Dim w = Math.Abs(b(Axes(0)) - b(Axes(0) + 3))
            Dim h = Math.Abs(b(Axes(1)) - b(Axes(1) + 3))
            Dim s = If(UseSheetScale = 1, Sheet.Scale1 / Sheet.Scale2, ScaleDecimal)
            Dim halfW = (Math.Abs(w * Math.Cos(Angle)) + Math.Abs(h * Math.Sin(Angle))) * s / 2
            Dim halfH = (Math.Abs(w * Math.Sin(Angle)) + Math.Abs(h * Math.Cos(Angle))) * s / 2
            Return {Position(0) - halfW, Position(1) - halfH, Position(0) + halfW, Position(1) + halfH}
        End Function
    End Class

End Namespace
