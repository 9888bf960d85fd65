''' <summary>
''' A mat material of the material file named by the setting Matten_MaterialFileName, which lies
''' beside the assembly. One material per line after the header line:
''' ID;display text;layer suffix;ACI colour of new result layers.
''' </summary>
Friend Class TORTERIO_CivilTools_Matten_Material

    Friend Property MatID As Integer
    Friend Property MatDisplayStr As String
    Friend Property MatLayerSuffix As String
    Friend Property ColorIndex As Short

    ' Read once per session, at the first use.
    Private Shared pMatDefs As List(Of TORTERIO_CivilTools_Matten_Material) = Nothing

    Friend Shared Function getMatDefs() As List(Of TORTERIO_CivilTools_Matten_Material)
        If pMatDefs Is Nothing Then
            Dim FileName As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TORTERIO_CivilTools_Matten_Material).Assembly.Location), My.Settings.Matten_MaterialFileName)
            Dim MatDefs As New List(Of TORTERIO_CivilTools_Matten_Material)
            For Each Line As String In IO.File.ReadAllLines(FileName).Skip(1)
                If Line.Trim.Length = 0 Then Continue For
                Dim Cols() As String = Line.Split(";"c)
                MatDefs.Add(New TORTERIO_CivilTools_Matten_Material With {.MatID = CInt(Cols(0)),
                                                                          .MatDisplayStr = Cols(1).Trim,
                                                                          .MatLayerSuffix = Cols(2).Trim,
                                                                          .ColorIndex = CShort(Cols(3))})
            Next
            pMatDefs = MatDefs
        End If
        Return pMatDefs
    End Function

    ''' <summary>
    ''' The material with the ID of the setting Matten_MaterialDefaultID; throws when there is none.
    ''' </summary>
    Friend Shared Function defaultMaterial() As TORTERIO_CivilTools_Matten_Material
        Return getMatDefs().First(Function(Mat) Mat.MatID = My.Settings.Matten_MaterialDefaultID)
    End Function

    ''' <summary>
    ''' Throws for a text that names no material.
    ''' </summary>
    Friend Shared Function getMatByDisplayStr(ByVal DisplayStr As String) As TORTERIO_CivilTools_Matten_Material
        Return getMatDefs().First(Function(Mat) Mat.MatDisplayStr = DisplayStr)
    End Function

    ' The property grid shows a material by this text.
    Public Overrides Function ToString() As String
        Return MatDisplayStr
    End Function

    ''' <summary>
    ''' Offers the materials of the material file as the only values in a property grid.
    ''' </summary>
    Friend Class MatDefsConverter
        Inherits System.ComponentModel.TypeConverter

        Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
            Return New StandardValuesCollection(getMatDefs())
        End Function

        Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return getMatByDisplayStr(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class
End Class

''' <summary>
''' The direction types of a base block as offered in a property grid. The code tells them apart by
''' their first two letters (GE, KD, RL, PL); the first one is the default.
''' </summary>
Friend Class DirectionTypeConverter
    Inherits System.ComponentModel.StringConverter

    Friend Shared ReadOnly pArrDisplay As String() = {"GE ... Gerade in Blockrichtung",
                                                      "KD ... Knick an Dreieckskante",
                                                      "RL ... entlang bestehender Rollenlinie",
                                                      "PL ... entlang Polylinie (Block am Startpunkt)"}

    Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(pArrDisplay)
    End Function
End Class

Friend Class myLayer
End Class

Friend Module ModuleMatten
    ''' <summary>
    ''' Length along Crv from its start to the curve point nearest Pnt.
    ''' </summary>
    Friend Function getLengthTracoStart(ByVal Crv As Autodesk.AutoCAD.DatabaseServices.Curve, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d) As Double
        Return Crv.GetDistAtPoint(Crv.GetClosestPointTo(Pnt, False))
    End Function
End Module
