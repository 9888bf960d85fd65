' Projects curves onto a Civil 3D surface to produce 3D polylines, and builds per-station cross
' sections along a 3D centerline for ISHCT_Matten2. A curve is segmented by
' ISHAT_getCurveSegmentationPoints and rebuilt as a temporary polyline placed in model space. That
' polyline is sampled against the surface with ISHCT_getDgmZ and then erased, while the new 3D
' polyline is returned for the caller to store. mySegmentStation repeats this sideways: it moves a
' shared pair of right and left test lines to a station, projects them and cuts each at the base
' item's offset. calcStationLengthValues then measures surface-following lengths back to the
' previous station. Apart from the command-level projectCurveToSurface, which opens its own lock
' and transaction, all methods work inside a transaction supplied by the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports autocad = Autodesk.AutoCAD.ApplicationServices.Application
Imports TORTERIO.ISHAT
Imports Autodesk.Civil.DatabaseServices
Imports TORTERIO.ISHCT
Imports Autodesk.AutoCAD.Runtime

Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Collects each valid, non-erased curve on the centerline layer named in the global settings,
    ''' opened for read in TrAct, so the objects are usable only while that transaction stays open.
    ''' An empty result is disposed and turned into Nothing, so callers only need to test for
    ''' Nothing.
    ''' </summary>
    Private Shared Function getCenterLines2D(ByRef AcadDoc As Document, ByRef TrAct As Transaction) As DBObjectCollection
        Dim dbCol As New DBObjectCollection
        Dim layNam As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.globalSettings.LayerCenterline2D
        Dim AcadSset As SelectionSet = ISHAT_AcadFunctions.ISHAT_getCurvesByLayer(AcadDoc.Editor, layNam, True)
        If Not AcadSset Is Nothing AndAlso AcadSset.Count > 0 Then
            For Each ObID As ObjectId In AcadSset.GetObjectIds
                If ObID.IsValid AndAlso Not ObID.IsErased Then
                    dbCol.Add(TrAct.GetObject(ObID, OpenMode.ForRead))
                End If
            Next
        End If
        If Not dbCol Is Nothing AndAlso dbCol.Count = 0 Then
            dbCol.Dispose()
            dbCol = Nothing
        End If
        Return dbCol
    End Function

    ''' <summary>
    ''' Accepts any curve type. The curve is segmented with ToleranceSegChordHeight and
    ''' ToleranceDist, rebuilt as a simple 3D polyline that keeps the curve's closed state, and then
    ''' projected. The result is not appended to ModSp here; only its layer is set to DestLayID, so
    ''' the caller must add it to the database or dispose it. Nothing is returned when segmentation
    ''' or projection yields no polyline.
    ''' </summary>
    Private Shared Function create3DPolyFromSurfaceAndCurve(ByRef TrAct As Transaction, ByRef Surf As Autodesk.Civil.DatabaseServices.Surface,
                                                    ByRef Curve As Curve, ByRef ModSp As BlockTableRecord, DestLayID As ObjectId) As Polyline3d
        create3DPolyFromSurfaceAndCurve = Nothing
        Dim resPoly As Polyline3d = Nothing
        Dim boVali As Boolean = True

        Dim segPnts As Point3dCollection = ISHAT_AcadFunctions.ISHAT_getCurveSegmentationPoints(Curve, ToleranceSegChordHeight, ToleranceDist)
        If Not segPnts Is Nothing Then
            Dim pp As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, segPnts, Curve.Closed)
            If Not pp Is Nothing Then
                ' The temporary polyline is appended and registered with the transaction before
                ' projection and erased right after it, so it does not outlive this call.
                ModSp.AppendEntity(pp) : TrAct.AddNewlyCreatedDBObject(pp, True)
                resPoly = create3DPolyFromSurfaceAndCurve(Surf, pp)
                pp.Erase()
            End If
        End If


        If Not resPoly Is Nothing Then
            resPoly.LayerId = DestLayID
            create3DPolyFromSurfaceAndCurve = resPoly
        End If
    End Function

    ''' <summary>
    ''' Samples the surface along the curve through ISHCT_getDgmZ and returns a new open simple 3D
    ''' polyline, even for a closed input curve. Fewer than two sampled points, or any exception,
    ''' give Nothing, so callers see every failure only as a missing result.
    ''' </summary>
    Private Shared Function create3DPolyFromSurfaceAndCurve(ByRef Surf As Autodesk.Civil.DatabaseServices.Surface, ByRef Curve As Curve) As Polyline3d
        create3DPolyFromSurfaceAndCurve = Nothing

        Try
            Dim Points3d As Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, Curve)
            If Not Points3d Is Nothing AndAlso Points3d.Count > 1 Then
                create3DPolyFromSurfaceAndCurve = New Polyline3d(Poly3dType.SimplePoly, Points3d, False)
            End If
        Catch ex As System.Exception
            create3DPolyFromSurfaceAndCurve = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Gets or rebuilds the block definition for one pair of base block reference and 2D
    ''' centerline, then inserts a single new reference to it in ModSp at the origin with scale 1
    ''' and rotation 0. The reference goes on the layer that globalSettings gives for the item's
    ''' material and receives the base item's EED settings.
    ''' </summary>
    Private Shared Function createBahnBlockDef(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Transaction, ByRef ModSp As BlockTableRecord,
                                       ByRef BaseItem As ISHCT_Matten2.myBaseBlockInfo, ByRef CenterLine2D As Curve, ByRef globalSettings As ISHCT_Matten2.myProjectGlobalInfo) As BlockReference
        createBahnBlockDef = Nothing
        Dim blTabRec As BlockTableRecord = Nothing
        ' The name is the prefix plus both handles in hex, joined by three underscores. For
        ' handles 2A and 1F3 it ends in "2A___1F3", so each pair maps to one definition and a
        ' rerun finds the same one.
        Dim descBlDefName As String = My.Settings.Matten_DestBlockNamePrefix + Hex(BaseItem.pBlRefID.Handle.Value) + "___" + Hex(CenterLine2D.Handle.Value)
        Dim bTb As BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, OpenMode.ForRead)

        ' An existing definition is reused but emptied: first every valid reference to it is
        ' erased, then every entity inside it. Either way, the returned reference points to a
        ' definition with no entities, and no older insertions remain.
        If bTb.Has(descBlDefName) Then
            blTabRec = TrAct.GetObject(bTb.Item(descBlDefName), OpenMode.ForWrite)
            Dim ids As ObjectIdCollection = blTabRec.GetBlockReferenceIds(True, False)
            Dim bi As ObjectId
            For Each bi In ids
                If bi.IsValid AndAlso Not bi.IsErased Then
                    TrAct.GetObject(bi, OpenMode.ForWrite).Erase()
                End If
            Next
            For Each bi In blTabRec
                If bi.IsValid AndAlso Not bi.IsErased Then
                    TrAct.GetObject(bi, OpenMode.ForWrite).Erase()
                End If
            Next

        Else
            blTabRec = New BlockTableRecord()
            blTabRec.Name = descBlDefName
            ' The block table was opened for read and is upgraded to write only when a new record
            ' has to be added.
            If Not bTb.IsWriteEnabled Then bTb.UpgradeOpen()
            bTb.Add(blTabRec)
            TrAct.AddNewlyCreatedDBObject(blTabRec, True)
        End If

        ' insert drawing objects
        Dim res As BlockReference = ISHAT_AcadFunctions.ISHAT_insertBlockRef(TrAct, ModSp, blTabRec, Point3d.Origin, New Scale3d(1.0), 0.0)
        res.LayerId = globalSettings.getLayerID_MattenBlock(AcadDocDB, TrAct, BaseItem.Material)
        ' The basic EED setup on the database runs first, then the per-reference settings are
        ' copied from the base block reference onto res.
        ISHCT_Matten2.myBaseBlockInfo.addEEDSettingsBasic(AcadDocDB, TrAct)
        ISHCT_Matten2.myBaseBlockInfo.addEEDSettingsToResBlock(TrAct, BaseItem.pBlRefID, res)
        Return res
    End Function

    ''' <summary>
    ''' Turns an angle into one at which text reads left to right. The angle is first wrapped into 0
    ''' to 2π, then any angle strictly between π/2 and 3π/2 is turned by π. Example: 2π/3 (about
    ''' 2.094) lies in that band and becomes about -1.047; -π/4 wraps to 7π/4 and stays. Results
    ''' therefore lie in (-π/2, π/2] or [3π/2, 2π].
    ''' </summary>
    Private Shared Function getTextReadableAngle(Ang As Double) As Double
        getTextReadableAngle = Ang
        Do While getTextReadableAngle < 0.0
            getTextReadableAngle += (2 * Math.PI)
        Loop
        Do While getTextReadableAngle > (2 * Math.PI)
            getTextReadableAngle -= (2 * Math.PI)
        Loop
        If getTextReadableAngle > (Math.PI / 2.0) AndAlso getTextReadableAngle < (3 * Math.PI / 2.0) Then
            getTextReadableAngle -= Math.PI
        End If
    End Function

    ''' <summary>
    ''' Command entry point: projects user-selected curves onto the surface named DgmName and adds
    ''' each resulting 3D polyline to model space. The work runs under a document lock and its own
    ''' transaction, both disposed in Finally.
    ''' </summary>
    Public Shared Sub projectCurveToSurface(DgmName As String)
        ' The last error message ID is recorded first, so that only errors raised during this run
        ' are shown at the end.
        Dim lastMsgID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error)
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Try
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction()
            Dim ModSp As BlockTableRecord
            Dim Surf As Autodesk.Civil.DatabaseServices.Surface
            ModSp = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
            Surf = ISHCT_CivilFunctions.ISHCT_getDgm(DgmName, False, TrAct)
            If Not Surf Is Nothing Then
                Dim AcadSset As SelectionSet
                AcadSset = ISHAT_AcadFunctions.ISHAT_selectCurves(AcadDoc.Editor, "*", True, vbCrLf & "Linien/Polylinien wählen: ", False)
                If Not AcadSset Is Nothing AndAlso AcadSset.Count > 0 Then
                    For Each ObID As ObjectId In AcadSset.GetObjectIds
                        If ObID.IsValid AndAlso Not ObID.IsErased Then
                            Dim srcCurve As Curve = TrAct.GetObject(ObID, OpenMode.ForRead)
                            Dim projPoly As Polyline3d = projectCurveToSurface(TrAct, ModSp, Surf, srcCurve)
                            If Not projPoly Is Nothing Then
                                ' The projected polyline takes the source curve's layer; it is
                                ' appended here because the overload below leaves it outside the
                                ' database.
                                projPoly.LayerId = srcCurve.LayerId
                                ModSp.AppendEntity(projPoly)
                                TrAct.AddNewlyCreatedDBObject(projPoly, True)
                            End If
                        End If
                    Next
                    ' Commit happens only when a selection was made. On an empty selection, a
                    ' missing surface or an exception, the transaction is disposed without commit,
                    ' which aborts it and drops all changes, including the temporary polylines.
                    TrAct.Commit()
                Else
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine Objekte gewählt", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                End If
            Else
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Kein DGM mit Name '" & DgmName & "' wählbar", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, False, Nothing)
            End If
        Catch ex As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unbekannter Fehler aufgetreten.", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        Finally
            If Not TrAct Is Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If Not DocLock Is Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If
        End Try
        ' Messages newer than the recorded ID are shown once, after the lock and the transaction
        ' have been released.
        If lastMsgID < TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error) Then
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesShow(lastMsgID, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, Nothing, False, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Projects one curve. It segments the curve with a chord height of 0.2 and ToleranceDist,
    ''' builds a temporary flat Polyline2d in ModSp from those points, samples the surface along it,
    ''' and returns a simple 3D polyline that keeps the curve's closed state. The result is not in
    ''' the database, so the caller appends it. On failure, an error naming the curve handle is
    ''' logged and Nothing is returned.
    ''' </summary>
    Public Shared Function projectCurveToSurface(ByRef TrAct As Transaction, ByRef ModSp As BlockTableRecord, ByRef Surf As Autodesk.Civil.DatabaseServices.Surface, ByRef Curve As Curve) As Polyline3d
        projectCurveToSurface = Nothing
        Dim segPnts As Point3dCollection = ISHAT_AcadFunctions.ISHAT_getCurveSegmentationPoints(Curve, 0.2, ToleranceDist)
        Dim Poly2D As New Polyline2d(Poly2dType.SimplePoly, segPnts, 0.0, Curve.Closed, 0.0, 0.0, Nothing)
        ModSp.AppendEntity(Poly2D)
        TrAct.AddNewlyCreatedDBObject(Poly2D, True)
        Dim Points3d As Point3dCollection = Nothing
        Try
            ' A failing surface query is logged and leaves Points3d as Nothing, which the check
            ' below then also reports, so one bad curve does not stop the loop over the others.
            Points3d = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, Poly2D)
        Catch ex As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Fehler bei projizieren von Element auf DGM (Handle: '" & Hex(Curve.Handle.Value) & "' auf DGM '" & Surf.Name & "').", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        End Try
        If Not Points3d Is Nothing AndAlso Points3d.Count > 1 Then
            projectCurveToSurface = New Polyline3d(Poly3dType.SimplePoly, Points3d, Curve.Closed)
        Else
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Objekte kann nicht projiziert werden (Handle: '" & Hex(Curve.Handle.Value) & "')", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        End If
        ' The temporary 2D polyline is erased whether or not the projection worked.
        If Not Poly2D Is Nothing Then Poly2D.Erase()
    End Function

    Partial Friend Class mySegmentStation
        ''' <summary>
        ''' One station along a 3D centerline, holding its point, right and left surface cross
        ''' sections cut at the base item's offsets, optional sections from createCenterline3D_KD,
        ''' and surface lengths back to the previous station. pSta is the station distance. The
        ''' constructor must run before calcStationLengthValues, which reads the previous station's
        ''' point and segment points.
        ''' </summary>
        Private pSta As Double
        Private pSurf As Autodesk.Civil.DatabaseServices.Surface = Nothing
        Private pPntM_evaluated As Boolean = False
        Private pBorderPntR As Point3d
        Private pBorderPntL As Point3d
        Private pCrossSectionCenter As Double = 0.0
        ''' <summary>
        ''' These sections are built only when createSegDK is set and the matching offset is
        ''' positive; otherwise they stay Nothing.
        ''' </summary>
        Private pCrossSection3DR_DK As Polyline3d = Nothing
        Private pCrossSection3DL_DK As Polyline3d = Nothing
        Private pSegPointsL2 As Point2dCollection = Nothing
        Private pSegPointsR2 As Point2dCollection = Nothing
        ''' <summary>
        ''' These per-segment-point arrays start empty and are resized by calcStationLengthValues to
        ''' the number of segment points on each side.
        ''' </summary>
        Private pPointsToPrevSegLineR As Point3dCollection() = New Point3dCollection() {}
        Private pPointsToPrevSegLineL As Point3dCollection() = New Point3dCollection() {}
        Private pLen3DtoPrevSegLineC As Double = 0.0
        Private pLen3DtoPrevSegLineR As Double() = New Double() {}
        Private pLen3DtoPrevSegLineL As Double() = New Double() {}
        Private pLen3DtoPrevSegLineNormalizedC As Double = 0.0
        Private pLen3DtoPrevSegLineNormalizedR As Double() = New Double() {}
        Private pLen3DtoPrevSegLineNormalizedL As Double() = New Double() {}
        Private pCenterDist As Double = 0.0
        ''' <summary>
        ''' pMinDist and pMaxDist start at the extreme Double values, so any real distance compared
        ''' against them is smaller or larger, respectively.
        ''' </summary>
        Private pMinDist As Double = Double.MaxValue
        Private pMaxDist As Double = Double.MinValue

        ''' <summary>
        ''' TestLineR and TestLineL are moved in place and moved back before the constructor
        ''' returns, so the same pair can be reused for every station.
        ''' </summary>
        Public Sub New(ByRef Centerline3D As Polyline3d, Sta As Double, ByRef BaseItem As ISHCT_Matten2.myBaseBlockInfo, ByRef Surf As Autodesk.Civil.DatabaseServices.Surface,
                       ByRef TestLineR As Curve, ByRef TestLineL As Curve, createSegDK As Boolean)
            pSta = Sta
            ' A station slightly beyond the 3D length is clamped to the end point instead of
            ' asking GetPointAtDist for a distance past the end. For example, with length 100.0
            ' and Sta 100.0005, the end point is used whenever ToleranceDist is at least 0.0005.
            If pSta > Centerline3D.Length AndAlso Math.Abs(pSta - Centerline3D.Length) <= ToleranceDist Then
                pPnt3D = Centerline3D.GetPointAtParameter(Centerline3D.EndParam)
            Else
                pPnt3D = Centerline3D.GetPointAtDist(Sta)
            End If
            pBaseItem = BaseItem
            pSurf = Surf
            Dim mat As Matrix3d = Nothing
            Try
                mat = Matrix3d.Displacement(pPnt3D.GetAsVector())
                ' The combined matrix acts right to left: test lines are first rotated about the
                ' origin by the tangent's XY angle plus pPiHalbe, then moved to the station point.
                ' They must therefore be drawn around the origin in their local frame.
                mat *= Matrix3d.Rotation(Centerline3D.GetFirstDerivative(pPnt3D).AngleOnPlane(ISHCT_Matten2.pPlaneXY) + ISHCT_Matten2.pPiHalbe, Vector3d.ZAxis, Point3d.Origin)
                TestLineR.TransformBy(mat)
                TestLineL.TransformBy(mat)
                Dim boVali As Boolean = True
                Try
                    pCrossSection3DR = ISHCT_Matten2.create3DPolyFromSurfaceAndCurve(Surf, TestLineR)
                    ' The right side is kept only if its projected section is longer than
                    ' pOffsetR. The border point is then taken at that 3D distance along the
                    ' section, so on sloped ground it lies closer in plan than pOffsetR.
                    If Not pCrossSection3DR Is Nothing AndAlso pCrossSection3DR.Length > BaseItem.pOffsetR Then
                        pBorderPntR = pCrossSection3DR.GetPointAtDist(BaseItem.pOffsetR)
                        Dim splitParamsR As New DoubleCollection()
                        splitParamsR.Add(pCrossSection3DR.GetParameterAtPoint(pBorderPntR))
                        Dim splitCurvesR As DBObjectCollection = pCrossSection3DR.GetSplitCurves(splitParamsR)
                        If Not (splitCurvesR.Count < 1) Then
                            ' The projected section and the pieces past the border are not in the database;
                            ' they are disposed here.
                            pCrossSection3DR.Dispose()
                            ' The first split piece, from the section's start to the border point,
                            ' replaces the full section.
                            pCrossSection3DR = splitCurvesR(0)
                            For iR As Integer = 1 To splitCurvesR.Count - 1 : splitCurvesR(iR).Dispose() : Next
                        End If
                    Else
                        boVali = False
                    End If
                    pCrossSection3DL = ISHCT_Matten2.create3DPolyFromSurfaceAndCurve(Surf, TestLineL)
                    If Not pCrossSection3DL Is Nothing AndAlso pCrossSection3DL.Length > BaseItem.pOffsetL Then
                        pBorderPntL = pCrossSection3DL.GetPointAtDist(BaseItem.pOffsetL)
                        Dim splitParamsL As New DoubleCollection()
                        splitParamsL.Add(pCrossSection3DL.GetParameterAtPoint(pBorderPntL))
                        Dim splitCurvesL As DBObjectCollection = pCrossSection3DL.GetSplitCurves(splitParamsL)
                        If Not (splitCurvesL.Count < 1) Then
                            pCrossSection3DL.Dispose()
                            pCrossSection3DL = splitCurvesL(0)
                            For iL As Integer = 1 To splitCurvesL.Count - 1 : splitCurvesL(iL).Dispose() : Next
                        End If
                    Else
                        boVali = False
                    End If
                    ' If either side failed, both sections are dropped, so SegIsValid is false for
                    ' this station.
                    If Not boVali Then
                        pCrossSection3DR = Nothing
                        pCrossSection3DL = Nothing
                    End If
                Catch ex As System.Exception
                End Try
            Catch ex As System.Exception
            Finally
                ' Finally applies the inverse, so the shared test lines return to their local
                ' position even when projection throws.
                TestLineR.TransformBy(mat.Inverse())
                TestLineL.TransformBy(mat.Inverse())
            End Try
            If createSegDK Then
                Try
                    ' ang is the tangent's angle in the XY plane. The right section is taken at
                    ' ang - π/2 and the left at ang + π/2, each over its offset length.
                    Dim ang As Double = Centerline3D.GetFirstDerivative(pPnt3D).AngleOnPlane(ISHCT_Matten2.pPlaneXY)
                    Dim PntsR As Point3dCollection
                    If BaseItem.pOffsetR > 0.0 Then
                        ' The CType to TinSurface throws for other surface kinds. The empty Catch
                        ' then leaves any section not yet built as Nothing.
                        PntsR = ISHCT_Matten2.createCenterline3D_KD(pPnt3D, ang - Math.PI / 2.0, BaseItem.pOffsetR, CType(Surf, TinSurface))
                        pCrossSection3DR_DK = New Polyline3d(Poly3dType.SimplePoly, PntsR, False)
                    End If
                    If BaseItem.pOffsetL > 0.0 Then
                        Dim PntsL As Point3dCollection = ISHCT_Matten2.createCenterline3D_KD(pPnt3D, ang + Math.PI / 2.0, BaseItem.pOffsetL, CType(Surf, TinSurface))
                        pCrossSection3DL_DK = New Polyline3d(Poly3dType.SimplePoly, PntsL, False)
                    End If
                Catch ex As System.Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Measures surface-following paths from PrevStation to this one: the pair of centerline
        ''' points, and each right and left segment point paired by index. PrevStation must hold at
        ''' least as many segment points on each side as this station. Each length is taken by
        ''' ISHCT_Math.getLength over the sampled point list.
        ''' </summary>
        Friend Sub calcStationLengthValues(ByRef PrevStation As ISHCT_Matten2.mySegmentStation, ByRef Surf As Autodesk.Civil.DatabaseServices.Surface)
            pPointsToPrevSegLineC = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, PrevStation.pPnt3D, pPnt3D)
            pLen3DtoPrevSegLineC = ISHCT_Math.getLength(pPointsToPrevSegLineC)
            If Not pSegPointsR Is Nothing AndAlso pSegPointsR.Count > 0 Then
                ' ReDim without Preserve discards earlier results, so calling this again
                ' recomputes everything from scratch.
                ReDim pPointsToPrevSegLineR(pSegPointsR.Count - 1)
                ReDim pLen3DtoPrevSegLineR(pSegPointsR.Count - 1)
                For i As Integer = 0 To pSegPointsR.Count - 1
                    Dim PntsR As Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, PrevStation.pSegPointsR(i), pSegPointsR(i))
                    pPointsToPrevSegLineR(i) = PntsR
                    pLen3DtoPrevSegLineR(i) = ISHCT_Math.getLength(PntsR)
                Next
            End If
            If Not pSegPointsL Is Nothing AndAlso pSegPointsL.Count > 0 Then
                ReDim pPointsToPrevSegLineL(pSegPointsL.Count - 1)
                ReDim pLen3DtoPrevSegLineL(pSegPointsL.Count - 1)
                For i As Integer = 0 To pSegPointsL.Count - 1
                    Dim PntsL As Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, PrevStation.pSegPointsL(i), pSegPointsL(i))
                    pPointsToPrevSegLineL(i) = PntsL
                    pLen3DtoPrevSegLineL(i) = ISHCT_Math.getLength(PntsL)
                Next
            End If
        End Sub

        Friend ReadOnly Property StaValue As Double
            Get
                Return pSta
            End Get
        End Property

        ''' <summary>
        ''' True when at least one side kept a cross section. The constructor sets both sides or
        ''' neither, except when an exception after the right side leaves only that side.
        ''' </summary>
        Friend ReadOnly Property SegIsValid As Boolean
            Get
                Return Not pCrossSection3DR Is Nothing OrElse Not pCrossSection3DL Is Nothing
            End Get
        End Property

        Friend ReadOnly Property BorderPntR As Point3d
            Get
                Return pBorderPntR
            End Get
        End Property

        Friend ReadOnly Property BorderPntL As Point3d
            Get
                Return pBorderPntL
            End Get
        End Property

        Friend Property SegCenterDist As Double
            Get
                Return pCenterDist
            End Get
            Set(value As Double)
                pCenterDist = value
            End Set
        End Property

        Friend Property SegMinDist As Double
            Get
                Return pMinDist
            End Get
            Set(value As Double)
                pMinDist = value
            End Set
        End Property

        Friend Property SegMaxDist As Double
            Get
                Return pMaxDist
            End Get
            Set(value As Double)
                pMaxDist = value
            End Set
        End Property

        Friend ReadOnly Property CrossSection3DR As Polyline3d
            Get
                Return pCrossSection3DR
            End Get
        End Property

        Friend ReadOnly Property CrossSection3DL As Polyline3d
            Get
                Return pCrossSection3DL
            End Get
        End Property

        Friend ReadOnly Property CrossSection3DR_DK As Polyline3d
            Get
                Return pCrossSection3DR_DK
            End Get
        End Property

        Friend ReadOnly Property CrossSection3DL_DK As Polyline3d
            Get
                Return pCrossSection3DL_DK
            End Get
        End Property

        Friend ReadOnly Property PntC As Point3d
            Get
                Return pPnt3D
            End Get
        End Property
    End Class
End Class
