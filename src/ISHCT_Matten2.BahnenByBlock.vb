Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Builds the result block (createBahn) of each base block on its 2D centreline over the
    ''' palette's surface. Without BaseItem the base blocks come from the pickfirst set or a prompt,
    ''' and each one's centreline is its RESULTPOLY polyline (type PL: the curve starting at the
    ''' block). With BaseItem (from the selection event of ModifyPolysByBlock) CenterLine2DId is its
    ''' centreline and nothing is prompted. An earlier result block of the base block is erased.
    ''' </summary>
    Friend Shared Sub createBahnenByBlock(ByRef BaseItem As myBaseBlockInfo, ByVal CenterLine2DId As ObjectId)
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True

        Try
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

            Dim BaseItems As List(Of myBaseBlockInfo) = Nothing
            If BaseItem Is Nothing Then
                BaseItems = myBaseBlockInfo.selectMultipleBaseBlocks(AcadDoc, TrAct)
                If BaseItems Is Nothing Then
                    IsOK = False
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Blöcke gewählt", True)
                End If
            Else
                BaseItems = New List(Of myBaseBlockInfo)
                BaseItems.Add(BaseItem)
            End If

            Dim Surf As Autodesk.Civil.DatabaseServices.Surface = Nothing
            If IsOK Then
                Dim SurfName As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.surfaceNameCurrent
                If String.IsNullOrEmpty(SurfName) Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine aktuelles DGM eingestellt", True)
                    IsOK = False
                Else
                    Surf = ISHCT_CivilFunctions.ISHCT_getDgm(SurfName, False, TrAct)
                    If Surf Is Nothing Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("Gelände konnte nicht gewählt werden.", True)
                        IsOK = False
                    End If
                End If
            End If

            If IsOK Then
                Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
                Dim globalSettings As myProjectGlobalInfo = myProjectGlobalInfo.getglobalSettings()
                For Each Item As myBaseBlockInfo In BaseItems
                    Dim CenterLine2D As Curve = Nothing
                    If CenterLine2DId.IsValid AndAlso Not CenterLine2DId.IsErased Then
                        CenterLine2D = TryCast(TrAct.GetObject(CenterLine2DId, OpenMode.ForRead), Curve)
                    ElseIf Item.DirectionType.StartsWith("PL") Then
                        CenterLine2D = findCurveAtPoint(AcadDoc, TrAct, "*", Item.pPnt3D)
                    Else
                        Dim ItemList As New List(Of myBaseBlockInfo)
                        ItemList.Add(Item)
                        For Each ResultId As ObjectId In getResultItemsByBaseBlocks(AcadDoc, TrAct, ItemList)
                            Dim ResultObj As DBObject = TrAct.GetObject(ResultId, OpenMode.ForRead)
                            If TypeOf ResultObj Is Curve AndAlso ResultObj.GetXDataForApplication(myBaseBlockInfo.CivilMatten_EEDAppName_ResPoly) IsNot Nothing Then
                                CenterLine2D = CType(ResultObj, Curve)
                                Exit For
                            End If
                        Next
                    End If

                    If CenterLine2D Is Nothing Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Roll-Polylinie zu Basisblock gefunden.", True)
                    Else
                        Dim OldResultId As ObjectId = getResultItemsByBaseBlock_ROLL(AcadDoc, TrAct, Item)
                        If OldResultId.IsValid AndAlso Not OldResultId.IsErased Then TrAct.GetObject(OldResultId, OpenMode.ForWrite).Erase()
                        createBahn(AcadDoc, TrAct, ModSp, Item, CenterLine2D, Surf, globalSettings)
                    End If
                Next
                TrAct.Commit()
            End If

            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        Catch ex As Exception
            MsgBox("Fehler bei Bahnerstellung" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            IsOK = False
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The curves (also splines) in model space on the roll-end layers (LayerRollEnd with any
    ''' ending), projected onto XY and not in the database. Each keeps its layer, whose trailing
    ''' digits give the extension beyond the edge. Nothing when there are none.
    ''' </summary>
    Private Shared Function findCuttingEdges2DForRollEnd(ByRef AcadDoc As Document, ByRef TrAct As Transaction) As DBObjectCollection
        Dim dbCol As DBObjectCollection = Nothing
        Dim LayerName As String = myProjectGlobalInfo.getglobalSettings().LayerRollEnd
        Dim AcadSset As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectCurves(AcadDoc.Editor, LayerName & "*", True, "", True)
        If AcadSset IsNot Nothing AndAlso AcadSset.Count > 0 Then
            dbCol = New DBObjectCollection
            For Each ObID As ObjectId In AcadSset.GetObjectIds
                If ObID.IsValid AndAlso Not ObID.IsErased Then
                    Dim SrcCurve As Curve = TrAct.GetObject(ObID, OpenMode.ForRead)
                    Dim Curve2D As Curve = SrcCurve.GetOrthoProjectedCurve(pPlaneXY)
                    Curve2D.Layer = SrcCurve.Layer
                    dbCol.Add(Curve2D)
                End If
            Next
        End If
        Return dbCol
    End Function

    ''' <summary>
    ''' The insertion points of all base blocks in model space when a roll stops at a new base
    ''' block (RollStopAt_NewStartBlock), otherwise Nothing. The roll's own block is among them;
    ''' trimCurve skips it.
    ''' </summary>
    Private Shared Function findCuttingPoints2DForRollEnd(ByRef AcadDoc As Document, ByRef TrAct As Transaction) As Point3dCollection
        Dim PntCol As Point3dCollection = Nothing
        If myProjectGlobalInfo.getglobalSettings().RollStopAt_NewStartBlock Then
            Dim BlRefs As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectBlRefs(AcadDoc.Editor, My.Settings.Matten_BaseBlockProps_Blockname, "*", True, False, "")
            If BlRefs IsNot Nothing AndAlso BlRefs.Count > 0 Then
                PntCol = New Point3dCollection
                For Each ObID As ObjectId In BlRefs.GetObjectIds
                    If ObID.IsValid AndAlso Not ObID.IsErased Then
                        PntCol.Add(CType(TrAct.GetObject(ObID, OpenMode.ForRead), BlockReference).Position)
                    End If
                Next
            End If
        End If
        Return PntCol
    End Function

    ''' <summary>
    ''' The first curve in model space on LayerFilter whose start point lies (in plan) at Pnt, or
    ''' Nothing.
    ''' </summary>
    Private Shared Function findCurveAtPoint(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByVal LayerFilter As String, ByVal Pnt As Point3d) As Curve
        Dim PntZ0 As New Point3d(Pnt.X, Pnt.Y, 0.0)
        Dim AcadSset As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectCurves(AcadDoc.Editor, LayerFilter, True, "", True)
        If AcadSset IsNot Nothing AndAlso AcadSset.Count > 0 Then
            For Each ObID As ObjectId In AcadSset.GetObjectIds
                If ObID.IsValid AndAlso Not ObID.IsErased Then
                    Dim zCurve As Curve = TrAct.GetObject(ObID, OpenMode.ForRead)
                    Dim StartZ0 As New Point3d(zCurve.StartPoint.X, zCurve.StartPoint.Y, 0.0)
                    If StartZ0.DistanceTo(PntZ0) <= ToleranceDist Then Return zCurve
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The points in plan as a lightweight polyline at Z 0 (not in the database). A point closer
    ''' than TolDist to the last one kept is dropped, and a point in line with the last segment
    ''' (direction change below TolAngle) replaces that segment's end. Nothing for fewer than two
    ''' points.
    ''' </summary>
    Private Shared Function getProjectedCurveOptimized(ByRef Pnts As Point3dCollection, ByVal TolDist As Double, ByVal TolAngle As Double) As Curve
        If Pnts Is Nothing Then Return Nothing
        Dim Kept As New List(Of Point3d)
        For Each Pnt As Point3d In Pnts
            Dim PntZ0 As New Point3d(Pnt.X, Pnt.Y, 0.0)
            If Kept.Count > 0 AndAlso Kept(Kept.Count - 1).DistanceTo(PntZ0) < TolDist Then Continue For
            If Kept.Count > 1 Then
                Dim VecLast As Vector3d = Kept(Kept.Count - 2).GetVectorTo(Kept(Kept.Count - 1))
                Dim VecNew As Vector3d = Kept(Kept.Count - 1).GetVectorTo(PntZ0)
                If VecLast.GetAngleTo(VecNew) < TolAngle Then Kept.RemoveAt(Kept.Count - 1)
            End If
            Kept.Add(PntZ0)
        Next
        If Kept.Count < 2 Then Return Nothing

        Dim ResPoly As New Polyline()
        For Idx As Integer = 0 To Kept.Count - 1
            ResPoly.AddVertexAt(Idx, New Point2d(Kept(Idx).X, Kept(Idx).Y), 0.0, 0.0, 0.0)
        Next
        Return ResPoly
    End Function

    ''' <summary>
    ''' Colours one strip of the mat between the previous station and Seg: the strip runs between
    ''' the inner line FromPnts (the centre for the first strip) and the outer line ToPnts, both
    ''' draped from the previous station to this one. The strain is the difference of the smoothed
    ''' lengths in percent of the inner one; the first limit it reaches (Lim1 = largest) gives the
    ''' colour of two 3D faces on the matching F layer (Lim1 → F4 … Lim4 → F1). DoLabel adds the
    ''' strain as text on the matching D layer, DoLabel2 the two single lengths on the text layer.
    ''' Below Lim4 the strip gets nothing. The entities are not in the database.
    ''' </summary>
    Private Shared Function createFaerbung2(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo, ByRef Seg As mySegmentStation, ByVal SideKey As String,
                                            ByVal IsFirstStrip As Boolean, ByRef FromPnts As Point3dCollection, ByVal FromLen As Double, ByVal FromLenNorm As Double,
                                            ByRef ToPnts As Point3dCollection, ByVal ToLen As Double, ByVal ToLenNorm As Double, ByRef globalSettings As myProjectGlobalInfo,
                                            ByVal Lim1 As Double, ByVal Lim2 As Double, ByVal Lim3 As Double, ByVal Lim4 As Double,
                                            ByVal Col1 As Autodesk.AutoCAD.Colors.Color, ByVal Col2 As Autodesk.AutoCAD.Colors.Color, ByVal Col3 As Autodesk.AutoCAD.Colors.Color, ByVal Col4 As Autodesk.AutoCAD.Colors.Color,
                                            ByVal DoLabel As Boolean, ByVal DoLabel2 As Boolean) As DBObjectCollection
        Dim dbCol As New DBObjectCollection
        If FromPnts Is Nothing OrElse ToPnts Is Nothing OrElse FromPnts.Count < 2 OrElse ToPnts.Count < 2 OrElse FromLenNorm <= 0.0 Then Return dbCol

        Dim Strain As Double = Math.Abs(ToLenNorm - FromLenNorm) / FromLenNorm * 100.0
        Dim StrainColor As Autodesk.AutoCAD.Colors.Color
        Dim FaceLayer As ObjectId
        Dim LabelLayer As ObjectId
        If Strain >= Lim1 Then
            StrainColor = Col1
            FaceLayer = globalSettings.getLayerID_DehnungF4(AcadDocDB, TrAct, BaseItem.Material)
            LabelLayer = globalSettings.getLayerID_Dehnung4(AcadDocDB, TrAct, BaseItem.Material)
        ElseIf Strain >= Lim2 Then
            StrainColor = Col2
            FaceLayer = globalSettings.getLayerID_DehnungF3(AcadDocDB, TrAct, BaseItem.Material)
            LabelLayer = globalSettings.getLayerID_Dehnung3(AcadDocDB, TrAct, BaseItem.Material)
        ElseIf Strain >= Lim3 Then
            StrainColor = Col3
            FaceLayer = globalSettings.getLayerID_DehnungF2(AcadDocDB, TrAct, BaseItem.Material)
            LabelLayer = globalSettings.getLayerID_Dehnung2(AcadDocDB, TrAct, BaseItem.Material)
        ElseIf Strain >= Lim4 Then
            StrainColor = Col4
            FaceLayer = globalSettings.getLayerID_DehnungF1(AcadDocDB, TrAct, BaseItem.Material)
            LabelLayer = globalSettings.getLayerID_Dehnung1(AcadDocDB, TrAct, BaseItem.Material)
        Else
            Return dbCol
        End If

        ' Corners: inner and outer point at the previous station (0) and at this one (1).
        Dim PntIn0 As Point3d = FromPnts(0)
        Dim PntIn1 As Point3d = FromPnts(FromPnts.Count - 1)
        Dim PntOut0 As Point3d = ToPnts(0)
        Dim PntOut1 As Point3d = ToPnts(ToPnts.Count - 1)
        Dim Faces As Face() = {New Face(PntIn0, PntIn1, PntOut1, True, True, True, True), New Face(PntIn0, PntOut1, PntOut0, True, True, True, True)}
        For Each StrainFace As Face In Faces
            StrainFace.LayerId = FaceLayer
            If StrainColor IsNot Nothing Then StrainFace.Color = StrainColor
            dbCol.Add(StrainFace)
        Next

        If DoLabel OrElse DoLabel2 Then
            Dim LabelPnt As New Point3d((PntIn0.X + PntIn1.X + PntOut0.X + PntOut1.X) / 4.0, (PntIn0.Y + PntIn1.Y + PntOut0.Y + PntOut1.Y) / 4.0, (PntIn0.Z + PntIn1.Z + PntOut0.Z + PntOut1.Z) / 4.0)
            Dim LabelAng As Double = getTextReadableAngle(Math.Atan2(PntIn1.Y - PntIn0.Y, PntIn1.X - PntIn0.X))
            Dim LabelHeight As Double = BaseItem.pSegDistWidth / 5.0
            If DoLabel Then
                Dim StrainText As New DBText()
                StrainText.Position = LabelPnt
                StrainText.Height = LabelHeight
                StrainText.Rotation = LabelAng
                StrainText.TextString = Format(Strain, "0.0") & "%"
                StrainText.LayerId = LabelLayer
                dbCol.Add(StrainText)
            End If
            If DoLabel2 Then
                Dim LenText As New DBText()
                LenText.Position = LabelPnt + New Vector3d(Math.Sin(LabelAng), -Math.Cos(LabelAng), 0.0) * (LabelHeight * 1.5)
                LenText.Height = LabelHeight
                LenText.Rotation = LabelAng
                LenText.TextString = SideKey & ": " & Format(FromLen, "0.000") & " / " & Format(ToLen, "0.000")
                LenText.LayerId = globalSettings.getLayerID_Text(AcadDocDB, TrAct, BaseItem.Material)
                dbCol.Add(LenText)
            End If
        End If

        Return dbCol
    End Function

    ''' <summary>
    ''' Puts the attribute (open for write) back to the placement its definition gives it in the
    ''' block reference, keeping its value, so a later shift does not add to an earlier one.
    ''' </summary>
    Private Shared Sub resetAttributes(ByRef BlRef As BlockReference, ByRef AttRef As AttributeReference, ByRef TrAct As Transaction)
        Dim BlDef As BlockTableRecord = TrAct.GetObject(BlRef.BlockTableRecord, OpenMode.ForRead)
        For Each ElemID As ObjectId In BlDef
            If ElemID.IsValid AndAlso Not ElemID.IsErased AndAlso ElemID.ObjectClass.DxfName = "ATTDEF" Then
                Dim AttDef As AttributeDefinition = TrAct.GetObject(ElemID, OpenMode.ForRead)
                If AttDef.Tag.ToUpper = AttRef.Tag.ToUpper Then
                    Dim AttValue As String = AttRef.TextString
                    AttRef.SetAttributeFromBlock(AttDef, BlRef.BlockTransform)
                    AttRef.TextString = AttValue
                    Exit For
                End If
            End If
        Next
    End Sub

End Class
