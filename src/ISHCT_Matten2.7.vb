Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2

    Friend Shared Sub InsertBaseBlockManually(ByRef BaseItem As myBaseBlockInfo, ByVal InsPnt As Double())
        Throw New NotSupportedException("issue 12")
    End Sub

    Friend Shared Sub createAutoBaseBlocks(ByVal AlongPath As Boolean, ByVal Tangential As Boolean)
        Throw New NotSupportedException("issue 12")
    End Sub

    Private Shared Sub BaseBlockDistributeParallel(ByRef TrAct As Transaction, ByVal CountR As Integer, ByVal CountL As Integer, ByRef BaseItem As myBaseBlockInfo, ByVal SurfName As String)
        Throw New NotSupportedException("issue 12")
    End Sub

    Private Shared Sub BaseBlockDistributeAlongPath(ByRef TrAct As Transaction, ByRef PathCurve As Curve, ByRef BaseItem As myBaseBlockInfo, ByVal SurfName As String, ByVal Tangential As Boolean)
        Throw New NotSupportedException("issue 12")
    End Sub

    Partial Friend Class myBaseBlockInfo

        Friend Shared Sub addEEDSettingsToResBlock(ByRef TrAct As Transaction, ByVal BaseBlockRefID As ObjectId, ByRef ResultBlock As BlockReference)
            Dim resBuffer As New ResultBuffer(
                New TypedValue(1001, CivilMatten_EEDAppName_ResBlock),
                New TypedValue(1005, BaseBlockRefID.Handle.Value)
                )
            If Not ResultBlock.IsWriteEnabled Then ResultBlock.UpgradeOpen()
            ResultBlock.XData = resBuffer
        End Sub

        Friend Shared Function getEEDSettingsFromSlaveBlock(ByVal XData As TypedValue(), ByRef CountR As Integer, ByRef CountL As Integer, ByRef PathHandle As String, ByRef Tangential As Boolean) As Boolean
            Throw New NotSupportedException("issue 12")
        End Function
    End Class
End Class
