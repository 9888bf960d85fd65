Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Distance tolerance in drawing units. A closest point within 0.0001 counts as lying on a
    ''' curve, and the same value is passed to getProjectedCurveOptimized when a point list is
    ''' reduced to a 2D curve.
    ''' </summary>
    Private Const ToleranceDist As Double = 0.0001
    ''' <summary>
    ''' Angle tolerance in radians, passed to getProjectedCurveOptimized together with
    ''' ToleranceDist.
    ''' </summary>
    Private Const ToleranceAngle As Double = 0.000001
    ''' <summary>
    ''' Shared state of the selection watch started by modifyPolysByBlock. The three fields are set
    ''' together there and cleared together in CenterLine2D_EventHandlerRemove. This one holds the
    ''' document whose ImpliedSelectionChanged event is hooked.
    ''' </summary>
    Private Shared pCenterLine2D_Document As Document
    ''' <summary>
    ''' Id of the watched 2D centre line. The handler compares the current pickfirst set against it
    ''' and passes it to createBahnenByBlock.
    ''' </summary>
    Private Shared pCenterLine2D_ObjectID As ObjectId
    ''' <summary>
    ''' Base block the watched centre line belongs to. It is handed to createBahnenByBlock each time
    ''' the handler rebuilds.
    ''' </summary>
    Private Shared pCenterLine2D_BaseItem As myBaseBlockInfo

    ''' <summary>
    ''' Rebuilds the blocks derived from one chosen base block. Linked blocks are found by XData,
    ''' the distribution settings are read from them, every linked block is erased, and the parallel
    ''' or along-path distribution is run again. All of it happens in one transaction that is
    ''' committed only if IsOK is still true at the end.
    ''' </summary>
    Friend Shared Sub UpdateSlaveBlocks()
        Dim AcadDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True

        Try
            ' Both guards are true here because both variables start as Nothing. The lock and the
            ' transaction are released in the Finally block, transaction first.
            If DocLock Is Nothing Then DocLock = AcadDoc.LockDocument()
            If TrAct Is Nothing Then TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

            Dim BaseItem As myBaseBlockInfo = Nothing
            If IsOK Then
                ' A Nothing result ends every later step, so no slave block is touched.
                BaseItem = myBaseBlockInfo.selectSingleBaseBlock(AcadDoc, TrAct, False)
                IsOK = BaseItem IsNot Nothing
            End If

            Dim SurfName As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.surfaceNameCurrent
            If IsOK Then
                SurfName = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.surfaceNameCurrent
                ' An empty or missing surface name stops the run before any linked block is
                ' erased.
                If String.IsNullOrEmpty(SurfName) Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Kein DGM aktuell eingestellt", True)
                    IsOK = False
                End If
            End If

            Dim SettingsFound As Boolean = False
            Dim ParallelCount1 As Integer = 0
            Dim ParallelCount2 As Integer = 0
            Dim PathHandle As String = Nothing
            Dim PathOption As Boolean = False

            If IsOK Then
                ' The selection holds every entity that carries XData of this application. The
                ' loop below keeps only the entries linked to the chosen base block.
                Dim SelSet As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectByEED(AcadDoc.Editor, "TORTERIO_C3DMATTEN_BASEBLOCK")
                If SelSet IsNot Nothing AndAlso SelSet.Count > 0 Then
                    Dim BaseHandle As Handle = BaseItem.pBlRefID.Handle
                    For Each SlaveId As ObjectId In SelSet.GetObjectIds
                        If SlaveId.IsValid AndAlso Not SlaveId.IsErased Then
                            Dim SlaveBlRef As BlockReference = TryCast(TrAct.GetObject(SlaveId, OpenMode.ForRead), BlockReference)
                            If SlaveBlRef IsNot Nothing Then
                                Dim XData As TypedValue() = SlaveBlRef.GetXDataForApplication("TORTERIO_C3DMATTEN_BASEBLOCK").AsArray()
                                ' The second XData value holds the base block handle as text.
                                ' Handle.ToString is hexadecimal, so equal strings mean the slave
                                ' belongs to this base block.
                                If CStr(XData(1).Value).ToString() = BaseHandle.ToString() Then
                                    ' Settings are read from the first linked block only; the
                                    ' others are just erased. If no linked block supplies
                                    ' settings, both counts stay 0 and PathHandle stays Nothing,
                                    ' which leads to the "values not valid" branch. IsOK then
                                    ' becomes false, the transaction is not committed, and the
                                    ' erasures are undone.
                                    If Not SettingsFound Then SettingsFound = myBaseBlockInfo.getEEDSettingsFromSlaveBlock(XData, ParallelCount1, ParallelCount2, PathHandle, PathOption)
                                    ' The slave was opened for read, so it must be upgraded before
                                    ' Erase.
                                    If Not SlaveBlRef.IsWriteEnabled Then SlaveBlRef.UpgradeOpen()
                                    SlaveBlRef.Erase()
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            If IsOK Then
                ' Parallel distribution wins as soon as either count is positive, even when a path
                ' handle is stored as well.
                If ParallelCount2 + ParallelCount1 > 0 Then
                    BaseBlockDistributeParallel(TrAct, ParallelCount1, ParallelCount2, BaseItem, SurfName)
                ElseIf Not String.IsNullOrEmpty(PathHandle) Then
                    Dim PathCurve As Curve = Nothing
                    Try
                        ' The stored handle is hex text. The "&h" prefix makes CLng read it as
                        ' hexadecimal, so "2A3" becomes 675. Text that does not parse throws and
                        ' ends in the Catch below.
                        Dim PathHdl As New Handle(CLng("&h" & PathHandle))
                        ' With createIfNotFound set to False, no new id is made for an unknown
                        ' handle.
                        Dim PathId As ObjectId = AcadDoc.Database.GetObjectId(False, PathHdl, 0)
                        If PathId.IsValid Then
                            PathCurve = TryCast(TrAct.GetObject(PathId, OpenMode.ForRead), Curve)
                            If PathCurve IsNot Nothing Then BaseBlockDistributeAlongPath(TrAct, PathCurve, BaseItem, SurfName, PathOption)
                        End If
                    Catch exPath As Exception
                        PathCurve = Nothing
                    Finally
                        ' The Finally check treats an exception, an invalid id and an object that
                        ' is not a Curve the same way: each leaves PathCurve as Nothing and
                        ' produces the message.
                        If PathCurve Is Nothing Then
                            ISHAT_AcadFunctions.ISHAT_SendMessage("Pfadlinie kann nicht gefunden werden", True)
                            IsOK = False
                        End If
                    End Try
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Update nicht möglich, Werte aus selektiertem Basisblock nicht gültig", True)
                    IsOK = False
                End If
            End If

            ' Without a commit, disposing the transaction discards everything, including the slave
            ' erasures done above.
            If IsOK AndAlso TrAct IsNot Nothing Then TrAct.Commit()
        Catch ex As Exception
            ISHAT_AcadFunctions.ISHAT_SendMessage(ex.Message, True)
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

        ' The command prompt is reposted only after the transaction and the lock are released, on
        ' failure as well as success.
        AcadDoc.Editor.PostCommandPrompt()
    End Sub

    ''' <summary>
    ''' Creates 2D centre lines for the given base block or, when none is passed, for several
    ''' selected ones. Old results of these blocks are deleted, the current TIN surface and its plan
    ''' border are loaded, and the cutting edges and points are collected once. Then one line per
    ''' block is built on the centre line layer and the transaction is committed.
    ''' </summary>
    Friend Shared Sub createPolysByBlock(Optional BaseItem As myBaseBlockInfo = Nothing)
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True

        Try
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

            Dim BaseItems As List(Of myBaseBlockInfo) = Nothing
            If IsOK Then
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
            End If

            ' Previous results of these blocks are removed first so a rerun does not leave
            ' duplicates. The deletion happens in the same transaction, so a later failure
            ' restores them.
            If IsOK Then deleteBaseBlockResults2(AcadDoc, TrAct, BaseItems)

            Dim Surf As Autodesk.Civil.DatabaseServices.TinSurface = Nothing
            Dim SurfBorder As Curve = Nothing
            If IsOK Then
                Dim SurfName As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.surfaceNameCurrent
                If String.IsNullOrEmpty(SurfName) Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine aktuelles DGM eingestellt", True)
                    IsOK = False
                Else
                    Dim getSurf As Autodesk.Civil.DatabaseServices.Surface = ISHCT_CivilFunctions.ISHCT_getDgm(SurfName, False, TrAct)
                    ' Only a TIN surface is accepted; any other surface type ends the run with a
                    ' message.
                    If getSurf IsNot Nothing AndAlso TypeOf getSurf Is Autodesk.Civil.DatabaseServices.TinSurface Then
                        Surf = TryCast(getSurf, Autodesk.Civil.DatabaseServices.TinSurface)
                        ' ExtractBorder adds border entities to the drawing. Only the first one is
                        ' projected onto pPlaneXY and kept in memory as the clipping boundary. All
                        ' extracted entities are then erased again, and failures during that erase
                        ' are ignored.
                        Dim BorderIds As ObjectIdCollection = Surf.ExtractBorder(Autodesk.Civil.SurfaceExtractionSettingsType.Plan)
                        SurfBorder = CType(TrAct.GetObject(BorderIds(0), OpenMode.ForRead), Curve).GetOrthoProjectedCurve(pPlaneXY)
                        For Each BorderId As ObjectId In BorderIds
                            If BorderId.IsValid AndAlso Not BorderId.IsErased Then
                                Try
                                    TrAct.GetObject(BorderId, OpenMode.ForWrite).Erase()
                                Catch exErase As Exception
                                End Try
                            End If
                        Next
                    Else
                        ISHAT_AcadFunctions.ISHAT_SendMessage("Gelände konnte nicht gewählt werden.", True)
                        IsOK = False
                    End If
                End If
            End If

            Dim CuttingEdges2DForRollEnd As DBObjectCollection = Nothing
            Dim CuttingPoints2DForRollEnd As Point3dCollection = Nothing
            If IsOK Then
                ' Cutting edges and cutting points are gathered once and shared by every block in
                ' the loop below.
                CuttingEdges2DForRollEnd = findCuttingEdges2DForRollEnd(AcadDoc, TrAct)
                CuttingPoints2DForRollEnd = findCuttingPoints2DForRollEnd(AcadDoc, TrAct)
            End If

            If IsOK Then
                Dim LayerName As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.globalSettings.LayerCenterline2D
                ' The target layer is made or fetched once, and its id is applied to each created
                ' line.
                Dim DestLayer As LayerTableRecord = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, AcadDoc.Database, LayerName, OpenMode.ForRead, 7, -1, 0, "", True, True, 0)
                Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
                For Each Item As myBaseBlockInfo In BaseItems
                    ' Settings are fetched anew for each block and passed to the single-block
                    ' builder.
                    Dim globalSettings As myProjectGlobalInfo = myProjectGlobalInfo.getglobalSettings()
                    createPolysByBlock_Single(AcadDoc, TrAct, ModSp, Item, Surf, globalSettings, SurfBorder, CuttingPoints2DForRollEnd, CuttingEdges2DForRollEnd, DestLayer.ObjectId)
                Next
            End If

            If IsOK Then TrAct.Commit()

            ' This follow-up step runs only after the commit. The base block references are put
            ' into the pickfirst set, and createBahnenByBlock is called without a base block or
            ' line id.
            If IsOK AndAlso My.Settings.Matten_Workflow_02_CreateBahnFromPolyAuto Then
                Dim BlRefIds(BaseItems.Count - 1) As ObjectId
                For Idx As Integer = 0 To BaseItems.Count - 1
                    BlRefIds(Idx) = BaseItems(Idx).pBlRefID
                Next
                AcadDoc.Editor.SetImpliedSelection(BlRefIds)
                Dim NoBaseItem As myBaseBlockInfo = Nothing
                createBahnenByBlock(NoBaseItem, Nothing)
            End If

            Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        Catch ex As Exception
            ' After an error, Finally disposes the transaction without a commit, so nothing from
            ' this run stays in the drawing.
            MsgBox("Fehler bei Polylinienerstellung" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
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
    ''' Starts an edit of a base block's 2D centre line. It picks the first centre line that passes
    ''' within ToleranceDist of the block point PntZ0, selects it, and hooks ImpliedSelectionChanged
    ''' so later selection changes trigger a rebuild of the lanes. The transaction is only read and
    ''' is disposed without a commit.
    ''' </summary>
    Friend Shared Sub modifyPolysByBlock()
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True

        Try
            ' The flag covers the whole span in which the document is locked and is cleared again
            ' in Finally.
            pCenterLine2D_DocumentLocked = True
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

            Dim BaseItem As myBaseBlockInfo = Nothing
            If IsOK Then
                BaseItem = myBaseBlockInfo.selectSingleBaseBlock(AcadDoc, TrAct, True)
                If BaseItem Is Nothing Then
                    IsOK = False
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Kein Basisblock gewählt", True)
                End If
            End If

            Dim CenterLines As DBObjectCollection = Nothing
            If IsOK Then
                CenterLines = getCenterLines2D(AcadDoc, TrAct)
                If CenterLines Is Nothing OrElse CenterLines.Count = 0 Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Roll-Polylinien gefunden.", True)
                    IsOK = False
                End If
            End If

            Dim CenterLine As Curve = Nothing
            If IsOK Then
                For Each zCurve As Curve In CenterLines
                    ' The closest point is taken without extending the curve, so only a curve that
                    ' actually reaches the block point matches. The first match in collection
                    ' order wins.
                    If zCurve.GetClosestPointTo(BaseItem.PntZ0, False).DistanceTo(BaseItem.PntZ0) < ToleranceDist Then
                        CenterLine = zCurve
                        Exit For
                    End If
                Next
                If CenterLine Is Nothing Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Roll-Polylinien gefunden.", True)
                    IsOK = False
                End If
            End If

            ' The centre line becomes the pickfirst set, so its grips are available for editing.
            If IsOK Then AcadDoc.Editor.SetImpliedSelection(New ObjectId() {CenterLine.ObjectId})

            If IsOK Then
                ' Any earlier watch is detached before the shared fields are overwritten.
                If pCenterLine2D_EventHandlerActive Then CenterLine2D_EventHandlerRemove()
                pCenterLine2D_BaseItem = BaseItem
                pCenterLine2D_Document = AcadDoc
                pCenterLine2D_ObjectID = CenterLine.ObjectId
                ' From here on the watch outlives this method. It ends only in
                ' CenterLine2D_EventHandlerRemove.
                AddHandler pCenterLine2D_Document.ImpliedSelectionChanged, AddressOf CenterLine2D_EventHandler_SelectionChanged
            End If
        Catch ex As Exception
            MsgBox("Fehler bei Polylinienbearbeitung (Selektion dazu)" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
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
            pCenterLine2D_DocumentLocked = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every pickfirst change in the watched document. If the selection is exactly the
    ''' watched line, the lanes are rebuilt and the watch stays. For any other selection, including
    ''' an empty one, the lanes are rebuilt one last time if the line still exists, and then the
    ''' watch ends. Leaving the line therefore closes the edit with a final update.
    ''' </summary>
    Private Shared Sub CenterLine2D_EventHandler_SelectionChanged(sender As Object, e As EventArgs)
        If pCenterLine2D_Document IsNot Nothing Then
            Dim SelRes As PromptSelectionResult = pCenterLine2D_Document.Editor.SelectImplied()
            If SelRes IsNot Nothing AndAlso SelRes.Status = PromptStatus.OK AndAlso SelRes.Value IsNot Nothing AndAlso SelRes.Value.GetObjectIds.Length = 1 AndAlso SelRes.Value.GetObjectIds(0) = pCenterLine2D_ObjectID Then
                createBahnenByBlock(pCenterLine2D_BaseItem, pCenterLine2D_ObjectID)
            Else
                ' The existence check stops a rebuild from an erased line.
                If pCenterLine2D_ObjectID.IsValid AndAlso Not pCenterLine2D_ObjectID.IsErased Then createBahnenByBlock(pCenterLine2D_BaseItem, pCenterLine2D_ObjectID)
                ' After removal pCenterLine2D_Document is Nothing, so a late call does nothing.
                CenterLine2D_EventHandlerRemove()
            End If
        End If
    End Sub

    ''' <summary>
    ''' RemoveHandler needs pCenterLine2D_Document, so it must run before that field is cleared.
    ''' </summary>
    Private Shared Sub CenterLine2D_EventHandlerRemove()
        RemoveHandler pCenterLine2D_Document.ImpliedSelectionChanged, AddressOf CenterLine2D_EventHandler_SelectionChanged
        pCenterLine2D_BaseItem = Nothing
        pCenterLine2D_Document = Nothing
        pCenterLine2D_ObjectID = ObjectId.Null
        pCenterLine2D_EventHandlerActive = False
    End Sub

#Disable Warning IDE0060 ' Nicht verwendete Parameter entfernen
    ''' <summary>
    ''' Builds one block's centre line as chosen by the DirectionType prefix. A forward part and an
    ''' optional backward part are made, trimmed, extended and clipped, the backward part is joined
    ''' onto the forward one, and the layer is set. A new curve gets XData and goes to model space;
    ''' a curve taken from the drawing is changed in place.
    ''' </summary>
    Private Shared Sub createPolysByBlock_Single(ByRef AcadDoc As Document,
                                      ByRef TrAct As Transaction,
                                      ByRef ModSp As BlockTableRecord,
                                      ByRef BaseItem As myBaseBlockInfo,
                                      ByRef Surf As Autodesk.Civil.DatabaseServices.TinSurface,
                                      ByRef globalSettings As myProjectGlobalInfo,
                                      ByRef SurfBorder As Curve,
                                      ByRef CuttingPoints2DForRollEnd As Autodesk.AutoCAD.Geometry.Point3dCollection,
                                      ByRef CuttingEdges2DForRollEnd As DBObjectCollection,
                                      DestLayerID As ObjectId)
#Enable Warning IDE0060 ' Nicht verwendete Parameter entfernen

        Dim IsBackwards As Boolean = False
        Dim IsOnCenterline As Boolean = False
        Dim ExtendOnEndByLayer As Boolean = True
        Dim TrimCurve_On As Boolean = True
        Dim TrimCurveCuttingEdge_OnlyForEndAtBaseblock As Boolean = True
        ' A backward part is made only when MinLen2DBackwards is positive. The PL branch switches
        ' this off.
        Dim BackwardOption As Boolean = BaseItem.MinLen2DBackwards > 0

        Dim NewPolyline_Fwd As Curve = Nothing
        Dim NewPolyline_Bwd As Curve = Nothing

        ' A missing or empty DirectionType is handled as GE. Matching is by prefix, so any suffix
        ' is allowed.
        If String.IsNullOrEmpty(BaseItem.DirectionType) OrElse BaseItem.DirectionType.StartsWith("GE") Then
            ' ## GERADE ##
            IsBackwards = False
            NewPolyline_Fwd = createCenterline2D_GE(TrAct, BaseItem, Surf, True)
            If BackwardOption Then NewPolyline_Bwd = createCenterline2D_GE(TrAct, BaseItem, Surf, False)
        ElseIf BaseItem.DirectionType.StartsWith("KD") Then
            ' ## KONSTANTE DIFFERENZ ##
            IsBackwards = False
            NewPolyline_Fwd = createCenterline2D_KD(TrAct, BaseItem, ModSp, Surf, True)
            If BackwardOption Then
                NewPolyline_Bwd = createCenterline2D_KD(TrAct, BaseItem, ModSp, Surf, False)
                Debug.Print(NewPolyline_Bwd.GetDistanceAtParameter(NewPolyline_Bwd.EndParam).ToString)
            End If
        ElseIf BaseItem.DirectionType.StartsWith("RL") Then
            ' ## ROL-LINIE also Parameter getragen übernehmen ##
            IsBackwards = False
            ExtendOnEndByLayer = True
            TrimCurve_On = True
            Dim RLCurve As Curve = createCenterline2D_RL(AcadDoc, TrAct, BaseItem, globalSettings)
            If RLCurve IsNot Nothing Then
                ' The block point projected onto the roll line gives the parameter that decides
                ' how the line is split.
                Dim pPNt As Point3d = RLCurve.GetClosestPointTo(BaseItem.PntZ0, False)
                Dim pPar As Double = RLCurve.GetParameterAtPoint(pPNt)
                ' Exact parameter 0 means the block sits at the start: the whole line runs forward
                ' and there is no backward part.
                If pPar = 0 Then ' Block liegt am Anfang der Rollinie --> nur Fahrtweg hinten
                    NewPolyline_Fwd = RLCurve
                    NewPolyline_Bwd = Nothing
                ElseIf pPar >= RLCurve.EndParam Then ' Block liegt am Ende der Rollinie --> PatchError
                    MsgBox("Block sitzt am Ende einer Kante, nicht zulässig mit Parameter 'RL'", MsgBoxStyle.ApplicationModal)
                    NewPolyline_Fwd = Nothing
                    NewPolyline_Bwd = Nothing
                Else ' Block liegt auf der Rollinie --> ForeAft
                    ' Splitting at pPar gives piece 0 from the start up to the block and piece 1
                    ' from the block to the end. Piece 1 is therefore forward and piece 0
                    ' backward.
                    Dim Coll As DBObjectCollection = RLCurve.GetSplitCurves(New DoubleCollection({pPar}))
                    NewPolyline_Fwd = Coll.Item(1)
                    NewPolyline_Bwd = Coll.Item(0)
                    Debug.Print("")
                End If
                If NewPolyline_Fwd IsNot Nothing Then
                    extendCurveOnEndToMaxlen(NewPolyline_Fwd, BaseItem.MaxLen3DForward)
                End If
                If NewPolyline_Bwd IsNot Nothing Then
                    ' The backward piece ends at the block. Reversing it makes it start there, so
                    ' extending its end grows it away from the block. A piece running A to B, with
                    ' B at the block, runs B to A and is lengthened beyond A.
                    NewPolyline_Bwd.ReverseCurve()
                    extendCurveOnEndToMaxlen(NewPolyline_Bwd, BaseItem.MaxLen3DBackwards)
                End If
            End If
        ElseIf BaseItem.DirectionType.StartsWith("PL") Then
            ' ## Polylinie unter Block ## (nur 3DFace, nicht als XData Eigenschaft)
            IsBackwards = True
            ExtendOnEndByLayer = False
            BackwardOption = False
            TrimCurve_On = False
            ' PL uses an existing curve from any layer at the block point. It is opened for write,
            ' so the steps below change that drawing curve itself, and IsOnCenterline prevents it
            ' from being appended again.
            Dim getCurve As Curve = findCurveAtPoint(AcadDoc, TrAct, "*", BaseItem.pPnt3D)
            If getCurve IsNot Nothing Then
                IsOnCenterline = True
                If Not getCurve.IsWriteEnabled Then getCurve.UpgradeOpen()
                NewPolyline_Fwd = getCurve
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Polylinie unter Basisblock gefunden.", True)
            End If
        Else
            ' ## Fehler
            ISHAT_AcadFunctions.ISHAT_SendMessage("Ausbreitungstyp '" & BaseItem.DirectionType & "' nicht unterstützt.", True)
        End If

        ' No forward curve means nothing is built. This happens for an unsupported type, no curve
        ' under the block in PL, a block at the end of the roll line, or no roll line found.
        If NewPolyline_Fwd Is Nothing Then Exit Sub

        'TrimSetting
        'https://knowledge.autodesk.com/support/civil3d/learn-explore/caas/CloudHelp/cloudhelp/2018/ENU/Civil3D/files/GUID-E9A3CEA0-333D-4A91-9D80-80ECE8D19726-htm.html
        Dim Layer As String = "" 'da immer aktueller Layer
        ' The steps run in this order: trim at the cutting edges with the minimum length and
        ' offsets, extend at the end by layer, cut at this block's cutting points, and clip to the
        ' surface border. The backward pass swaps OffSetL and OffSetR because its direction is
        ' reversed.
        If TrimCurve_On Then trimCurve(NewPolyline_Fwd, CuttingEdges2DForRollEnd, BaseItem.MinLen2DForward, BaseItem.OffSetR, BaseItem.OffSetL, Layer)
        If ExtendOnEndByLayer Then extendCurveOnEndByLayer(NewPolyline_Fwd, Surf, Layer)
        trimCurve(NewPolyline_Fwd, BaseItem, CuttingPoints2DForRollEnd)
        trimCurve(NewPolyline_Fwd, SurfBorder)
        If NewPolyline_Bwd IsNot Nothing Then
            Layer = ""
            If TrimCurve_On Then trimCurve(NewPolyline_Bwd, CuttingEdges2DForRollEnd, BaseItem.MinLen2DBackwards, BaseItem.OffSetL, BaseItem.OffSetR, Layer)
            If ExtendOnEndByLayer Then extendCurveOnEndByLayer(NewPolyline_Bwd, Surf, Layer)
            trimCurve(NewPolyline_Bwd, BaseItem, CuttingPoints2DForRollEnd)
            trimCurve(NewPolyline_Bwd, SurfBorder)
            If NewPolyline_Bwd IsNot Nothing Then
                ' Only a backward part with a positive length is joined, and it is joined onto the
                ' forward curve so the result is one curve.
                If NewPolyline_Bwd.GetDistanceAtParameter(NewPolyline_Bwd.EndParam) > 0 Then
                    NewPolyline_Fwd.JoinEntity(NewPolyline_Bwd)
                End If
            End If
        End If
        If DestLayerID.IsValid AndAlso Not DestLayerID.IsErased Then
            NewPolyline_Fwd.LayerId = DestLayerID
        End If

        If NewPolyline_Fwd IsNot Nothing AndAlso Not IsOnCenterline Then
            ' A curve already in the transaction came from the drawing and is left in place. Only
            ' new in-memory curves get the XData link to pBlRefID and are added to model space.
            ' AddNewlyCreatedDBObject puts them under the transaction.
            If Not TrAct.GetAllObjects.Contains(NewPolyline_Fwd) Then
                myBaseBlockInfo.addEEDSettingsBasic(AcadDoc.Database, TrAct)
                myBaseBlockInfo.addEEDSettingsToResPoly(TrAct, BaseItem.pBlRefID, NewPolyline_Fwd)
                ModSp.AppendEntity(NewPolyline_Fwd)
                TrAct.AddNewlyCreatedDBObject(NewPolyline_Fwd, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a straight centre line. Forward uses pRotation and MaxLen3DForward. Backward adds π
    ''' and uses MaxLen3DBackwards, so 0.5 rad becomes about 3.6416 rad, the opposite heading. The
    ''' 3D points from createCenterline3D_GE are reduced to a 2D curve within the tolerances. A
    ''' passed ExistingCurve is returned instead, opened for write.
    ''' </summary>
    Private Shared Function createCenterline2D_GE(ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo, ByRef Surf As Autodesk.Civil.DatabaseServices.TinSurface, Forward As Boolean, Optional ExistingCurve As Curve = Nothing) As Curve
        Dim ReturnValue As Curve = Nothing

        If ExistingCurve Is Nothing Then
            Dim PRotation As Double = BaseItem.pRotation
            Dim PLen As Double = BaseItem.MaxLen3DForward
            If Not Forward Then
                PRotation += Math.PI
                PLen = BaseItem.MaxLen3DBackwards
            End If
            Dim Centerline3DGE As Autodesk.AutoCAD.Geometry.Point3dCollection = createCenterline3D_GE(BaseItem.pPnt3D, PRotation, PLen, Surf)
            ReturnValue = getProjectedCurveOptimized(Centerline3DGE, ToleranceDist, ToleranceAngle)
        Else
            ReturnValue = ExistingCurve
            If Not ReturnValue.IsWriteEnabled Then
                ReturnValue.UpgradeOpen()
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same pattern as createCenterline2D_GE, but the 3D points come from createCenterline3D_KD.
    ''' Backward again adds π and uses MaxLen3DBackwards.
    ''' </summary>
    Private Shared Function createCenterline2D_KD(ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo, ByRef ModSP As BlockTableRecord, ByRef Surf As Autodesk.Civil.DatabaseServices.TinSurface, Forward As Boolean, Optional ExistingCurve As Curve = Nothing) As Curve
        Dim ReturnValue As Curve = Nothing

        If ExistingCurve Is Nothing Then
            Dim PRotation As Double = BaseItem.pRotation
            Dim PLen As Double = BaseItem.MaxLen3DForward
            If Not Forward Then
                PRotation += Math.PI
                PLen = BaseItem.MaxLen3DBackwards
            End If
            Dim Centerline3D As Autodesk.AutoCAD.Geometry.Point3dCollection = createCenterline3D_KD(BaseItem.pPnt3D, PRotation, PLen, Surf)

            ReturnValue = getProjectedCurveOptimized(Centerline3D, ToleranceDist, ToleranceAngle)
        Else
            ReturnValue = ExistingCurve
            If Not ReturnValue.IsWriteEnabled Then
                ReturnValue.UpgradeOpen()
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Finds the roll line through the block point. It goes through block references whose name
    ''' starts with the configured prefix and skips the base block's own result. Inside each
    ''' definition it checks curves on the material's right or left border layer. The first one
    ''' whose world-placed 2D projection passes within ToleranceDist of PntZ0 is rebuilt as a 2D
    ''' curve. Nothing is returned if no curve matches.
    ''' </summary>
    Private Shared Function createCenterline2D_RL(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo, ByRef globalSettings As myProjectGlobalInfo) As Curve
        Dim ReturnValue As Curve = Nothing

        ' ## RollinienBereich um Block suchen mit Namen "*TORTERIO_ROLLBANDPLATTE*
        Dim blRefs As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectBlRefs(AcadDoc.Editor, My.Settings.Matten_DestBlockNamePrefix & "*", "*", True, False, "")
        If blRefs IsNot Nothing AndAlso blRefs.Count > 0 Then

            ' ## Roll-Band-Platte Layer laden
            Dim layBlock3DR As ObjectId = globalSettings.getLayerID_BorderPoly3DR(AcadDoc.Database, TrAct, BaseItem.Material)
            Dim layBlock3DL As ObjectId = globalSettings.getLayerID_BorderPoly3DL(AcadDoc.Database, TrAct, BaseItem.Material)
            For Each blRefId As ObjectId In blRefs.GetObjectIds
                If blRefId.IsValid AndAlso Not blRefId.IsErased Then
                    Dim getBlRef As BlockReference = TrAct.GetObject(blRefId, OpenMode.ForRead)

                    ' ## keinen gleichen Basisblock verwenden
                    If ("_" & getBlRef.Name & "_").Contains("_" & Hex(BaseItem.pBlRefID.Handle.Value) & "_") Then Continue For

                    ' ## alle RollLinien in Rollband-Block suchen
                    Dim RollBtr As BlockTableRecord = TrAct.GetObject(getBlRef.BlockTableRecord, OpenMode.ForRead)
                    For Each zRId As ObjectId In RollBtr
                        ' The DXF name filter keeps names such as LINE or LWPOLYLINE. Entries that
                        ' are not Curve objects are then dropped by TryCast.
                        If zRId.IsValid AndAlso Not zRId.IsErased AndAlso zRId.ObjectClass.DxfName Like "*LINE*" Then
                            Dim zCurve As Curve = TryCast(TrAct.GetObject(zRId, OpenMode.ForRead), Curve) 'as with Line, Arc or Polyline
                            If zCurve IsNot Nothing Then
                                If zCurve.LayerId = layBlock3DR OrElse zCurve.LayerId = layBlock3DL Then
                                    ' The border lies in the definition's coordinates; compared and used where the reference puts it.
                                    Dim zCurveWorld As Curve = CType(zCurve.Clone(), Curve)
                                    zCurveWorld.TransformBy(getBlRef.BlockTransform)
                                    ' The closest point is taken on the XY projection, so the
                                    ' elevation of the border does not affect the match.
                                    Dim pNtOnCenterline As Point3d = zCurveWorld.GetOrthoProjectedCurve(pPlaneXY).GetClosestPointTo(BaseItem.PntZ0, False)
                                    If pNtOnCenterline.DistanceTo(BaseItem.PntZ0) <= ToleranceDist Then
                                        Dim zCurveCoord As New Point3dCollection
                                        ' The result is rebuilt from the stretch points of the
                                        ' world copy. The definition's curve is left unchanged.
                                        zCurveWorld.GetStretchPoints(zCurveCoord)
                                        ReturnValue = getProjectedCurveOptimized(zCurveCoord, ToleranceDist, ToleranceAngle)
                                    End If
                                End If
                            End If
                        End If
                        ' The first match ends the search in this definition.
                        If ReturnValue IsNot Nothing Then Exit For
                    Next
                End If
                ' The first match also ends the search over the remaining block references.
                If ReturnValue IsNot Nothing Then Exit For
            Next

        End If

        Return ReturnValue
    End Function


End Class
