' Stand-in for the CAD program's API (the host stand-in): what BlechStepSave adds to the part's
' geometry, held as plain in-memory state.
Namespace SolidWorks.Interop.sldworks

    ''' <summary>A loop of edges is selected like an edge or a face (fillets and chamfers on loops).</summary>
    Partial Public Class [Loop]
        Inherits Entity
    End Class

End Namespace
