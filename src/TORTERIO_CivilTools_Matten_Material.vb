Friend Class TORTERIO_CivilTools_Matten_Material

    Friend Property MatDisplayStr As String
    Friend Property MatLayerSuffix As String
    Friend Property ColorIndex As Short

    Friend Shared Function defaultMaterial() As TORTERIO_CivilTools_Matten_Material
        Throw New NotSupportedException("issue 11")
    End Function

    Friend Shared Function getMatByDisplayStr(ByVal DisplayStr As String) As TORTERIO_CivilTools_Matten_Material
        Throw New NotSupportedException("issue 11")
    End Function

    Friend Class MatDefsConverter
        Inherits System.ComponentModel.TypeConverter
    End Class
End Class

Friend Class DirectionTypeConverter
    Inherits System.ComponentModel.StringConverter

    Friend Shared ReadOnly Property pArrDisplay As String()
        Get
            Throw New NotSupportedException("issue 11")
        End Get
    End Property
End Class

Friend Class myLayer
End Class

Friend Module ModuleMatten
    Friend Function getLengthTracoStart(ByVal Crv As Autodesk.AutoCAD.DatabaseServices.Curve, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d) As Double
        Throw New NotSupportedException("issue 11")
    End Function
End Module
