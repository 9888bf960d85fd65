Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Places one base block: at InsPnt (WCS x, y, z), or at a point the user shows when InsPnt is
    ''' Nothing, turned towards a second point the user shows. The block gets BaseItem's values as
    ''' attributes and, while its ROLL_ID is blank, the next roll ID; it lies on the start-block
    ''' layer.
    ''' </summary>
    Friend Shared Sub InsertBaseBlockManually(ByRef BaseItem As myBaseBlockInfo, ByVal InsPnt As Double())
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True
        Dim NewBlRefId As ObjectId = ObjectId.Null

        Dim InsPoint As Point3d = Point3d.Origin
        If InsPnt Is Nothing Then
            IsOK = ISHAT_AcadFunctions.ISHAT_getPoint(AcadDoc, "Einfügepunkt Basisblock zeigen: ", InsPoint)
        Else
            InsPoint = New Point3d(InsPnt(0), InsPnt(1), InsPnt(2))
        End If

        ' The rotation is the plan angle from the insertion point to the direction point.
        Dim Rot As Double = 0.0
        If IsOK Then
            Dim DirOpts As New PromptPointOptions("Richtung Basisblock zeigen: ")
            DirOpts.UseBasePoint = True
            DirOpts.BasePoint = InsPoint
            Dim DirRes As PromptPointResult = AcadDoc.Editor.GetPoint(DirOpts)
            If DirRes IsNot Nothing AndAlso DirRes.Status = PromptStatus.OK Then
                Dim DirVec As Vector3d = InsPoint.GetVectorTo(DirRes.Value)
                Rot = New Vector2d(DirVec.X, DirVec.Y).Angle
            Else
                IsOK = False
            End If
        End If

        If Not IsOK Then ISHAT_AcadFunctions.ISHAT_SendMessage("Kein (gültiger) Punkt gezeigt, kein Basisblock eingefügt.", True)

        If IsOK Then
            Try
                DocLock = AcadDoc.LockDocument()
                TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

                Dim globalSettings As myProjectGlobalInfo = myProjectGlobalInfo.getglobalSettings()
                Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
                NewBlRefId = ISHAT_AcadFunctions.ISHAT_insertBlock(ModSp, TrAct, My.Settings.Matten_BaseBlockProps_Blockname, InsPoint, Rot, New Scale3d(globalSettings.Matten_BaseBlockProps_BlockScale))
                Dim BlRef As BlockReference = TrAct.GetObject(NewBlRefId, OpenMode.ForWrite)
                BlRef.LayerId = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, AcadDoc.Database, globalSettings.BaseBlockProps_BlockLayer, OpenMode.ForRead).ObjectId

                ' This constructor copies BaseItem's values and writes them as attributes.
                Dim NewItem As New myBaseBlockInfo(TrAct, BlRef, BaseItem)

                TrAct.Commit()
            Catch ex As Exception
                MsgBox("Fehler beim Einfügen des Basisblocks" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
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
        End If

        ' As with Workflow_02 in createPolysByBlock: the new block becomes the pickfirst selection.
        If IsOK AndAlso My.Settings.Matten_Workflow_01_CreatePolyFromBlockAuto Then
            AcadDoc.Editor.SetImpliedSelection(New ObjectId() {NewBlRefId})
            createPolysByBlock(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies of a master base block the user picks: along a path curve the user picks (turned
    ''' with the curve's tangent when Tangential), or a number of them to the right and to the left
    ''' of the master (AlongPath False).
    ''' </summary>
    Friend Shared Sub createAutoBaseBlocks(ByVal AlongPath As Boolean, ByVal Tangential As Boolean)
        Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim IsOK As Boolean = True

        Try
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

            Dim BaseItem As myBaseBlockInfo = myBaseBlockInfo.selectSingleBaseBlock(AcadDoc, TrAct, False)
            If BaseItem Is Nothing Then
                ISHAT_AcadFunctions.ISHAT_SendMessage("Kein Basisblock gewählt", True)
                IsOK = False
            End If

            Dim SurfName As String = Nothing
            If IsOK Then
                SurfName = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.surfaceNameCurrent
                If String.IsNullOrEmpty(SurfName) Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Kein DGM aktuell eingestellt", True)
                    IsOK = False
                End If
            End If

            If IsOK AndAlso AlongPath Then
                Dim PathId As ObjectId = ISHAT_AcadFunctions.ISHAT_selectCurveSingle(AcadDoc.Editor, "Pfadlinie wählen: ")
                If PathId.IsNull Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Pfadlinie gewählt", True)
                    IsOK = False
                Else
                    Dim PathCurve As Curve = TrAct.GetObject(PathId, OpenMode.ForRead)
                    BaseBlockDistributeAlongPath(TrAct, PathCurve, BaseItem, SurfName, Tangential)
                End If

            ElseIf IsOK Then
                Dim CountOpts As New PromptIntegerOptions("Anzahl Basisblöcke rechts: ")
                CountOpts.AllowNegative = False
                CountOpts.UseDefaultValue = True
                CountOpts.DefaultValue = My.Settings.Matten_BaseBlockProps_NumberToTheRight
                Dim CountRRes As PromptIntegerResult = AcadDoc.Editor.GetInteger(CountOpts)
                IsOK = CountRRes.Status = PromptStatus.OK

                Dim CountLRes As PromptIntegerResult = Nothing
                If IsOK Then
                    CountOpts = New PromptIntegerOptions("Anzahl Basisblöcke links: ")
                    CountOpts.AllowNegative = False
                    CountOpts.UseDefaultValue = True
                    CountOpts.DefaultValue = My.Settings.Matten_BaseBlockProps_NumberToTheLeft
                    CountLRes = AcadDoc.Editor.GetInteger(CountOpts)
                    IsOK = CountLRes.Status = PromptStatus.OK
                End If

                If IsOK Then BaseBlockDistributeParallel(TrAct, CountRRes.Value, CountLRes.Value, BaseItem, SurfName)
            End If

            If IsOK Then TrAct.Commit()

        Catch ex As Exception
            MsgBox("Fehler beim Verteilen der Basisblöcke" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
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
    ''' CountR copies to the right of the master's direction and CountL to its left, one step
    ''' (mat width less overlap) apart, all turned like the master. Runs in the caller's
    ''' transaction.
    ''' </summary>
    Private Shared Sub BaseBlockDistributeParallel(ByRef TrAct As Transaction, ByVal CountR As Integer, ByVal CountL As Integer, ByRef BaseItem As myBaseBlockInfo, ByVal SurfName As String)
        Dim MasterBlRef As BlockReference = TrAct.GetObject(BaseItem.pBlRefID, OpenMode.ForRead)
        Dim Surf As Autodesk.Civil.DatabaseServices.TinSurface = getBaseBlockSurface(TrAct, SurfName)
        Dim StepDist As Double = getBaseBlockStep()
        Dim NoPath As Curve = Nothing

        myBaseBlockInfo.addEEDSettingsBasic(MasterBlRef.Database, TrAct)

        ' Right of the block direction is that direction turned by -90°.
        Dim DirRight As New Vector3d(Math.Sin(MasterBlRef.Rotation), -Math.Cos(MasterBlRef.Rotation), 0.0)

        For Idx As Integer = 1 To CountR
            BaseBlockInsertSlave(TrAct, MasterBlRef, NoPath, Surf, MasterBlRef.Position + DirRight * (Idx * StepDist), MasterBlRef.Rotation, CountR, CountL, False)
        Next
        For Idx As Integer = 1 To CountL
            BaseBlockInsertSlave(TrAct, MasterBlRef, NoPath, Surf, MasterBlRef.Position + DirRight * (-Idx * StepDist), MasterBlRef.Rotation, CountR, CountL, False)
        Next
    End Sub

    ''' <summary>
    ''' Copies on the path curve, one step (mat width less overlap) apart along it, both ways from
    ''' the curve point nearest to the master in plan (the master's own place is left out), in
    ''' curve order. Turned like the master, or with Tangential by the change of the curve's
    ''' direction from the master's place. Runs in the caller's transaction.
    ''' </summary>
    Private Shared Sub BaseBlockDistributeAlongPath(ByRef TrAct As Transaction, ByRef PathCurve As Curve, ByRef BaseItem As myBaseBlockInfo, ByVal SurfName As String, ByVal Tangential As Boolean)
        Dim MasterBlRef As BlockReference = TrAct.GetObject(BaseItem.pBlRefID, OpenMode.ForRead)
        Dim Surf As Autodesk.Civil.DatabaseServices.TinSurface = getBaseBlockSurface(TrAct, SurfName)
        Dim StepDist As Double = getBaseBlockStep()

        myBaseBlockInfo.addEEDSettingsBasic(MasterBlRef.Database, TrAct)

        Dim PathLen As Double = PathCurve.GetDistanceAtParameter(PathCurve.EndParam)
        Dim MasterDist As Double = PathCurve.GetDistAtPoint(PathCurve.GetClosestPointTo(MasterBlRef.Position, Vector3d.ZAxis, False))
        Dim MasterTangentAng As Double = getPathTangentAngle(PathCurve, MasterDist)

        Dim Dists As New List(Of Double)
        For Idx As Integer = CInt(Math.Floor((MasterDist + ToleranceDist) / StepDist)) To 1 Step -1
            Dists.Add(Math.Max(MasterDist - Idx * StepDist, 0.0))
        Next
        For Idx As Integer = 1 To CInt(Math.Floor((PathLen - MasterDist + ToleranceDist) / StepDist))
            Dists.Add(Math.Min(MasterDist + Idx * StepDist, PathLen))
        Next

        For Each Dist As Double In Dists
            Dim Rot As Double = MasterBlRef.Rotation
            If Tangential Then
                Rot = (Rot + getPathTangentAngle(PathCurve, Dist) - MasterTangentAng) Mod (2 * Math.PI)
                If Rot < 0 Then Rot += 2 * Math.PI
            End If
            BaseBlockInsertSlave(TrAct, MasterBlRef, PathCurve, Surf, PathCurve.GetPointAtDist(Dist), Rot, 0, 0, Tangential)
        Next
    End Sub

    ''' <summary>
    ''' One copy of the master at Pnt lifted to the surface (off the surface it keeps its height),
    ''' with the master's attribute values, a new roll ID and the BASEBLOCK XData that lets
    ''' UpdateSlaveBlocks distribute the copies again.
    ''' </summary>
    Private Shared Sub BaseBlockInsertSlave(ByRef TrAct As Transaction, ByRef MasterBlRef As BlockReference, ByRef PathCurve As Curve, ByRef Surf As Autodesk.Civil.DatabaseServices.TinSurface,
                                            ByVal Pnt As Point3d, ByVal Rot As Double, ByVal CountR As Integer, ByVal CountL As Integer, ByVal Tangential As Boolean)
        Dim Db As Database = MasterBlRef.Database
        Dim globalSettings As myProjectGlobalInfo = myProjectGlobalInfo.getglobalSettings()

        Try
            Pnt = New Point3d(Pnt.X, Pnt.Y, Surf.FindElevationAtXY(Pnt.X, Pnt.Y))
        Catch ex As Exception
        End Try

        Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(Db, TrAct, OpenMode.ForWrite)
        Dim SlaveId As ObjectId = ISHAT_AcadFunctions.ISHAT_insertBlock(ModSp, TrAct, My.Settings.Matten_BaseBlockProps_Blockname, Pnt, Rot, New Scale3d(globalSettings.Matten_BaseBlockProps_BlockScale2))
        Dim SlaveBlRef As BlockReference = TrAct.GetObject(SlaveId, OpenMode.ForWrite)
        SlaveBlRef.LayerId = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, Db, globalSettings.BaseBlockProps_BlockLayer, OpenMode.ForRead).ObjectId

        myBaseBlockInfo.BaseBlockCopyAttributes(TrAct, MasterBlRef, SlaveBlRef, True)
        myBaseBlockInfo.addEEDSettingsToSlaveBlock(TrAct, MasterBlRef, PathCurve, SlaveBlRef, CountR, CountL, My.Settings.Matten_BaseBlockProps_MattenUeberlappung, Tangential)
    End Sub

    ''' <summary>
    ''' The TIN surface the copies are lifted to; throws when there is none of that name.
    ''' </summary>
    Private Shared Function getBaseBlockSurface(ByRef TrAct As Transaction, ByVal SurfName As String) As Autodesk.Civil.DatabaseServices.TinSurface
        Dim Surf As Autodesk.Civil.DatabaseServices.TinSurface = TryCast(ISHCT_CivilFunctions.ISHCT_getDgm(SurfName, False, TrAct), Autodesk.Civil.DatabaseServices.TinSurface)
        If Surf Is Nothing Then Throw New Exception("Gelände '" & SurfName & "' konnte nicht gewählt werden.")
        Return Surf
    End Function

    ''' <summary>
    ''' Distance between neighbouring copies: mat width less overlap (settings); must be > 0.
    ''' </summary>
    Private Shared Function getBaseBlockStep() As Double
        Dim StepDist As Double = My.Settings.Matten_BaseBlockProps_Mattenbreite - My.Settings.Matten_BaseBlockProps_MattenUeberlappung
        If StepDist <= 0.0 Then Throw New Exception("Mattenbreite abzüglich Überlappung muss > 0.00 sein")
        Return StepDist
    End Function

    ''' <summary>
    ''' Plan angle of the curve's direction at a distance along it, in [0, 2π).
    ''' </summary>
    Private Shared Function getPathTangentAngle(ByRef PathCurve As Curve, ByVal Dist As Double) As Double
        Dim Deriv As Vector3d = PathCurve.GetFirstDerivative(PathCurve.GetParameterAtDistance(Dist))
        Return New Vector2d(Deriv.X, Deriv.Y).Angle
    End Function

    Partial Friend Class myBaseBlockInfo

        ''' <summary>
        ''' in ResultBlock aufzeichnen, welchem BaseBlock er zugeordnet wurde (as
        ''' addEEDSettingsToResPoly does, under the result-block application name)
        ''' </summary>
        Friend Shared Sub addEEDSettingsToResBlock(ByRef TrAct As Transaction, ByVal BaseBlockRefID As ObjectId, ByRef ResultBlock As BlockReference)

            Dim resBuffer As ResultBuffer
            resBuffer = New ResultBuffer(
                New TypedValue(1001, CivilMatten_EEDAppName_ResBlock),             ' Appname
                New TypedValue(1005, BaseBlockRefID.Handle.ToString())        ' Handle vom Basisblock sichern
                )

            If Not ResultBlock.IsWriteEnabled Then
                ResultBlock.UpgradeOpen()
            End If
            ResultBlock.XData = resBuffer

        End Sub

        ''' <summary>
        ''' Reads the values addEEDSettingsToSlaveBlock wrote (app name, master handle, count right,
        ''' count left, overlap, path handle, tangential flag). A path handle "0" comes back as
        ''' Nothing; XData written before the tangential flag existed gives False for it. Returns
        ''' False when the XData is too short to hold the path handle.
        ''' </summary>
        Friend Shared Function getEEDSettingsFromSlaveBlock(ByVal XData As TypedValue(), ByRef CountR As Integer, ByRef CountL As Integer, ByRef PathHandle As String, ByRef Tangential As Boolean) As Boolean
            If XData Is Nothing OrElse XData.Length < 6 Then Return False

            CountR = CInt(XData(2).Value)
            CountL = CInt(XData(3).Value)
            PathHandle = XData(5).Value.ToString()
            If PathHandle = "0" Then PathHandle = Nothing
            Tangential = XData.Length > 6 AndAlso CInt(XData(6).Value) = 1

            Return True
        End Function
    End Class
End Class
