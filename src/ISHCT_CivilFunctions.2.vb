Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class ISHCT_CivilFunctions

    Friend Shared Function ISHCT_getQpLabels(ByVal AchsName As String, ByVal QPLinGroupName As String,
                                             ByVal DGMName As String, ByVal BlockName As String,
                                             ByVal AttNameHoehe As String, ByVal AttHoeheDecPlaces As Integer,
                                             ByVal AttNameDist As String, ByVal AttDistToAlignmentDecPlaces As Integer,
                                             ByVal AttNameSide As String, ByVal AttNameStation As String, ByVal AttStationierungDecPlaces As Integer,
                                             ByVal AttNamePoint As String, ByVal PointNoFormat As String, ByVal AttNameDistOnPolyline As String,
                                             ByVal AttNameBreakLineName As String, ByVal AttDistOnPolyDecPlaces As Integer,
                                             ByVal LabelOnInterval As Boolean, ByVal LabelOnIntervalOffsetDist As Double,
                                             ByVal LabelOnSpecialPoints As Boolean, ByVal LabelOnVertizes As Boolean, ByVal LabelOnPolylineVertizes As Boolean,
                                             ByVal PolylineIDs As ObjectIdCollection, ByVal DeletePrevious As Boolean, ByVal AppName As String) As Boolean
        Throw New NotSupportedException("issue 6")
    End Function
End Class
