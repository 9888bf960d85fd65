' Stand-in for the host CAD program's API (not the real library): internal utilities.
Namespace Autodesk.AutoCAD.Internal

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ' There is no drawing view to focus in the stand-in.
        Public Shared Sub SetFocusToDwgView()
        End Sub
    End Class

End Namespace
