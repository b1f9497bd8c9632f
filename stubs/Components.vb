' Stand-in for the CAD program's API (the host stand-in): finding an assembly's components by the
' name that selects them, held as plain in-memory state.

Namespace SolidWorks.Interop.sldworks

    Partial Public Class IModelDoc2
        ''' <summary>The top-level component of the active configuration whose selection name is Name.</summary>
        Public Function FindComponent(Name As String) As Component2
            If ActiveConfigurationItem Is Nothing OrElse ActiveConfigurationItem.RootComponent Is Nothing Then Return Nothing
            Return ActiveConfigurationItem.RootComponent.Children.Find(Function(c) c.GetSelectByIDString = Name)
        End Function
    End Class

End Namespace
