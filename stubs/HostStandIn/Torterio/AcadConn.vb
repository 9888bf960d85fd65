' Stand-in for the maker's drawing-connection library (not the real library): block definitions
' are looked up in the database; a block from another drawing file (a drawing file of the host
' stand-in) becomes a definition named after the file and is inserted.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIOAcadConn
    Public NotInheritable Class TORTERIOAcTools
        Public Shared Function getBlockDef(TrAct As Transaction, Db As Database, BlockName As String, Mode As OpenMode) As BlockTableRecord
            Dim BlTab As BlockTable = TrAct.GetObject(Db.BlockTableId, OpenMode.ForRead)
            If Not BlTab.Has(BlockName) Then Return Nothing
            Return TrAct.GetObject(BlTab.Item(BlockName), Mode)
        End Function

        ' The definition (the file's model-space entities, with the layers they use) is made once;
        ' the reference goes into Space on LayerId, with attribute references from the definition's
        ' attribute definitions when AddAttributes is set.
        Public Shared Function BlockRefInsert(TrAct As Transaction, Space As BlockTableRecord, FilePath As String, InsPnt As Point3d, LayerId As ObjectId,
                                              Scale As Scale3d, Rot As Double, AddAttributes As Boolean, MsgType As TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes) As ObjectId
            Dim Db As Database = Space.Database
            Dim BlockName As String = IO.Path.GetFileNameWithoutExtension(FilePath)
            Dim BlDef As BlockTableRecord = getBlockDef(TrAct, Db, BlockName, OpenMode.ForRead)
            If BlDef Is Nothing Then
                Dim Src As Database = HostStandIn.DrawingFile.Load(FilePath)
                Dim BlTab As BlockTable = TrAct.GetObject(Db.BlockTableId, OpenMode.ForWrite)
                BlDef = New BlockTableRecord() With {.Name = BlockName}
                BlTab.Add(BlDef)
                TrAct.AddNewlyCreatedDBObject(BlDef, True)
                For Each SrcId As ObjectId In Src.ModelSpace
                    Dim SrcEnt = CType(SrcId.Target, Entity)
                    If Not Db.Layers.Has(SrcEnt.Layer) Then
                        Dim SrcLayer = CType(Src.Layers.Item(SrcEnt.Layer).Target, LayerTableRecord)
                        Dim NewLayer As New LayerTableRecord() With {.Name = SrcLayer.Name, .Color = SrcLayer.Color}
                        CType(TrAct.GetObject(Db.LayerTableId, OpenMode.ForWrite), LayerTable).Add(NewLayer)
                        TrAct.AddNewlyCreatedDBObject(NewLayer, True)
                    End If
                    Dim Copy = CType(SrcEnt.Clone(), Entity)
                    BlDef.AppendEntity(Copy)
                    TrAct.AddNewlyCreatedDBObject(Copy, True)
                Next
            End If

            Dim BlRef As New BlockReference(InsPnt, BlDef.ObjectId)
            BlRef.ScaleFactors = Scale
            BlRef.Rotation = Rot
            Space.AppendEntity(BlRef)
            TrAct.AddNewlyCreatedDBObject(BlRef, True)
            If Not LayerId.IsNull Then BlRef.LayerId = LayerId
            If AddAttributes Then
                For Each EntId As ObjectId In BlDef
                    Dim AttDef = TryCast(TrAct.GetObject(EntId, OpenMode.ForRead), AttributeDefinition)
                    If AttDef Is Nothing OrElse AttDef.Constant Then Continue For
                    Dim Att As New AttributeReference()
                    Att.SetAttributeFromBlock(AttDef, BlRef.BlockTransform)
                    BlRef.AttributeCollection.AppendAttribute(Att)
                    TrAct.AddNewlyCreatedDBObject(Att, True)
                Next
            End If
            Return BlRef.ObjectId
        End Function
    End Class
End Namespace
