' Stand-in for the maker's drawing-connection library (not the real library): block definitions
' are looked up in the database; inserting a block from another drawing file is not possible here.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIOAcadConn
    Public NotInheritable Class TORTERIOAcTools
        Public Shared Function getBlockDef(TrAct As Transaction, Db As Database, BlockName As String, Mode As OpenMode) As BlockTableRecord
            Dim BlTab As BlockTable = TrAct.GetObject(Db.BlockTableId, OpenMode.ForRead)
            If Not BlTab.Has(BlockName) Then Return Nothing
            Return TrAct.GetObject(BlTab.Item(BlockName), Mode)
        End Function

        Public Shared Function BlockRefInsert(TrAct As Transaction, Space As BlockTableRecord, FilePath As String, InsPnt As Point3d, LayerId As ObjectId,
                                              Scale As Scale3d, Rot As Double, Explode As Boolean, MsgType As TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes) As ObjectId
            Throw New NotSupportedException("Blocks from other drawing files cannot be inserted by the host stand-in: " & FilePath)
        End Function
    End Class
End Namespace
