' Interactive AutoCAD and Civil 3D routines that lay out roll axes over TIN surfaces.
' ISHCT_SetBlock has the user pick pairs of edges. For each pair it places a DIR marker block
' between them and a stop line across their far ends. ISHCT_MattenAchse takes one picked DIR block
' or all of them, plus the TIN surfaces and the curves on the blocks' end layers, and runs
' drawAlignment for each surface-block pair in a nested transaction. drawAlignment builds a 3D
' centre polyline from the block position, trims it at an end-layer curve, draws an offset outline
' and hatch, and writes lengths into the block attributes; every plan conversion goes through the
' shared world-XY plane pPlane.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Has only shared members; pPlane is the one piece of state they all share.
''' </summary>
Public Class ISHCT_Matten

    ''' <summary>
    ''' Length of the ray built in getTriangleIntersectionPoint. The ray is turned into an unbounded
    ''' Line2d, so this value only fixes the ray's direction.
    ''' </summary>
    Private Const RayMaxLength As Double = 10000
    ''' <summary>
    ''' A crossing closer than this to the ray origin is ignored, so the edge a point already lies
    ''' on is not taken as its exit.
    ''' </summary>
    Private Const TolDist As Double = 0.00001
    ''' <summary>
    ''' Radians allowed between the ray direction and the direction to a hit. A hit behind the
    ''' origin differs by about π and is rejected.
    ''' </summary>
    Private Const TolAngle As Double = 0.000001
    ''' <summary>
    ''' Default widths on each side of the centre line, used when a block has no OFFSET1 or OFFSET2
    ''' attribute.
    ''' </summary>
    Private Const OffSetDist1 As Double = 2
    Private Const OffSetDist2 As Double = 2

    Private Const ResultLayerPrefix_HelpLine = "_X"
    Private Const ResultLayerColor_HelpLine As Short = 40
    ''' <summary>
    ''' Result layers are the block's layer name plus a suffix. For example, a block on layer ROLL
    ''' gets its centre line on ROLL_C, its outline on ROLL_CO and its hatch on ROLL_CH, each with
    ''' the colour index and lineweight given here.
    ''' </summary>
    Private Const ResultLayerPrefix_CenterLine = "_C"
    Private Const ResultLayerColor_CenterLine As Short = 160
    Private Const ResultLayerLWeight_CenterLine As Double = 50
    Private Const ResultLayerPrefix_OffsetLine = "_CO"
    Private Const ResultLayerColor_OffsetLine As Short = 190
    Private Const ResultLayerLWeight_OffsetLine As Double = 35
    Private Const ResultLayerPrefix_Hatch = "_CH"
    Private Const ResultLayerColor_Hatch As Short = 151
    ''' <summary>
    ''' Passed as the last argument of ISHAT_createLayer for the hatch layer only.
    ''' </summary>
    Private Const ResultLayerTransp_Hatch As Short = 25

    ''' <summary>
    ''' Maximum centre-line length used when the block's MAXLEN attribute is missing or not
    ''' positive.
    ''' </summary>
    Private Shared RollMaxLen As Double = 100
    ''' <summary>
    ''' Attribute tags below are compared case-insensitively in drawAlignment.
    ''' </summary>
    Friend Shared RollMaxLenAtt As String = "MAXLEN"
    Private Shared RollMaxLayer As String = ""
    Friend Shared RollMaxLayerAtt As String = "MAXENDLAYER"
    Friend Shared RollTypeAtt As String = "TYPE"

    ''' <summary>
    ''' drawAlignment writes RESULT_LENC, RESULT_LENLL and RESULT_LENLR.
    ''' </summary>
    Friend Shared RollResAtt_LENC As String = "RESULT_LENC"
    Friend Shared RollResAtt_LENLSL As String = "RESULT_LENLSL"
    Friend Shared RollResAtt_LENLSS As String = "RESULT_LENLSS"
    Friend Shared RollResAtt_LENLL As String = "RESULT_LENLL"
    Friend Shared RollResAtt_LENLR As String = "RESULT_LENLR"
    Friend Shared RollResValues_LenFormat As String = "0.0000"
    Friend Shared Offset1Att As String = "OFFSET1"
    Friend Shared Offset2Att As String = "OFFSET2"

    ''' <summary>
    ''' A default Plane is the world XY plane through the origin. Convert2d(pPlane) therefore drops
    ''' Z, and GetOrthoProjectedCurve(pPlane) flattens a curve to plan.
    ''' </summary>
    Private Shared pPlane As New Plane

    ''' <summary>
    ''' Places DIR markers in a pick loop. Returns an empty string on success or the error text; the
    ''' markers from all rounds are committed together when the user cancels a pick.
    ''' </summary>
    Public Shared Function ISHCT_SetBlock() As String

        Dim msg As String = ""
        ' Every marker is inserted at a uniform scale of 0.2.
        Dim BlScale As New Geometry.Scale3d(0.2, 0.2, 0.2)
        ' This local shadows the shared pPlane; both are the default world-XY plane.
        Dim pPlane As New Plane

        Dim tmpDoc As Document = Nothing
        Dim tmpLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try

            ' The lock and transaction are released in Finally, the transaction first, so the
            ' document is never unlocked while it is still open.
            tmpDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            tmpLock = tmpDoc.LockDocument
            TrAct = tmpDoc.TransactionManager.StartTransaction

            'ausgangswerte sammeln
            '**********************************************************
            'Layer, Materialien erfassen oder Erstellen

            Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(tmpDoc.Database, TrAct, OpenMode.ForWrite)

            ' A Nothing result means the layer could not be obtained. The checks below then abort
            ' before any pick.
            Dim TargetLayer_VerlBl As LayerTableRecord = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, tmpDoc.Database, "_TORTERIO_01_VerlegeBlock", OpenMode.ForRead, 7, -1, 0, "", True, True, 0)
            Dim TargetLayer_VerlBlId As ObjectId = If(TargetLayer_VerlBl IsNot Nothing, TargetLayer_VerlBl.ObjectId, ObjectId.Null)
            Dim TargetLayer_StopRol As LayerTableRecord = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, tmpDoc.Database, "_TORTERIO_02_StopRoll", OpenMode.ForRead, 7, -1, 0, "", True, True, 0)
            Dim TargetLayer_StopRolId As ObjectId = If(TargetLayer_StopRol IsNot Nothing, TargetLayer_StopRol.ObjectId, ObjectId.Null)

            ' Markers are inserted from this definition, so the command needs a block named DIR in
            ' the drawing.
            Dim DirBlDef As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getBlockDef(TrAct, tmpDoc.Database, "DIR")

            ' Each check runs only if the previous one passed, so only the first failure is
            ' reported, and a failure also keeps the While loop from starting.
            Dim bContinue As Boolean = True

            If bContinue Then
                If DirBlDef Is Nothing Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Block DIR nicht definiert, Funktion abgebrochen.", True)
                    bContinue = False
                End If
            End If

            If bContinue Then
                If TargetLayer_VerlBl Is Nothing Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Layer _TORTERIO_01_VerlegeBlock nicht erstellbar, Funktion abgebrochen.", True)
                    bContinue = False
                End If
            End If

            If bContinue Then
                If TargetLayer_StopRol Is Nothing Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Block _TORTERIO_02_StopRoll nicht erstellbar, Funktion abgebrochen.", True)
                    bContinue = False
                End If
            End If

            ' The loop repeats until a pick is cancelled. All markers placed so far are committed
            ' together after the loop. An exception disposes the transaction uncommitted, so none
            ' are kept.
            While bContinue

                'abfragen zweier Kanten nacheinander
                Dim RefLinePromp As New PromptEntityOptions("Kante 1 wählen: ")
                ' Both picks reuse this prompt, so the second one also shows the "Kante 1" text.
                RefLinePromp.SetRejectMessage("Kein gültiger Elementtyp (keine Line/Polylinie)")
                ' With exactMatch False, any Curve subtype is accepted, such as Line, Polyline or
                ' Arc.
                RefLinePromp.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Curve), False)
                Dim RefLineObj As Curve = Nothing
                ' Only the first pick position is kept; it decides the orientation of both edges
                ' below.
                Dim RefLineObjPickPos As Geometry.Point2d = New Geometry.Point2d()

                If bContinue Then
                    Dim RefLineSel As PromptEntityResult = tmpDoc.Editor.GetEntity(RefLinePromp)
                    If RefLineSel IsNot Nothing Then
                        If RefLineSel.Status = PromptStatus.OK Then
                            RefLineObj = TrAct.GetObject(RefLineSel.ObjectId, OpenMode.ForRead)
                            RefLineObjPickPos = RefLineSel.PickedPoint.Convert2d(pPlane)
                        End If
                    End If
                    ' A cancelled or failed pick leaves the curve Nothing and ends the loop.
                    ' Markers placed in earlier rounds stay pending for the Commit after the loop.
                    bContinue = RefLineObj IsNot Nothing
                End If

                Dim RefLineObjDir As Curve = Nothing

                If bContinue Then
                    Dim RefLineSel As PromptEntityResult = tmpDoc.Editor.GetEntity(RefLinePromp)
                    If RefLineSel IsNot Nothing Then
                        If RefLineSel.Status = PromptStatus.OK Then
                            RefLineObjDir = TrAct.GetObject(RefLineSel.ObjectId, OpenMode.ForRead)
                        End If
                    End If
                    ' Cancelling the second pick also ends the loop, and nothing is drawn for this
                    ' pair.
                    bContinue = RefLineObjDir IsNot Nothing
                End If

                If bContinue Then

                    ' Only the start and end points are used, so a polyline or arc is treated as
                    ' the straight chord between its ends.
                    Dim RefLineObjStPnt As Geometry.Point3d = RefLineObj.StartPoint
                    Dim RefLineObjEndPnt As Geometry.Point3d = RefLineObj.EndPoint
                    Dim RefLineObjDirStPnt As Geometry.Point3d = RefLineObjDir.StartPoint
                    Dim RefLineObjDirEndPnt As Geometry.Point3d = RefLineObjDir.EndPoint
                    Dim RefLineObjStPnt2d As Geometry.Point2d = RefLineObjStPnt.Convert2d(pPlane)
                    Dim RefLineObjEndPnt2d As Geometry.Point2d = RefLineObjEndPnt.Convert2d(pPlane)
                    Dim RefLineObjDirStPnt2d As Geometry.Point2d = RefLineObjDirStPnt.Convert2d(pPlane)
                    Dim RefLineObjDirEndPnt2d As Geometry.Point2d = RefLineObjDirEndPnt.Convert2d(pPlane)

                    Dim RefLineObjOrth As Curve = Nothing
                    ' Each edge is oriented so the end nearer the first pick point comes first.
                    ' For example, edge (0,0)-(10,0) picked at (1,0.2) is kept as is, while edge
                    ' (10,4)-(0,4) is reversed to (0,4)-(10,4), so both edges start on the same
                    ' side.
                    If RefLineObjStPnt2d.GetDistanceTo(RefLineObjPickPos) < RefLineObjEndPnt2d.GetDistanceTo(RefLineObjPickPos) Then
                        ' The temporary Line is never added to the database; only its flattened
                        ' copy is used.
                        RefLineObjOrth = New Autodesk.AutoCAD.DatabaseServices.Line(RefLineObjStPnt, RefLineObjEndPnt).GetOrthoProjectedCurve(pPlane)
                    Else
                        RefLineObjOrth = New Autodesk.AutoCAD.DatabaseServices.Line(RefLineObjEndPnt, RefLineObjStPnt).GetOrthoProjectedCurve(pPlane)
                    End If

                    Dim RefLineObjDirOrth As Curve = Nothing
                    If RefLineObjDirStPnt2d.GetDistanceTo(RefLineObjPickPos) < RefLineObjDirEndPnt2d.GetDistanceTo(RefLineObjPickPos) Then
                        RefLineObjDirOrth = New Autodesk.AutoCAD.DatabaseServices.Line(RefLineObjDirStPnt, RefLineObjDirEndPnt).GetOrthoProjectedCurve(pPlane)
                    Else
                        RefLineObjDirOrth = New Autodesk.AutoCAD.DatabaseServices.Line(RefLineObjDirEndPnt, RefLineObjDirStPnt).GetOrthoProjectedCurve(pPlane)
                    End If

                    ' The marker sits midway between the two near ends, at Z 0. For near ends
                    ' (0,0) and (0,4), InsPnt is (0,2).
                    Dim InsPnt As New Geometry.Point3d((RefLineObjOrth.StartPoint.X + RefLineObjDirOrth.StartPoint.X) / 2, (RefLineObjOrth.StartPoint.Y + RefLineObjDirOrth.StartPoint.Y) / 2, 0)

                    ' Perpendicular distance from the marker to the first edge, extended if
                    ' needed. For parallel edges 4 apart this gives 2, and writing it to both
                    ' OFFSET1 and OFFSET2 makes the later outline span the gap between the edges.
                    Dim BlDist As Double = RefLineObjOrth.GetClosestPointTo(InsPnt, True).DistanceTo(InsPnt)
                    ' Direction from the near-end midpoint to the far-end midpoint, measured from
                    ' the X axis. Far ends (10,0) and (10,4) give a midpoint of (10,2) and a
                    ' vector of (10,0), so the angle is 0.
                    Dim BlAngl As Double = InsPnt.GetVectorTo(New Geometry.Point3d((RefLineObjOrth.EndPoint.X + RefLineObjDirOrth.EndPoint.X) / 2, (RefLineObjOrth.EndPoint.Y + RefLineObjDirOrth.EndPoint.Y) / 2, 0)).AngleOnPlane(New Geometry.Plane())

                    Dim tmpBlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = ISHAT_AcadFunctions.ISHAT_insertBlockRef(TrAct, ModSp, DirBlDef, InsPnt, BlScale, BlAngl)

                    tmpBlRef.LayerId = TargetLayer_VerlBlId
                    ' TYPE GE makes drawAlignment drape a straight line. MAXENDLAYER names the
                    ' layer of the stop line drawn below, so the centre line is trimmed where it
                    ' crosses that line.
                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, tmpBlRef, "TYPE", "GE", False, "")
                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, tmpBlRef, "MAXENDLAYER", "_TORTERIO_02_StopRoll", False, "")

                    ' The distance is rounded to two decimals, so 2.004 becomes "2.00".
                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, tmpBlRef, "OFFSET1", Format(BlDist, "0.00"), True, My.Settings.DecSeparator)
                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, tmpBlRef, "OFFSET2", Format(BlDist, "0.00"), True, My.Settings.DecSeparator)

                    ' The stop line joins the two far ends at Z 0 on the stop-roll layer, closing
                    ' the area between the edges.
                    Dim tmpHxLine As Line = New Line(New Geometry.Point3d(RefLineObjOrth.EndPoint.X, RefLineObjOrth.EndPoint.Y, 0), New Geometry.Point3d(RefLineObjDirOrth.EndPoint.X, RefLineObjDirOrth.EndPoint.Y, 0))
                    tmpHxLine.LayerId = TargetLayer_StopRolId
                    ModSp.AppendEntity(tmpHxLine)
                    TrAct.AddNewlyCreatedDBObject(tmpHxLine, True)

                End If

            End While

            ' Reached only after a cancelled pick ends the loop normally.
            TrAct.Commit()

        Catch ex As Exception

            ' The error text is returned, and Finally disposes the transaction without committing
            ' it.
            msg = "Error occured, " & ex.Message
        Finally

            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If tmpLock IsNot Nothing Then
                tmpLock.Dispose()
                tmpLock = Nothing
            End If

        End Try

        ' An empty string means the loop ended by cancellation without error.
        Return msg

    End Function

    ''' <summary>
    ''' Computes roll axes for one picked DIR block, or for every DIR block if none is picked. The
    ''' returned text can be an informational note even when the run succeeds.
    ''' </summary>
    Public Shared Function ISHCT_MattenAchse() As String

        Dim msg As String = ""

        Dim bContinue As Boolean = True

        Dim Doc As Document = Nothing
        Dim tmpLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try

            Doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            tmpLock = Doc.LockDocument
            TrAct = Doc.TransactionManager.StartTransaction

            'unterpunkt 1
            '**********************************************************
            'gewählter block

            Dim RefBlRefId As ObjectId = ObjectId.Null

            If bContinue Then
                ' An invalid id is not treated as an error: the message is only set, and every DIR
                ' block is processed instead.
                RefBlRefId = ISHAT_AcadFunctions.ISHAT_selectBlRef(Doc.Editor)
                If RefBlRefId.IsValid = False Then
                    msg = "Kein Block ausgewählt, alle Blöcke werden ausgewertet"
                End If
            End If

            'unterpunkt 2
            '**********************************************************
            'vorhanden dgm bestimmen und liste aufnehmen

            Dim Surfaces As New List(Of Autodesk.Civil.DatabaseServices.TinSurface)

            If bContinue Then

                ' Only TIN surfaces are kept. If names exist but none of them is a TIN surface,
                ' the list stays empty, nothing is drawn, and the empty transaction is still
                ' committed.
                Dim DgmNames As List(Of String) = ISHCT_CivilFunctions.ISHCT_getDgmNames(False)
                If DgmNames IsNot Nothing AndAlso DgmNames.Count > 0 Then

                    For Each tmpDgmName As String In DgmNames
                        Dim tmpDgm As Autodesk.Civil.DatabaseServices.Surface = ISHCT_CivilFunctions.ISHCT_getDgm(tmpDgmName, False, Nothing)
                        If tmpDgm IsNot Nothing AndAlso TypeOf tmpDgm Is Autodesk.Civil.DatabaseServices.TinSurface Then
                            Surfaces.Add(CType(tmpDgm, Autodesk.Civil.DatabaseServices.TinSurface))
                        End If
                    Next

                Else
                    ' No surfaces at all stops the run, and the outer transaction is not
                    ' committed.
                    Surfaces = Nothing
                    msg = "Keine DGMs verfügbar"
                    bContinue = False
                End If

            End If

            'unterpunkt 3
            '**********************************************************
            'vorhandene bl dir bestimmen und liste aufnehmen
            'wenn gewählt bl von selektion rausziehen

            Dim BlRefs As New DBObjectCollection

            If bContinue Then

                If RefBlRefId.IsValid Then

                    ' If the picked object is not a block reference, BlRefs stays empty and no
                    ' axis is drawn.
                    Dim tmpBlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(TrAct.GetObject(RefBlRefId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockReference)
                    If tmpBlRef IsNot Nothing Then
                        BlRefs.Add(tmpBlRef)
                    End If

                Else

                    Dim tmpSelSet As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectBlRefs(Doc.Editor, "DIR", "*", True, False, "")
                    If tmpSelSet IsNot Nothing AndAlso tmpSelSet.Count > 0 Then

                        For Each tmpBlRefId As ObjectId In tmpSelSet.GetObjectIds

                            ' Erased ids can appear in a selection set, so they are skipped before
                            ' opening.
                            If tmpBlRefId.IsValid AndAlso tmpBlRefId.IsErased = False Then

                                Dim tmpBlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(TrAct.GetObject(tmpBlRefId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockReference)
                                If tmpBlRef IsNot Nothing Then
                                    BlRefs.Add(tmpBlRef)
                                End If

                            End If

                        Next

                    Else
                        ' With no DIR blocks, the run stops with a message.
                        BlRefs = Nothing
                        msg = "Keine Blöcke verfügbar"
                        bContinue = False
                    End If

                End If

            End If

            Dim EndLayObjs As DBObjectCollection = Nothing

            If bContinue Then

                ' Collects one value per block from ISHAT_getBlockAttValue. Each distinct value is
                ' added once, so the layer filter lists each layer a single time.
                Dim tmpEndLayer As New List(Of String)

                For Each tmpObj As Autodesk.AutoCAD.DatabaseServices.BlockReference In BlRefs

                    Dim tmpEndLay As String = ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, tmpObj, RollMaxLayer)
                    If tmpEndLayer.Contains(tmpEndLay) = False Then
                        tmpEndLayer.Add(tmpEndLay)
                    End If

                Next

                If tmpEndLayer.Count > 0 Then

                    ' Builds a comma-separated layer filter, so {"A","B"} becomes "A,B".
                    Dim EndLayFilter As String = Join(tmpEndLayer.ToArray, ",")
                    Dim tmpEndCrvs As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectCurves(Doc.Editor, EndLayFilter, True, "", True)
                    If tmpEndCrvs IsNot Nothing AndAlso tmpEndCrvs.GetObjectIds IsNot Nothing AndAlso tmpEndCrvs.Count > 0 Then

                        ' EndLayObjs stays Nothing when no curves match. drawAlignment then skips
                        ' trimming.
                        If EndLayObjs Is Nothing Then
                            EndLayObjs = New DBObjectCollection
                        End If

                        For Each tmpObjId As ObjectId In tmpEndCrvs.GetObjectIds

                            If tmpObjId.IsValid AndAlso tmpObjId.IsErased = False Then

                                Dim tmpObj As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(TrAct.GetObject(tmpObjId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                                If tmpObj IsNot Nothing Then
                                    ' Civil objects and zero-length curves are excluded. The rest
                                    ' are flattened to pPlane because the cut is found in plan.
                                    If Not tmpObj.GetType.FullName.ToUpper.Contains("CIVIL") AndAlso tmpObj.GetDistanceAtParameter(tmpObj.EndParam) > 0 Then
                                        EndLayObjs.Add(tmpObj.GetOrthoProjectedCurve(pPlane))
                                    End If
                                End If

                            End If

                        Next

                    End If

                End If

            End If

            'unterpunkt 4
            '**********************************************************
            'mit jedem trassendgm ebl durchgehen und mattenachse berechnen

            If bContinue Then

                ' Surfaces form the outer loop and blocks the inner one, so a block can get one
                ' axis per surface. Its result attributes end up holding the values from the last
                ' surface that succeeded.
                For Each Surface As Autodesk.Civil.DatabaseServices.TinSurface In Surfaces

                    For Each tmpObj As Autodesk.AutoCAD.DatabaseServices.BlockReference In BlRefs

                        'unterpunkt 5
                        '**********************************************************

                        Try

                            ' If this elevation lookup throws, the empty Catch skips the block for
                            ' this surface and moves on.
                            Dim bPntExt As Double = Surface.FindElevationAtXY(tmpObj.Position.X, tmpObj.Position.Y)

                            ' The marker's entities are kept only when drawAlignment succeeds.
                            Using SubTr As Transaction = Doc.TransactionManager.StartTransaction()
                                ' SubTr is nested in TrAct. Its commit only becomes permanent when
                                ' TrAct commits below, and disposing it uncommitted discards what
                                ' drawAlignment created.
                                If drawAlignment(SubTr, Surface, tmpObj, EndLayObjs) Then SubTr.Commit()
                            End Using

                        Catch ex As Exception

                        End Try

                    Next

                Next

            End If

            ' The outer commit makes all committed nested results permanent at once.
            If bContinue Then
                TrAct.Commit()
            End If

        Catch ex As Exception
            ' The outer transaction is disposed without committing, so all nested results are
            ' dropped as well.
            msg = "Error occured, " & ex.Message
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpLock IsNot Nothing Then
                tmpLock.Dispose()
                tmpLock = Nothing
            End If
        End Try

        Return msg

    End Function

    ''' <summary>
    ''' Builds one block's centre polyline on one surface, then its trimmed end, outline, hatch and
    ''' result attributes, all inside TrAct. Returns True when nothing threw, including when the
    ''' polyline ends up with no length and nothing else is drawn.
    ''' </summary>
    Private Shared Function drawAlignment(ByRef TrAct As Transaction, ByRef Surface As Autodesk.Civil.DatabaseServices.TinSurface, ByRef BlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference, ByRef EndLayObjs As DBObjectCollection) As Boolean

        Dim bSucces As Boolean = True

        ' Any error is reported and returns False; the caller then drops the entities created
        ' before it.
        Try

            'variablen definieren und mit standartwerten belegen
            '**********************************************************
            Dim tmpMaxLen As Double = RollMaxLen
            ' Each of these defaults is overwritten below if the block has a matching attribute.
            Dim tmpEndLay As String = ""
            Dim tmpOff1 As Double = OffSetDist1
            Dim tmpOff2 As Double = OffSetDist2
            ' A block without a TYPE attribute, or with a blank one, is walked as "KD".
            Dim tmpRollType As String = "KD"

            Dim tmpResLenCAttVal As String = ""
            Dim tmpResLenLSLAttVal As String = ""
            Dim tmpResLenLSSAttVal As String = ""
            Dim tmpResLenLLAttVal As String = ""
            Dim tmpResLenLRAttVal As String = ""

            'attribute ziehen und mit block defwerten überschreiben
            '**********************************************************
            If BlRef.AttributeCollection IsNot Nothing Then

                ' Attributes are matched by tag, ignoring case. If a tag appears twice, the later
                ' value wins.
                For Each tmpAttr In BlRef.AttributeCollection

                    Dim tmpAttrId As ObjectId = CType(tmpAttr, ObjectId)

                    If tmpAttrId.IsValid AndAlso tmpAttrId.IsErased = False Then

                        Dim tmpAtt As AttributeReference = TrAct.GetObject(tmpAttrId, OpenMode.ForRead)

                        If tmpAtt.Tag.ToUpper = RollMaxLenAtt.ToUpper Then

                            ' Commas become points so that Val reads "2,5" as 2.5. Val stops at
                            ' the first non-numeric character, so "abc" gives 0, and a value of 0
                            ' or less keeps the default of 100.
                            Dim tmpVal As Double = Val(tmpAtt.TextString.Replace(",", "."))
                            If tmpVal > 0 Then
                                tmpMaxLen = tmpVal
                            End If

                        ElseIf tmpAtt.Tag.ToUpper = RollMaxLayerAtt.ToUpper Then

                            ' A blank value turns off trimming later.
                            tmpEndLay = tmpAtt.TextString.Trim

                        ElseIf tmpAtt.Tag.ToUpper = RollTypeAtt.ToUpper Then

                            Dim tmpAttVal As String = tmpAtt.TextString
                            If tmpAttVal.Trim.Length > 0 Then
                                tmpRollType = tmpAttVal.Trim.ToUpper
                            End If

                        ElseIf tmpAtt.Tag.ToUpper = Offset1Att.ToUpper Then

                            ' Zero and negative offsets are accepted as read. A zero offset makes
                            ' the centre line itself that side of the outline.
                            tmpOff1 = Val(tmpAtt.TextString.Replace(",", "."))

                        ElseIf tmpAtt.Tag.ToUpper = Offset2Att.ToUpper Then

                            tmpOff2 = Val(tmpAtt.TextString.Replace(",", "."))

                        End If

                    End If

                Next

            End If

            Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(BlRef.Database, TrAct, OpenMode.ForWrite)

            Dim CurrLen As Double = 0
            Dim LastPnt As Geometry.Point3d = Nothing

            'ebene auspflastern mit start am einf punkt und ausrichtung in richtung missing direction
            '**********************************************************
            Dim StartPnt As New Geometry.Point3d(BlRef.Position.X, BlRef.Position.Y, Surface.FindElevationAtXY(BlRef.Position.X, BlRef.Position.Y))
            ' The block's rotation, in radians, is the plan direction of the roll.
            Dim StartDir As Double = BlRef.Rotation

            ' The polyline is made database-resident before addVertex registers each new vertex
            ' with the transaction.
            Dim tmpCenterLine As New Autodesk.AutoCAD.DatabaseServices.Polyline3d
            ModSp.AppendEntity(tmpCenterLine)
            TrAct.AddNewlyCreatedDBObject(tmpCenterLine, True)

            addVertex(TrAct, tmpCenterLine, StartPnt)

            ' Only "KD" and "GE" add vertices beyond the start point. Any other type leaves a
            ' one-vertex line that the length check below skips.
            If tmpRollType = "KD" Then

                ' Finds the triangle under the start point and the point where the ray in StartDir
                ' leaves it in plan.
                Dim CurrTri As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle = Surface.FindTriangleAtXY(StartPnt.X, StartPnt.Y)
                Dim CurrPntExt As Geometry.Point2d = ISHCT_Matten.getTriangleIntersectionPoint(CurrTri, StartPnt, StartDir, False)

                ' getTriangleIntersectionPoint returns the origin when no edge qualifies. Any
                ' other result is an exit point on the triangle's boundary.
                If CurrPntExt.GetDistanceTo(New Geometry.Point2d) > 0 Then

                    Dim bPntExt As Double = Surface.FindElevationAtXY(CurrPntExt.X, CurrPntExt.Y)
                    Dim bPnt As New Geometry.Point3d(CurrPntExt.X, CurrPntExt.Y, bPntExt)

                    addVertex(TrAct, tmpCenterLine, bPnt)
                    CurrLen += StartPnt.DistanceTo(bPnt)
                    LastPnt = bPnt

                    ' Each pass crosses one edge into the neighbouring triangle. The loop stops at
                    ' a boundary edge or when the length limit is passed.
                    While True

                        ' A point exactly on an edge is expected here. If the lookup throws, the
                        ' outer Catch makes drawAlignment return False.
                        Dim NewEdge As Autodesk.Civil.DatabaseServices.TinSurfaceEdge = Surface.FindEdgeAtXY(CurrPntExt.X, CurrPntExt.Y)

                        ' A boundary edge has only one triangle, which ends the walk.
                        If NewEdge.Triangle1 IsNot Nothing AndAlso NewEdge.Triangle2 IsNot Nothing Then

                            Dim NewTriang As Civil.DatabaseServices.TinSurfaceTriangle = NewEdge.Triangle1
                            ' Takes whichever of the edge's two triangles is not the current one.
                            If CurrTri.Equals(NewEdge.Triangle1) Then
                                NewTriang = NewEdge.Triangle2
                            End If

                            CurrTri = NewTriang

                            'tmp line 
                            Dim tmpHxLine As New Autodesk.AutoCAD.DatabaseServices.Line(StartPnt, bPnt)
                            tmpHxLine.ColorIndex = 1
                            tmpHxLine.LineWeight = LineWeight.LineWeight070
                            tmpHxLine.TransformBy(Geometry.Matrix3d.Displacement(StartPnt.GetVectorTo(bPnt)))

                            'startpnkt für untere methode setzen
                            StartPnt = bPnt
                            CurrPntExt = ISHCT_Matten.getTriangleIntersectionPoint(CurrTri, StartPnt, StartDir, False)

                            ' The fold between the two facets. getAngBetweenTriangles returns π
                            ' for coplanar triangles, so AngM is 0 and the line is not turned.
                            Dim AngM As Double = Math.PI - ISHCT_Matten.getAngBetweenTriangles(NewEdge, CurrTri)

                            ' The two passes rotate about the edge in opposite senses. The first
                            ' rotation whose result follows the surface is accepted, and setting i
                            ' to 99 ends the For loop after that pass.
                            For i As Integer = 0 To 1

                                Dim newTransMatr As Geometry.Matrix3d = Nothing
                                If i = 0 Then
                                    newTransMatr = Geometry.Matrix3d.Rotation(AngM, NewEdge.Vertex1.Location.GetVectorTo(NewEdge.Vertex2.Location), NewEdge.Vertex1.Location)
                                Else
                                    newTransMatr = Geometry.Matrix3d.Rotation(AngM, NewEdge.Vertex2.Location.GetVectorTo(NewEdge.Vertex1.Location), NewEdge.Vertex1.Location)
                                End If
                                'Matrix vermeidet direction und ins calc versatz'

                                Dim nuLine As Autodesk.AutoCAD.DatabaseServices.Line = CType(tmpHxLine.Clone, Autodesk.AutoCAD.DatabaseServices.Line)
                                ' Rotating the continued segment about the shared edge folds it
                                ' onto the neighbouring triangle's plane, which keeps the roll
                                ' straight across the crease.
                                nuLine.TransformBy(newTransMatr)

                                ' The rotated segment's start and angle give the new ray inside
                                ' the neighbouring triangle.
                                CurrPntExt = ISHCT_Matten.getTriangleIntersectionPoint(CurrTri, nuLine.StartPoint, nuLine.Angle, False)

                                If CurrPntExt.GetDistanceTo(New Geometry.Point2d) > 0 Then

                                    bPntExt = Surface.FindElevationAtXY(CurrPntExt.X, CurrPntExt.Y)
                                    bPnt = New Geometry.Point3d(CurrPntExt.X, CurrPntExt.Y, bPntExt)

                                    ' Compares the rotated segment's slope with the slope from its
                                    ' start to the surface point the ray reaches, both as rise
                                    ' over 3D length. The rotation that puts the segment onto the
                                    ' facet gives nearly equal slopes; for example 0.1 and 0.1
                                    ' differ by 0, which is under the 0.1 limit.
                                    Dim tmpHxLineSlope As Double = (nuLine.EndPoint.Z - nuLine.StartPoint.Z) / nuLine.Length
                                    Dim tmpNuLineSlope As Double = (bPnt.Z - nuLine.StartPoint.Z) / bPnt.DistanceTo(nuLine.StartPoint)
                                    Dim DiffSlope As Double = Math.Abs(tmpHxLineSlope - tmpNuLineSlope)
                                    Debug.Print(DiffSlope.ToString)
                                    If DiffSlope < 0.1 Then

                                        addVertex(TrAct, tmpCenterLine, bPnt)
                                        CurrLen += LastPnt.DistanceTo(bPnt)
                                        LastPnt = bPnt
                                        ' If neither rotation passes, no vertex is added. The walk
                                        ' then continues with the triangle and exit point from the
                                        ' second attempt.
                                        i = 99

                                    End If

                                Else
                                    Debug.Print("")
                                End If

                                ' The temporary lines were never added to the database, so they
                                ' are disposed directly.
                                nuLine?.Dispose()

                            Next

                            tmpHxLine?.Dispose()

                        Else
                            Exit While
                        End If

                        ' The check runs after a vertex is added, so the step that passes the
                        ' limit is kept. With a limit of 100, a length of 98 plus a step of 5 ends
                        ' at 103.
                        If CurrLen > tmpMaxLen Then
                            Exit While
                        End If

                    End While

                End If

            ElseIf tmpRollType = "GE" Then

                ' GE type: a plan line of MAXLEN length along the rotation, draped on the surface
                ' by getProjectedPnts.
                Dim bPntEnd As Geometry.Point3d = ISHCT_Math.getPolarPoint(StartPnt, tmpMaxLen, StartDir)
                Dim tmpLine As New Line(StartPnt, bPntEnd)

                Dim maxLenPnts As Geometry.Point3dCollection = getProjectedPnts(TrAct, Surface, tmpLine, ModSp)
                If maxLenPnts IsNot Nothing Then
                    ' Index 0 is skipped because the start vertex was already added above.
                    For i As Integer = 1 To maxLenPnts.Count - 1
                        addVertex(TrAct, tmpCenterLine, maxLenPnts(i))
                    Next
                End If

            End If

            'prüfen ob polylinie so weit es geht abgeschnitten werden soll
            If String.IsNullOrEmpty(tmpEndLay) = False AndAlso tmpCenterLine IsNot Nothing AndAlso tmpCenterLine.Length > 0 Then

                If EndLayObjs IsNot Nothing AndAlso EndLayObjs.Count > 0 Then

                    ' Double.MaxValue marks "no cut found"; the check after the loop compares
                    ' against half of it.
                    Dim tmpShortestLen As Double = Double.MaxValue
                    Dim tmpStPnt As Geometry.Point3d = Nothing

                    ' A flat copy on the world-XY plane, so it can be intersected in plan with the
                    ' end curves flattened in ISHCT_MattenAchse.
                    Dim tmpCenLine As Curve = tmpCenterLine.GetOrthoProjectedCurve(New Geometry.Plane)

                    For Each tmpEndCrv As Curve In EndLayObjs

                        ' Only curves on this block's own end layer count, compared ignoring case.
                        If tmpEndCrv.Layer.ToUpper = tmpEndLay.ToUpper Then

                            Dim tmpIntPnts As New Geometry.Point3dCollection()
                            ' Only the first intersection with each curve is used. Across all
                            ' curves, the one nearest along the line is kept.
                            tmpCenLine.IntersectWith(tmpEndCrv, Intersect.OnBothOperands, tmpIntPnts, IntPtr.Zero, IntPtr.Zero)
                            If tmpIntPnts IsNot Nothing AndAlso tmpIntPnts.Count > 0 Then

                                Dim tmpIntPnt As Geometry.Point3d = tmpIntPnts(0)
                                Dim tmpIntLen As Double = tmpCenLine.GetDistAtPoint(tmpIntPnt)

                                ' Crossings within 2 plan units of the start are ignored, so a
                                ' curve through the marker itself does not cut the line to
                                ' nothing.
                                If tmpIntLen < tmpShortestLen AndAlso tmpIntLen > 2 Then
                                    tmpStPnt = tmpIntPnt
                                    tmpShortestLen = tmpIntLen
                                End If

                            End If

                        End If

                    Next

                    If tmpShortestLen < Double.MaxValue / 2 Then

                        'tmp line zum projekt punkt verwenden
                        Dim tmpLine As New Line(tmpStPnt, New Geometry.Point3d(tmpStPnt.X, tmpStPnt.Y, 99999))

                        Dim tmpIntPnts As New Geometry.Point3dCollection()
                        tmpCenterLine.IntersectWith(tmpLine, Intersect.OnBothOperands, tmpIntPnts, IntPtr.Zero, IntPtr.Zero)

                        Dim tmpIntPnt As New Geometry.Point3d
                        ' If the vertical line finds no intersection, the parameter stays at
                        ' EndParam and every vertex is copied.
                        Dim tmpParam As Double = tmpCenterLine.EndParam

                        If tmpIntPnts IsNot Nothing AndAlso tmpIntPnts.Count > 0 Then

                            tmpIntPnt = tmpIntPnts(0)
                            tmpParam = tmpCenterLine.GetParameterAtPoint(tmpIntPnt)

                        End If

                        Dim tmpPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline3d

                        ModSp.AppendEntity(tmpPoly)
                        TrAct.AddNewlyCreatedDBObject(tmpPoly, True)

                        ' Copies the vertices at whole parameters up to the cut. A cut at
                        ' parameter 3.4 copies vertices 0 to 3, and the cut point is appended
                        ' after them.
                        For i As Double = 0 To tmpParam

                            addVertex(TrAct, tmpPoly, tmpCenterLine.GetPointAtParameter(i))

                        Next

                        If tmpIntPnts IsNot Nothing AndAlso tmpIntPnts.Count > 0 Then
                            addVertex(TrAct, tmpPoly, tmpIntPnt)
                        End If

                        ' The untrimmed polyline is erased, and the shorter copy takes its place
                        ' for the steps below.
                        tmpCenterLine.Erase()
                        tmpCenterLine = tmpPoly

                    End If

                End If

            End If

            ' A polyline of zero length, such as a one-vertex line, gets no layer, outline, hatch
            ' or result attributes.
            If tmpCenterLine IsNot Nothing AndAlso tmpCenterLine.Length > 0 Then

                'layer für aufde erzeugte polylinie zurail bl

                tmpCenterLine.Layer = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, BlRef.Database, BlRef.Layer & ResultLayerPrefix_CenterLine, OpenMode.ForRead, ResultLayerColor_CenterLine, -1, ResultLayerLWeight_CenterLine, "", True, True, 0).Name

                'offset lines
                '********************************************************************************************************************
                Dim tmpPolygonPoly As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing

                ' A total width of zero skips the outline, the hatch and every result attribute,
                ' including RESULT_LENC. Offsets of 2 and -2 also sum to zero.
                If tmpOff1 + tmpOff2 <> 0 Then

                    ' The centre line is flattened to plan along Z. The cast below expects its
                    ' offsets to be Polyline2d objects.
                    Dim projCenLine As Curve = tmpCenterLine.GetProjectedCurve(pPlane, Geometry.Vector3d.ZAxis)

                    Dim Line1 As DBObjectCollection = Nothing
                    Dim Line2 As DBObjectCollection = Nothing

                    If tmpOff1 <> 0 Then
                        ' The offsets have opposite signs, so the two edges lie on opposite sides
                        ' of the plan centre line.
                        Line1 = projCenLine.GetOffsetCurves(-tmpOff1)
                    Else
                        ' A zero offset uses a copy of the centre line as that edge.
                        Line1 = New DBObjectCollection
                        Line1.Add(projCenLine.Clone)
                    End If

                    If tmpOff2 <> 0 Then
                        Line2 = projCenLine.GetOffsetCurves(+tmpOff2)
                    Else
                        Line2 = New DBObjectCollection
                        Line2.Add(projCenLine.Clone)
                    End If

                    Dim Line1Poly As Autodesk.AutoCAD.DatabaseServices.Polyline2d = Nothing
                    Dim Line2Poly As Autodesk.AutoCAD.DatabaseServices.Polyline2d = Nothing

                    If Line1 IsNot Nothing AndAlso Line2 IsNot Nothing Then

                        Dim tmpPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline

                        ' Only the first curve returned by each offset is used.
                        Line1Poly = CType(Line1(0), Autodesk.AutoCAD.DatabaseServices.Polyline2d)
                        Line2Poly = CType(Line2(0), Autodesk.AutoCAD.DatabaseServices.Polyline2d)

                        Dim newIndex As Integer = 0

                        ' The outline walks edge 1 forward, then edge 2 backward, so the closed
                        ' polyline goes round the band without crossing itself. For example, it
                        ' runs L1(0), L1(1), L1(2), L2(2), L2(1), L2(0).
                        For i As Double = 0 To Line1Poly.EndParam
                            tmpPoly.AddVertexAt(newIndex, Line1Poly.GetPointAtParameter(i).Convert2d(pPlane), 0, 0, 0)
                            newIndex += 1
                        Next

                        For i As Double = Line2Poly.EndParam To 0 Step -1
                            tmpPoly.AddVertexAt(newIndex, Line2Poly.GetPointAtParameter(i).Convert2d(pPlane), 0, 0, 0)
                            newIndex += 1
                        Next

                        tmpPoly.Closed = True
                        tmpPoly.Layer = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, BlRef.Database, BlRef.Layer & ResultLayerPrefix_OffsetLine, OpenMode.ForRead, ResultLayerColor_OffsetLine, -1, ResultLayerLWeight_OffsetLine, "", True, True, 0).Name

                        ModSp.AppendEntity(tmpPoly)
                        TrAct.AddNewlyCreatedDBObject(tmpPoly, True)

                        tmpPolygonPoly = tmpPoly

                    End If

                    ' The 3D length of the centre line, to three decimals; 52.3456 becomes
                    ' "52.346".
                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, RollResAtt_LENC, Format(tmpCenterLine.Length, "0.000"), True, My.Settings.DecSeparator)

                    If Line1Poly IsNot Nothing Then

                        ' getProjectedLength returns the length of this edge draped on the
                        ' surface, or -1 if projection fails.
                        Dim tmpLen As Double = getProjectedLength(TrAct, Surface, Line1Poly, ModSp)
                        ' Written as "length / percent", where percent is 100 minus the edge
                        ' length as a percent of the centre length. An edge of 49 along a centre
                        ' of 50 gives "49.000 / 2.00%", and the percent is negative when the edge
                        ' is longer.
                        ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, RollResAtt_LENLL, Format(tmpLen, "0.000") & " / " & Format((100 - tmpLen / (tmpCenterLine.Length) * 100), "0.00") & "%", True, My.Settings.DecSeparator)

                    End If

                    If Line2Poly IsNot Nothing Then

                        Dim tmpLen As Double = getProjectedLength(TrAct, Surface, Line2Poly, ModSp)
                        ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, RollResAtt_LENLR, Format(tmpLen, "0.000") & " / " & Format((100 - tmpLen / (tmpCenterLine.Length) * 100), "0.00") & "%", True, My.Settings.DecSeparator)

                    End If

                    Debug.Print("")

                End If

                'hatch pattern
                '********************************************************************************************************************

                If tmpPolygonPoly IsNot Nothing Then

                    ' A solid fill of the outline band.
                    Dim tmpHatch As New Autodesk.AutoCAD.DatabaseServices.Hatch
                    ' The boundary is referenced by ObjectId, so the outline must already be in
                    ' the model space (done above).
                    tmpHatch.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection(New ObjectId() {tmpPolygonPoly.ObjectId}))
                    tmpHatch.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")

                    tmpHatch.Layer = ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, BlRef.Database, BlRef.Layer & ResultLayerPrefix_Hatch, OpenMode.ForRead, ResultLayerColor_Hatch, -1, 0, "", True, True, ResultLayerTransp_Hatch).Name

                    ModSp.AppendEntity(tmpHatch)
                    TrAct.AddNewlyCreatedDBObject(tmpHatch, True)

                    Debug.Print("")

                End If

            End If

        Catch ex As Exception
            ' Returning False makes the caller dispose its nested transaction uncommitted.
            bSucces = False
            ' The block's handle identifies the failed marker in the message.
            ISHAT_AcadFunctions.ISHAT_SendMessage("Mattenachse für Block '" & BlRef.Handle.ToString() & "' nicht erstellt: " & ex.Message, True)
        End Try

        Return bSucces

    End Function

    ''' <summary>
    ''' Sums the 3D distances between consecutive draped points. Returns -1 when projection fails or
    ''' yields no points, and 0 for a single point.
    ''' </summary>
    Private Shared Function getProjectedLength(ByRef TrAct As Transaction, ByRef Surface As Autodesk.Civil.DatabaseServices.TinSurface, ByRef Curve As Curve, ByRef ModSp As BlockTableRecord) As Double

        Dim dblLen As Double = -1

        Try

            Dim projPntz As Geometry.Point3dCollection = getProjectedPnts(TrAct, Surface, Curve, ModSp)

            If projPntz IsNot Nothing AndAlso projPntz.Count > 0 Then

                Dim tmpLen As Double = 0
                ' The running sum moves one point at a time: each point becomes the start of the
                ' next segment.
                Dim tmpStartpoint As Geometry.Point3d = projPntz(0)

                For i As Integer = 1 To projPntz.Count - 1

                    Dim tmpNextStartpoint As Geometry.Point3d = projPntz(i)
                    tmpLen += tmpStartpoint.DistanceTo(tmpNextStartpoint)
                    tmpStartpoint = tmpNextStartpoint

                Next

                dblLen = tmpLen

            End If

        Catch ex As Exception
            Debug.Print("Error projecting curve")
        End Try

        Return dblLen

    End Function

    ''' <summary>
    ''' Drapes a curve on the surface with ISHCT_getDgmZ. A clone is appended, measured and erased
    ''' within the caller's transaction, so the argument curve is not changed and the model space
    ''' ends up with nothing new.
    ''' </summary>
    Private Shared Function getProjectedPnts(ByRef TrAct As Transaction, ByRef Surface As Autodesk.Civil.DatabaseServices.TinSurface, ByRef Curve As Curve, ByRef ModSp As BlockTableRecord) As Geometry.Point3dCollection

        Dim projPntz As Geometry.Point3dCollection = Nothing
        Dim tmpCrv As Curve = Nothing

        Try

            'tmp kopie von argumenkurve erstellen
            tmpCrv = CType(Curve.Clone, Curve)
            ModSp.AppendEntity(tmpCrv)
            TrAct.AddNewlyCreatedDBObject(tmpCrv, True)

            Dim tmpPnts As Geometry.Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surface, tmpCrv)
            If tmpPnts IsNot Nothing Then
                projPntz = tmpPnts
            End If

            tmpCrv.Erase()

        Catch ex As Exception
            Debug.Print("Error projecting curve")
            ' The clone is erased on failure too, so it does not stay in the model space.
            If tmpCrv IsNot Nothing AndAlso Not tmpCrv.ObjectId.IsNull AndAlso Not tmpCrv.IsErased Then tmpCrv.Erase()
        End Try

        Return projPntz

    End Function

    ''' <summary>
    ''' Walks from the block by draping straight 1000-unit rays. It keeps points while each
    ''' segment's slope stays within 0.001 of the first segment's slope, then restarts at the break
    ''' point perpendicular to the surface edge there, for at most 100 rounds.
    ''' </summary>
    Private Shared Function drawAlignment2(ByRef TrAct As Transaction, ByRef Surface As Autodesk.Civil.DatabaseServices.Surface, ByRef BlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference) As Boolean

        Dim Startpnt As Geometry.Point3d = BlRef.Position
        Dim StartDir As Double = BlRef.Rotation

        Dim loopCount As Integer = 0
        Dim loopLimit As Integer = 100

        Dim rayLen As Double = 1000
        Dim SlopeDiffDist As Double = 0.001

        'tmp variablen
        Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(BlRef.Database, TrAct, OpenMode.ForWrite)
        Dim tmpLine As Line = Nothing
        Dim tmpAlignProfOnGivenSurface As New Autodesk.AutoCAD.DatabaseServices.Polyline3d
        ModSp.AppendEntity(tmpAlignProfOnGivenSurface)
        TrAct.AddNewlyCreatedDBObject(tmpAlignProfOnGivenSurface, True)

        ' The start vertex is placed at the surface elevation under the block position.
        Dim BlPntZ2 As Double = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surface, StartPnt, True)
        addVertex(TrAct, tmpAlignProfOnGivenSurface, New Geometry.Point3d(StartPnt.X, StartPnt.Y, BlPntZ2))

        'ablauf zuweisen'
        While loopCount < loopLimit

            'neuer ansatz mit linie
            '******************************'
            tmpLine = New Line(StartPnt, ISHCT_Math.getPolarPoint(StartPnt, rayLen, StartDir))
            ModSp.AppendEntity(tmpLine)
            TrAct.AddNewlyCreatedDBObject(tmpLine, True)

            'strecke auf innerem dgm neu auslegen
            Dim newPnts As Geometry.Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surface, tmpLine)
            If newPnts IsNot Nothing AndAlso newPnts.Count >= 2 Then

                'startpoint addieren'
                addVertex(TrAct, tmpAlignProfOnGivenSurface, newPnts(1))

                'get slope from start segment
                Dim startSlope As Double = getSlope(newPnts(0), newPnts(1))

                Dim i As Integer = 2
                While i < newPnts.Count - 1

                    Dim oldSlope As Double = getSlope(newPnts(i - 1), newPnts(i))

                    If Math.Abs(startSlope - oldSlope) <= SlopeDiffDist Then
                        addVertex(TrAct, tmpAlignProfOnGivenSurface, newPnts(i))
                    Else

                        ' The walk restarts at the start of the first segment whose slope departs
                        ' from the reference.
                        StartPnt = newPnts(i - 1)
                        Dim tmpInnerTriangleOuterEdge As Civil.DatabaseServices.TinSurfaceEdge = CType(Surface, Civil.DatabaseServices.TinSurface).FindEdgeAtXY(StartPnt.X, StartPnt.Y)
                        If tmpInnerTriangleOuterEdge IsNot Nothing Then
                            Dim tmpLocs As Geometry.Point3d = tmpInnerTriangleOuterEdge.Vertex1.Location
                            Dim tmpRotAngle As Double = tmpLocs.GetVectorTo(tmpInnerTriangleOuterEdge.Vertex2.Location).AngleOnPlane(pPlane)
                            ' The new direction is perpendicular in plan to the edge found at the
                            ' restart point.
                            StartDir = tmpRotAngle + Math.PI / 2
                        End If
                        ' This leaves only the inner loop; the outer loop erases the ray and
                        ' starts a new one from the new point.
                        Exit While

                    End If

                    i += 1

                End While

                tmpLine.Erase()
                loopCount += 1

            Else
                Exit While
            End If

        End While

    End Function

    ''' <summary>
    ''' Rise over plan run. For example, (0,0,0) to (3,4,1) has a run of 5 and gives 0.2. A vertical
    ''' segment gives Double.MaxValue or Double.MinValue, and coincident points divide 0 by 0,
    ''' giving NaN.
    ''' </summary>
    Private Shared Function getSlope(ByRef Pnt1 As Geometry.Point3d, ByRef Pnt2 As Geometry.Point3d) As Double

        Dim dblSlope As Double = 0

        Dim Pnt1_2d As New Geometry.Point2d(Pnt1.X, Pnt1.Y)
        Dim Pnt2_2d As New Geometry.Point2d(Pnt2.X, Pnt2.Y)
        Dim dblLen As Double = Pnt1_2d.GetDistanceTo(Pnt2_2d)

        Dim dblDeltaZ As Double = Pnt2.Z - Pnt1.Z

        If dblLen = 0 AndAlso dblDeltaZ <> 0 Then
            If dblDeltaZ > 0 Then
                dblSlope = Double.MaxValue
            Else
                dblSlope = Double.MinValue
            End If
        Else
            dblSlope = dblDeltaZ / dblLen
        End If

        Return dblSlope

    End Function

    ''' <summary>
    ''' The vertex is appended to the polyline first, then registered with the transaction, so it is
    ''' committed or discarded together with the polyline.
    ''' </summary>
    Private Shared Sub addVertex(ByRef TrAct As Transaction, ByRef PLine As Autodesk.AutoCAD.DatabaseServices.Polyline3d, ByVal Pnt As Geometry.Point3d)

        Dim tmpPolyVert As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d(Pnt)
        PLine.AppendVertex(tmpPolyVert)
        TrAct.AddNewlyCreatedDBObject(tmpPolyVert, True)

    End Sub

    ''' <summary>
    ''' Returns the angle, in radians from 0 to π, between the two facets at an edge. A plan ray
    ''' perpendicular to the edge is sent from its midpoint into each triangle, the hits are lifted
    ''' onto the surface, and the angle between the two 3D vectors is measured. For coplanar facets
    ''' the vectors are opposite and the result is π.
    ''' </summary>
    Friend Shared Function getAngBetweenTriangles(ByRef Edge As Civil.DatabaseServices.TinSurfaceEdge, ByRef TriangBase As Civil.DatabaseServices.TinSurfaceTriangle) As Double

        Dim edgeMidpnt As New Geometry.Point3d((Edge.Vertex1.Location.X + Edge.Vertex2.Location.X) / 2, (Edge.Vertex1.Location.Y + Edge.Vertex2.Location.Y) / 2, (Edge.Vertex1.Location.Z + Edge.Vertex2.Location.Z) / 2)
        ' The edge's plan direction, from 0 to 2π; adding π/2 gives the perpendicular used for
        ' both triangles.
        Dim edgeDir As Double = Edge.Vertex1.Location.GetVectorTo(Edge.Vertex2.Location).Convert2d(pPlane).Angle
        ' With Extend True the direction test is skipped, because the ray's line crosses each
        ' triangle's far side whichever way it points, while the shared edge itself is excluded by
        ' TolDist.
        Dim triang1Int As Geometry.Point2d = getTriangleIntersectionPoint(TriangBase, edgeMidpnt, edgeDir + Math.PI / 2, True)  'beim erstversuch nur abgrenzungen berücksichtigen

        Dim triang2Int As New Geometry.Point2d()
        If Edge.Triangle1.Equals(TriangBase) Then
            triang2Int = getTriangleIntersectionPoint(Edge.Triangle2, edgeMidpnt, edgeDir + Math.PI / 2, True)
        Else
            triang2Int = getTriangleIntersectionPoint(Edge.Triangle1, edgeMidpnt, edgeDir + Math.PI / 2, True)
        End If

        Dim triang1IntZ As Double = Edge.Triangle1.Surface.FindElevationAtXY(triang1Int.X, triang1Int.Y)
        Dim triang2IntZ As Double = Edge.Triangle2.Surface.FindElevationAtXY(triang2Int.X, triang2Int.Y)

        Dim bVec1 As Geometry.Vector3d = edgeMidpnt.GetVectorTo(New Geometry.Point3d(triang1Int.X, triang1Int.Y, triang1IntZ))
        Dim bVec2 As Geometry.Vector3d = edgeMidpnt.GetVectorTo(New Geometry.Point3d(triang2Int.X, triang2Int.Y, triang2IntZ))

        ' The cosine comes from the dot product divided by the product of the vector lengths.
        Dim cosRatio As Double = (bVec1.X * bVec2.X + bVec1.Y * bVec2.Y + bVec1.Z * bVec2.Z) / (Math.Sqrt(bVec1.X * bVec1.X + bVec1.Y * bVec1.Y + bVec1.Z * bVec1.Z) * Math.Sqrt(bVec2.X * bVec2.X + bVec2.Y * bVec2.Y + bVec2.Z * bVec2.Z))
        ' Rounding to 8 decimals keeps values such as -1.0000000002 within Acos's domain, turning
        ' them into -1.
        Dim rAng As Double = Math.Round(cosRatio, 8)

        Return Math.Acos(rAng)

    End Function

    ''' <summary>
    ''' Returns the first triangle edge, checked in the order V1V2, V2V3, V3V1, that the plan ray
    ''' from Pnt crosses more than TolDist away, in RayDirection unless Extend is set. Returns the
    ''' origin if no edge qualifies. For example, triangle (0,0),(4,0),(0,4) with Pnt (1,1) and
    ''' direction 0: V1V2 is parallel, and V2V3 is hit at (3,1), which is ahead.
    ''' </summary>
    Friend Shared Function getTriangleIntersectionPoint(ByRef Triang As Civil.DatabaseServices.TinSurfaceTriangle, ByRef Pnt As Geometry.Point3d, ByVal RayDirection As Double, ByVal Extend As Boolean) As Geometry.Point2d

        Dim resPnt As Geometry.Point2d = Geometry.Point2d.Origin
        ' The direction is compared below with Vector2d.Angle (0 to 2π), so a direction turned by
        ' π or more (a backward roll) is brought into that range first.
        RayDirection -= 2 * Math.PI * Math.Floor(RayDirection / (2 * Math.PI))
        Dim Pnt2 As Geometry.Point2d = Pnt.Convert2d(pPlane)
        Dim tmpVecEndpnt As Geometry.Point2d = ISHCT_Math.getPolarPoint(Pnt, RayMaxLength, RayDirection).Convert2d(pPlane)

        ' Line2d is unbounded, so hits behind Pnt also come back; the angle test below rejects
        ' them.
        Dim tmpVec As New Geometry.Line2d(Pnt.Convert2d(pPlane), tmpVecEndpnt)
        ' All three vertices are flattened to plan, so the test ignores the triangle's slope.
        Dim V1 As Geometry.Point2d = Triang.Vertex1.Location.Convert2d(pPlane)
        Dim V2 As Geometry.Point2d = Triang.Vertex2.Location.Convert2d(pPlane)
        Dim V3 As Geometry.Point2d = Triang.Vertex3.Location.Convert2d(pPlane)

        'linie 1
        If resPnt.GetDistanceTo(Geometry.Point2d.Origin) = 0 Then

            Dim tmpLine1 As New Geometry.Line2d(V1, V2)
            Dim tmpInt As Geometry.Point2d = hasIntersection2D(tmpVec, tmpLine1)

            If tmpInt.GetDistanceTo(Geometry.Point2d.Origin) > 0 Then

                ' Skips the point the ray starts on, such as the exit point on the edge just
                ' crossed.
                If tmpInt.GetDistanceTo(Pnt2) > TolDist Then

                    'punkt mit richtung prüfen
                    ' The difference is taken within -π..π, so an exit at angle 0 matches a
                    ' direction just under a full turn.
                    Dim tmpDirAngBetween As Double = Math.Abs(Math.IEEERemainder(Pnt2.GetVectorTo(tmpInt).Angle - RayDirection, 2 * Math.PI))
                    ' Extend accepts a hit in either direction.
                    If Extend OrElse tmpDirAngBetween < TolAngle Then
                        resPnt = tmpInt
                    End If

                End If

            End If

        End If


        'linie 2
        If resPnt.GetDistanceTo(Geometry.Point2d.Origin) = 0 Then

            Dim tmpLine2 As New Geometry.Line2d(V2, V3)
            Dim tmpInt As Geometry.Point2d = hasIntersection2D(tmpVec, tmpLine2)

            If tmpInt.GetDistanceTo(Geometry.Point2d.Origin) > 0 Then

                If tmpInt.GetDistanceTo(Pnt2) > TolDist Then

                    'punkt mit richtung prüfen
                    Dim tmpDirAngBetween As Double = Math.Abs(Math.IEEERemainder(Pnt2.GetVectorTo(tmpInt).Angle - RayDirection, 2 * Math.PI))
                    If Extend OrElse tmpDirAngBetween < TolAngle Then
                        resPnt = tmpInt
                    End If

                End If

            End If

        End If

        'linie 3
        If resPnt.GetDistanceTo(Geometry.Point2d.Origin) = 0 Then

            Dim tmpLine3 As New Geometry.Line2d(V3, V1)
            Dim tmpInt As Geometry.Point2d = hasIntersection2D(tmpVec, tmpLine3)

            If tmpInt.GetDistanceTo(Geometry.Point2d.Origin) > 0 Then

                If tmpInt.GetDistanceTo(Pnt2) > TolDist Then

                    'punkt mit richtung prüfen
                    Dim tmpDirAngBetween As Double = Math.Abs(Math.IEEERemainder(Pnt2.GetVectorTo(tmpInt).Angle - RayDirection, 2 * Math.PI))
                    If Extend OrElse tmpDirAngBetween < TolAngle Then
                        resPnt = tmpInt
                    End If

                End If

            End If

        End If

        Return resPnt

    End Function

    ''' <summary>
    ''' Intersects two linear entities and returns the single hit if it lies within the bounding box
    ''' of Line2's points at parameters 0 and 1; otherwise it returns the origin. The box bounds are
    ''' inclusive, so a hit at a shared vertex counts for both edges, and the caller's edge order
    ''' decides which edge wins.
    ''' </summary>
    Private Shared Function hasIntersection2D(Line1 As Geometry.LinearEntity2d, Line2 As Geometry.LinearEntity2d) As Geometry.Point2d

        Dim IsInt As Boolean = False
        Dim IntPntz As Geometry.Point2d = Geometry.Point2d.Origin

        Dim tmpIntPnts = Line1.IntersectWith(Line2)
        ' An upper bound of 0 means exactly one point; parallel lines produce no result.
        If tmpIntPnts IsNot Nothing AndAlso tmpIntPnts.GetUpperBound(0) = 0 Then

            Dim tmpPnt As Geometry.Point2d = tmpIntPnts(0)
            ' IIf evaluates both branches and returns Object, and Val turns the chosen value back
            ' into a Double.
            Dim tmpX1_Min As Double = Val(IIf(Line2.EvaluatePoint(0).X < Line2.EvaluatePoint(1).X, Line2.EvaluatePoint(0).X, Line2.EvaluatePoint(1).X))
            Dim tmpY1_Min As Double = Val(IIf(Line2.EvaluatePoint(0).Y < Line2.EvaluatePoint(1).Y, Line2.EvaluatePoint(0).Y, Line2.EvaluatePoint(1).Y))
            Dim tmpX1_Max As Double = Val(IIf(Line2.EvaluatePoint(0).X > Line2.EvaluatePoint(1).X, Line2.EvaluatePoint(0).X, Line2.EvaluatePoint(1).X))
            Dim tmpY1_Max As Double = Val(IIf(Line2.EvaluatePoint(0).Y > Line2.EvaluatePoint(1).Y, Line2.EvaluatePoint(0).Y, Line2.EvaluatePoint(1).Y))

            If tmpPnt.X >= tmpX1_Min AndAlso tmpPnt.X <= tmpX1_Max AndAlso tmpPnt.Y >= tmpY1_Min AndAlso tmpPnt.Y <= tmpY1_Max Then

                IntPntz = tmpIntPnts(0)

            End If

        End If


        Return IntPntz

    End Function

End Class
