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

    Friend Shared Sub createBahnenByBlock(ByRef BaseItem As myBaseBlockInfo, ByVal CenterLine2DId As ObjectId)
        Throw New NotSupportedException("issue 13")
    End Sub

    Private Shared Function findCuttingEdges2DForRollEnd(ByRef AcadDoc As Document, ByRef TrAct As Transaction) As DBObjectCollection
        Throw New NotSupportedException("issue 13")
    End Function

    Private Shared Function findCuttingPoints2DForRollEnd(ByRef AcadDoc As Document, ByRef TrAct As Transaction) As Point3dCollection
        Throw New NotSupportedException("issue 13")
    End Function

    Private Shared Function findCurveAtPoint(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByVal LayerFilter As String, ByVal Pnt As Point3d) As Curve
        Throw New NotSupportedException("issue 13")
    End Function

    Private Shared Function getProjectedCurveOptimized(ByRef Pnts As Point3dCollection, ByVal TolDist As Double, ByVal TolAngle As Double) As Curve
        Throw New NotSupportedException("issue 13")
    End Function

    Private Shared Function createFaerbung2(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo, ByRef Seg As mySegmentStation, ByVal SideKey As String,
                                            ByVal IsFirstStrip As Boolean, ByRef FromPnts As Point3dCollection, ByVal FromLen As Double, ByVal FromLenNorm As Double,
                                            ByRef ToPnts As Point3dCollection, ByVal ToLen As Double, ByVal ToLenNorm As Double, ByRef globalSettings As myProjectGlobalInfo,
                                            ByVal Lim1 As Double, ByVal Lim2 As Double, ByVal Lim3 As Double, ByVal Lim4 As Double,
                                            ByVal Col1 As Autodesk.AutoCAD.Colors.Color, ByVal Col2 As Autodesk.AutoCAD.Colors.Color, ByVal Col3 As Autodesk.AutoCAD.Colors.Color, ByVal Col4 As Autodesk.AutoCAD.Colors.Color,
                                            ByVal DoLabel As Boolean, ByVal DoLabel2 As Boolean) As DBObjectCollection
        Throw New NotSupportedException("issue 13")
    End Function

    Private Shared Sub resetAttributes(ByRef BlRef As BlockReference, ByRef AttRef As AttributeReference, ByRef TrAct As Transaction)
        Throw New NotSupportedException("issue 13")
    End Sub

    Partial Friend Class myBaseBlockInfo

        Friend Shared Sub addEEDSettingsToResBlock(ByRef TrAct As Transaction, ByVal BaseBlockRefID As ObjectId, ByRef ResultBlock As BlockReference)
            Throw New NotSupportedException("issue 12")
        End Sub

        Friend Shared Function getEEDSettingsFromSlaveBlock(ByVal XData As TypedValue(), ByRef CountR As Integer, ByRef CountL As Integer, ByRef PathHandle As String, ByRef Tangential As Boolean) As Boolean
            Throw New NotSupportedException("issue 12")
        End Function
    End Class
End Class
