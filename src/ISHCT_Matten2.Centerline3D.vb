' Builds and reshapes centerline geometry that follows a TIN surface. Two generators turn a start
' point, a plan angle and a length limit into a point list. One samples a 3D polyline built from
' ISHCT_getDgmZ; the other walks triangle by triangle across the surface. The trimCurve overloads
' shorten a 2D base curve at cutting edges, roll-end points, a crossing curve or a given point,
' and the point overload hands growth past the end to extendCurveOnEndToMaxlen.
' extendCurveOnEndByLayer and extendCurveOnStart append surface-walk points from
' createCenterline3D_KD to a Polyline, using the shared ToleranceDist and pPlaneXY, and every
' routine here may replace the ByRef curve with a split piece.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Exception = System.Exception
Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Returns the points at each whole-number parameter of a 3D polyline made by ISHCT_getDgmZ
    ''' between StartPnt and a polar point at StartAng; when LengthMax is positive the polyline is
    ''' first cut at that 3D length, otherwise a 1000-unit probe is used without cutting.
    ''' </summary>
    Private Shared Function createCenterline3D_GE(ByRef StartPnt As Point3d, StartAng As Double, LengthMax As Double, ByRef Surf As TinSurface) As Point3dCollection
        createCenterline3D_GE = New Point3dCollection
        Dim _LengthMax As Double = LengthMax
        ' A zero or negative limit still needs a finite probe distance; the limit check below uses
        ' the original LengthMax, so this fallback never causes a cut.
        If _LengthMax <= 0 Then _LengthMax = 1000.0
        Dim pntTest As Point3d = ISHCT_Math.getPolarPoint(StartPnt, _LengthMax, StartAng)
        Dim ColPnts As Point3dCollection = ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, StartPnt, pntTest)
        Dim Crv As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, ColPnts, False)
        If Not Crv Is Nothing Then
            ' GetDistanceAtParameter(EndParam) is the polyline's full length measured in 3D, so
            ' elevation changes count toward LengthMax.
            If LengthMax > 0 AndAlso (Crv.GetDistanceAtParameter(Crv.EndParam) > LengthMax) Then
                ' Only the first piece returned by GetSplitCurves, from the start up to LengthMax,
                ' is kept.
                Dim ColParams As DoubleCollection = New DoubleCollection({Crv.GetParameterAtDistance(LengthMax)})
                Dim SplitCrvs As DBObjectCollection = Crv.GetSplitCurves(ColParams)
                Dim SplitCurve As Curve = SplitCrvs(0)
                Dim ParamEnd As Double = SplitCurve.EndParam
                ' The Double loop steps by 1.0, so only whole parameter values are sampled; for a
                ' simple 3D polyline these are its vertices.
                For ParamVal As Double = 0.0 To ParamEnd
                    createCenterline3D_GE.Add(SplitCurve.GetPointAtParameter(ParamVal))
                Next
            Else
                Dim ParamEnd As Double = Crv.EndParam
                For ParamVal As Double = 0.0 To ParamEnd
                    createCenterline3D_GE.Add(Crv.GetPointAtParameter(ParamVal))
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Walks from StartPnt across the surface triangles, adding a 3D point at each edge crossing,
    ''' until a boundary edge, a failed intersection or an accumulated 3D length reaching a positive
    ''' LengthMax stops it; any overshoot is then cut back to LengthMax. With LengthMax zero or less
    ''' the walk runs until a boundary or failure.
    ''' </summary>
    Private Shared Function createCenterline3D_KD(ByRef StartPnt As Point3d, StartAng As Double, LengthMax As Double, ByRef Surf As TinSurface) As Point3dCollection
        createCenterline3D_KD = New Point3dCollection
        Dim LengthCalc As Double = 0.0
        Dim lastInter As Point3d = New Point3d
        ' The start is lifted onto the surface so the first segment length is measured in 3D.
        Dim StartElev As Double = Surf.FindElevationAtXY(StartPnt.X, StartPnt.Y)
        Dim actPnt As Point3d = New Point3d(StartPnt.X, StartPnt.Y, StartElev)
        Dim Angle As Double = StartAng
        createCenterline3D_KD.Add(actPnt)

        Dim currentTriangle As TinSurfaceTriangle = Surf.FindTriangleAtXY(actPnt.X, actPnt.Y)
        ' A returned Point2d equal to the origin is treated throughout as no exit point found in
        ' the triangle.
        Dim InterPnt As Point2d = ISHCT_Matten.getTriangleIntersectionPoint(currentTriangle, actPnt, Angle, False)
        If InterPnt.GetDistanceTo(Point2d.Origin) > 0 Then
            Dim IntElev As Double = Surf.FindElevationAtXY(InterPnt.X, InterPnt.Y)
            Dim Intersec3D As Point3d = New Point3d(InterPnt.X, InterPnt.Y, IntElev)
            createCenterline3D_KD.Add(Intersec3D)
            LengthCalc += actPnt.DistanceTo(Intersec3D)
            lastInter = Intersec3D

            ' Each pass crosses one edge: it finds the neighbouring triangle, then the exit point
            ' of that triangle.
            While True
                If InterPnt.GetDistanceTo(Point2d.Origin) > 0 Then
                    Dim ActEdge As TinSurfaceEdge = Surf.FindEdgeAtXY(InterPnt.X, InterPnt.Y)
                    ' A boundary edge has only one triangle, so the walk ends there.
                    If (Not ActEdge.Triangle1 Is Nothing) AndAlso (Not ActEdge.Triangle2 Is Nothing) Then
                        ' Of the two triangles sharing the edge, the one that is not the current
                        ' one becomes the next.
                        Dim Triangle2Use As TinSurfaceTriangle = ActEdge.Triangle1
                        If (currentTriangle.Equals(Triangle2Use)) Then
                            Triangle2Use = ActEdge.Triangle2
                        End If
                        currentTriangle = Triangle2Use

                        ' The line is a temporary helper that is never added to the drawing; its
                        ' colour and weight do not affect the result.
                        Dim actLine As Line = New Line(actPnt, Intersec3D)
                        actLine.ColorIndex = 1
                        actLine.LineWeight = LineWeight.LineWeight070
                        ' Moving the line by its own vector makes it start at the crossing point
                        ' and continue one segment length further in the same 3D direction.
                        actLine.TransformBy(Matrix3d.Displacement(actPnt.GetVectorTo(Intersec3D)))

                        actPnt = Intersec3D
                        InterPnt = ISHCT_Matten.getTriangleIntersectionPoint(currentTriangle, actPnt, Angle, False)
                        If InterPnt.GetDistanceTo(Point2d.Origin) > 0 Then
                            ' The shifted line is rotated about the shared edge by PI minus the
                            ' angle from getAngBetweenTriangles, folding it toward the new
                            ' triangle's plane.
                            Dim AngBetweenTriangles As Double = Math.PI - ISHCT_Matten.getAngBetweenTriangles(ActEdge, currentTriangle)
                            ' Both rotation senses are tried because which one folds the line onto
                            ' the triangle is not known beforehand; reversing the axis vector
                            ' reverses the sense while the pivot stays Vertex1.
                            For _j As Integer = 0 To 1
                                Dim RotMat As Matrix3d
                                If _j = 0 Then
                                    RotMat = Matrix3d.Rotation(AngBetweenTriangles, ActEdge.Vertex1.Location.GetVectorTo(ActEdge.Vertex2.Location), ActEdge.Vertex1.Location)
                                Else
                                    RotMat = Matrix3d.Rotation(AngBetweenTriangles, ActEdge.Vertex2.Location.GetVectorTo(ActEdge.Vertex1.Location), ActEdge.Vertex1.Location)
                                End If
                                Dim LineRotated As Line = actLine.Clone
                                LineRotated.TransformBy(RotMat)
                                ' Line.Angle is the line's direction in the XY plane, so the next
                                ' exit point is searched along the rotated line's plan direction
                                ' rather than along Angle.
                                InterPnt = ISHCT_Matten.getTriangleIntersectionPoint(currentTriangle, LineRotated.StartPoint, LineRotated.Angle, False)
                                If InterPnt.GetDistanceTo(Point2d.Origin) > 0 Then
                                    IntElev = Surf.FindElevationAtXY(InterPnt.X, InterPnt.Y)
                                    Intersec3D = New Point3d(InterPnt.X, InterPnt.Y, IntElev)
                                    ' Gradient1 is the rotated line's rise over its 3D length;
                                    ' Gradient2 is the same ratio for the segment from its start
                                    ' to the surface point found, so a small difference means the
                                    ' rotation matches the triangle's slope.
                                    Dim Gradient1 As Double = (LineRotated.EndPoint.Z - LineRotated.StartPoint.Z) / LineRotated.Length
                                    Dim Gradient2 As Double = (Intersec3D.Z - LineRotated.StartPoint.Z) / Intersec3D.DistanceTo(LineRotated.StartPoint)
                                    Dim dGradVal As Double = Math.Abs(Gradient1 - Gradient2)
                                    ' Example: gradients 0.05 and 0.12 differ by 0.07 and the
                                    ' point is accepted; 0.05 and 0.2 differ by 0.15, so the other
                                    ' rotation is tried.
                                    If dGradVal < 0.1 Then
                                        createCenterline3D_KD.Add(Intersec3D)
                                        LengthCalc += lastInter.DistanceTo(Intersec3D)
                                        lastInter = Intersec3D
                                        ' Setting the counter past 1 ends the For loop after the
                                        ' first accepted rotation.
                                        _j = 99
                                    End If
                                End If
                                If Not LineRotated Is Nothing Then
                                    LineRotated.Dispose()
                                End If
                            Next
                        Else
                            ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Triangulierungsauswertung", True)
                            actLine.Dispose()
                            Exit While
                        End If
                        If Not actLine Is Nothing Then
                            actLine.Dispose()
                        End If
                    Else
                        Exit While
                    End If
                    ' LengthCalc already includes the crossing just added, so the walk can
                    ' overshoot LengthMax by up to one segment; the block after the loop removes
                    ' that excess.
                    If LengthMax > 0 AndAlso (LengthCalc >= LengthMax) Then
                        Exit While
                    End If
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Triangulierungsauswertung", True)
                    Exit While
                End If
            End While
        End If
        ' Trimming runs only with a positive limit, an overshoot beyond ToleranceDist and a
        ' non-zero walked length.
        If LengthMax < LengthCalc Then
            If LengthMax > 0 AndAlso Math.Abs(LengthMax - LengthCalc) > ToleranceDist AndAlso LengthCalc > 0 Then
                Do While Math.Abs(LengthMax - LengthCalc) > ToleranceDist
                    Dim RestLen As Double = Math.Abs(LengthMax - LengthCalc)
                    Dim PreLastPnt As Point3d = createCenterline3D_KD.Item(createCenterline3D_KD.Count - 2)
                    Dim LastPnt As Point3d = createCenterline3D_KD.Item(createCenterline3D_KD.Count - 1)
                    Dim VecCalc As Vector3d = PreLastPnt.GetVectorTo(LastPnt)
                    ' Example: LengthMax 10, LengthCalc 12.5. A last segment of 1 is shorter than
                    ' the 2.5 excess, so its end point is dropped and LengthCalc becomes 11.5; the
                    ' loop then repeats on the new last segment.
                    If VecCalc.Length < RestLen Then
                        createCenterline3D_KD.RemoveAt(createCenterline3D_KD.Count - 1)
                        LengthCalc -= VecCalc.Length
                    Else
                        ' Example: a last segment of 4 with 2.5 excess keeps 1.5 of it in the same
                        ' 3D direction, and LengthCalc becomes exactly 10, ending the loop.
                        Dim VecNew As Vector3d = (VecCalc / VecCalc.Length) * (VecCalc.Length - RestLen)
                        createCenterline3D_KD.RemoveAt(createCenterline3D_KD.Count - 1)
                        createCenterline3D_KD.Add(PreLastPnt + VecNew)
                        LengthCalc -= RestLen
                    End If
                Loop
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the qualifying hit with any cutting edge and cuts BaseCurve2D there, pushed further
    ''' along by how far the longer of the right and left offset curves still runs before that edge;
    ''' the hit edge's layer is returned through RetCuttingEdgeLayername.
    ''' </summary>
    Private Shared Sub trimCurve(ByRef BaseCurve2D As Curve, ByRef CuttingEdges2D As DBObjectCollection, MinLen As Double, WidthR As Double, WidthL As Double, ByRef RetCuttingEdgeLayername As String)
        If Not CuttingEdges2D Is Nothing AndAlso CuttingEdges2D.Count > 0 Then
            Dim actEndPnt As Point3d = BaseCurve2D.GetPointAtParameter(BaseCurve2D.EndParam)
            Dim actStableMinLen As New Double
            actStableMinLen = Double.MaxValue
            Dim actStableParam As New Double
            actStableParam = Double.MaxValue
            Dim ActCuttingEdge As Curve = Nothing
            ' An edge whose intersection throws is skipped by the empty Catch, so one bad edge
            ' does not stop the search.
            For Each CuttingEdge As Curve In CuttingEdges2D
                Dim Colintersec As Point3dCollection = New Point3dCollection
                Try
                    BaseCurve2D.IntersectWith(CuttingEdge, Intersect.OnBothOperands, Colintersec, IntPtr.Zero, IntPtr.Zero)
                    If (Not Colintersec Is Nothing) AndAlso (Colintersec.Count > 0) Then
                        For Each Pnt As Point3d In Colintersec
                            Dim ActLenTracoStart As Double = ModuleMatten.getLengthTracoStart(BaseCurve2D, Pnt)
                            ' Only hits whose getLengthTracoStart value exceeds MinLen compete,
                            ' and the smallest such value wins across all edges.
                            If ActLenTracoStart > MinLen AndAlso ActLenTracoStart < actStableMinLen Then
                                actStableMinLen = ActLenTracoStart
                                ' The curve parameter at the hit, not a length.
                                actStableParam = BaseCurve2D.GetParameterAtDistance(ActLenTracoStart)
                                ActCuttingEdge = CuttingEdge
                                actEndPnt = Pnt
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
            Next
            ' The MaxValue sentinel survives only when no hit qualified, in which case the curve
            ' and the layer name stay unchanged.
            If actStableMinLen < Double.MaxValue / 2 Then
                RetCuttingEdgeLayername = ActCuttingEdge.Layer
                ' The curve is split at the hit parameter and the start piece is measured, giving
                ' the distance along the curve to the hit.
                Dim actStableMaxLenOrignal As Double = CType(BaseCurve2D.GetSplitCurves(New DoubleCollection({actStableParam}))(0), Curve).GetDistanceAtParameter(CType(BaseCurve2D.GetSplitCurves(New DoubleCollection({actStableParam}))(0), Curve).EndParam)
                Dim actMaxLen As Double = 0.0

                Try

                    ' The right offset is cut at its hit with the chosen edge nearest the offset's
                    ' start; with no hit its full length is used, and any exception leaves
                    ' actMaxLen at 0.
                    If WidthR > 0.0 Then
                        Dim OffsetRight As Curve = CType(BaseCurve2D.GetOffsetCurves(WidthR)(0), Curve)
                        Dim Colintersec As Point3dCollection = New Point3dCollection
                        OffsetRight.IntersectWith(ActCuttingEdge, Intersect.OnBothOperands, Colintersec, IntPtr.Zero, IntPtr.Zero)
                        If (Not Colintersec Is Nothing) AndAlso (Colintersec.Count > 0) Then
                            Dim OriginPnt As Point3d = OffsetRight.StartPoint
                            Dim ColPnts As Point3dCollection = New Point3dCollection
                            ColPnts.Add(ISHCT_Math.getNearestPntFromCollection(OriginPnt, Colintersec))
                            OffsetRight = CType(OffsetRight.GetSplitCurves(ColPnts)(0), Curve)
                        End If

                        actMaxLen = OffsetRight.GetDistanceAtParameter(OffsetRight.EndParam)
                    End If
                Catch ex As Exception
                    actMaxLen = 0.0
                End Try
                Dim actMaxLenRevers As Double = 0.0
                Try
                    If WidthL > 0.0 Then
                        ' The left offset uses a negative distance so it lies on the opposite
                        ' side; failures leave actMaxLenRevers at 0.
                        Dim OffsetLeft As Curve = CType(BaseCurve2D.GetOffsetCurves(-WidthL)(0), Curve)
                        Dim Colintersec As Point3dCollection = New Point3dCollection
                        OffsetLeft.IntersectWith(ActCuttingEdge, Intersect.OnBothOperands, Colintersec, IntPtr.Zero, IntPtr.Zero)
                        If (Not Colintersec Is Nothing) AndAlso (Colintersec.Count > 0) Then
                            Dim OriginPnt As Point3d = OffsetLeft.StartPoint
                            Dim ColPnts As Point3dCollection = New Point3dCollection
                            ColPnts.Add(ISHCT_Math.getNearestPntFromCollection(OriginPnt, Colintersec))
                            OffsetLeft = CType(OffsetLeft.GetSplitCurves(ColPnts)(0), Curve)
                        End If
                        actMaxLenRevers = OffsetLeft.GetDistanceAtParameter(OffsetLeft.EndParam)
                    End If
                Catch ex As Exception

                End Try

                ' Example: hit at 50 along the curve, right offset reaches the edge after 53, left
                ' after 48; the larger, 53, exceeds 50, so the extension is 3. Equal offset
                ' lengths, or both at most 50, give no extension.
                Dim ExtendOffsetDIst As Double = 0.0
                If actMaxLenRevers > actMaxLen Then
                    If actMaxLenRevers > actStableMaxLenOrignal Then
                        ExtendOffsetDIst = actMaxLenRevers - actStableMaxLenOrignal
                    End If
                ElseIf actMaxLen > actMaxLenRevers Then
                    If actMaxLen > actStableMaxLenOrignal Then
                        ExtendOffsetDIst = actMaxLen - actStableMaxLenOrignal
                    End If
                End If


                Dim actMaxLenOrignalPostOffset As Double = actStableMaxLenOrignal + ExtendOffsetDIst

                ' If the target length exceeds the curve's own length, the curve is left uncut.
                If actMaxLenOrignalPostOffset <= BaseCurve2D.GetDistanceAtParameter(BaseCurve2D.EndParam) Then
                    Dim ParamValAtDist As Double = BaseCurve2D.GetParameterAtDistance(actMaxLenOrignalPostOffset)
                    Dim ColSplitcurve = BaseCurve2D.GetSplitCurves(New DoubleCollection({ParamValAtDist}))
                    ' Only the piece from the start to the target length replaces the caller's
                    ' curve.
                    BaseCurve2D = ColSplitcurve(0)
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' For each roll-end point, uses its side of BaseCurve2D and its distance to the curve to
    ''' decide whether it lies within the item's offsets, and if so cuts or extends the curve at it
    ''' by BaseItem.ExtendAtBlock. Each cut changes the curve tested for the next point, so point
    ''' order matters.
    ''' </summary>
    Private Shared Sub trimCurve(ByRef BaseCurve2D As Curve, ByRef BaseItem As myBaseBlockInfo, ByRef CuttingPoints2DForRollEnd As Point3dCollection)
        If Not CuttingPoints2DForRollEnd Is Nothing AndAlso CuttingPoints2DForRollEnd.Count > 0 Then
            For Each CuttingPoint As Point3d In CuttingPoints2DForRollEnd
                Dim CuttingPointZ0 As Point3d = New Point3d(CuttingPoint.X, CuttingPoint.Y, 0.0)
                ' Points that coincide in plan with the item's own point are ignored.
                If (BaseItem.PntZ0.DistanceTo(CuttingPointZ0) > ToleranceDist) Then
                    Dim PntTrimCurve As Point3d = BaseCurve2D.GetClosestPointTo(CuttingPointZ0, False)
                    Dim DistToTrimCurve As Double = CuttingPointZ0.DistanceTo(PntTrimCurve)

                    ' A point farther than the combined left and right offsets is skipped before
                    ' its side is worked out.
                    If DistToTrimCurve <= (BaseItem.pOffsetL + BaseItem.pOffsetR) Then
                        Dim Vec1 = BaseCurve2D.GetFirstDerivative(PntTrimCurve)
                        Dim Vec2 = PntTrimCurve.GetVectorTo(CuttingPointZ0)
                        ' GetAngleTo with the Z axis as reference gives the counter-clockwise
                        ' angle from the tangent to the point, from 0 up to 2 PI, so values below
                        ' PI put the point left of the direction of travel and values above PI to
                        ' the right.
                        Dim AngT As Double = Vec1.GetAngleTo(Vec2, Vector3d.ZAxis)
                        If (AngT > (2 * Math.PI)) Then
                            Debug.Print("sollte nicht sein1")
                        ElseIf (AngT < 0) Then
                            Debug.Print("Sollte nicht sein2")
                        ElseIf (AngT < Math.PI) Then
                            If DistToTrimCurve < BaseItem.pOffsetL Then
                                trimCurve(BaseCurve2D, CuttingPoint, BaseItem.ExtendAtBlock)
                            End If
                        ElseIf AngT > Math.PI Then
                            ' A right point may lie exactly at pOffsetR.
                            If DistToTrimCurve <= BaseItem.pOffsetR Then
                                trimCurve(BaseCurve2D, CuttingPoint, BaseItem.ExtendAtBlock)
                            End If
                        Else
                            ' An angle of exactly PI means the point lies on the tangent line
                            ' behind, so it counts only when practically on the curve.
                            If DistToTrimCurve <= ToleranceDist Then
                                trimCurve(BaseCurve2D, CuttingPoint, BaseItem.ExtendAtBlock)
                            End If
                        End If
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Cuts BaseCurve2D at its intersection with crossingCurve that has the lowest parameter and
    ''' keeps the part from the start; with no intersection the curve is unchanged.
    ''' </summary>
    Private Shared Sub trimCurve(ByRef BaseCurve2D As Curve, ByRef crossingCurve As Curve)
        If Not crossingCurve Is Nothing Then
            Dim Colintersec As Point3dCollection = New Point3dCollection
            BaseCurve2D.IntersectWith(crossingCurve, Intersect.OnBothOperands, Colintersec, IntPtr.Zero, IntPtr.Zero)

            If (Not Colintersec Is Nothing) AndAlso (Colintersec.Count > 0) Then
                Dim actStableParam As Double = Double.MaxValue

                For Each Pnt As Point3d In Colintersec
                    Dim actParam As Double = BaseCurve2D.GetParameterAtPoint(Pnt)
                    ' Clamping keeps a parameter reported past the end within the curve's range
                    ' before splitting.
                    If actParam > BaseCurve2D.EndParam Then actParam = BaseCurve2D.EndParam
                    If actParam < actStableParam Then actStableParam = actParam
                Next
                If actStableParam < Double.MaxValue / 2 Then
                    Dim Splitcurve = BaseCurve2D.GetSplitCurves(New DoubleCollection({actStableParam}))
                    BaseCurve2D = CType(Splitcurve(0), Curve)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Moves the curve's end to ExtendAtPnt beyond the point on the curve closest to Pnt, measured
    ''' along the curve; without a positive extension the curve is cut at that closest point.
    ''' </summary>
    Private Shared Sub trimCurve(ByRef BaseCurve2D As Curve, Pnt As Point3d, ExtendAtPnt As Double)
        Dim LenStart As Double = BaseCurve2D.GetDistAtPoint(BaseCurve2D.GetClosestPointTo(Pnt, False))
        If ExtendAtPnt > 0.0 Then
            ' Example: curve length 100, closest point at 40; an extension of 5 cuts at 45, while
            ' an extension of 70 gives 110 and the end is extended straight by 10.
            Dim newLen As Double = LenStart + ExtendAtPnt
            If newLen > BaseCurve2D.GetDistanceAtParameter(BaseCurve2D.EndParam) Then
                extendCurveOnEndToMaxlen(BaseCurve2D, newLen)
            ElseIf newLen = BaseCurve2D.GetDistanceAtParameter(BaseCurve2D.EndParam) Then
                'nix machen- Länge ist genau erreicht
            Else
                Dim pnt2Use As Point3d = BaseCurve2D.GetPointAtDist(newLen)
                ' The recursive call with zero extension performs the split at the target point.
                trimCurve(BaseCurve2D, pnt2Use, 0.0)
            End If
        Else
            ' The closest point is taken on the curve itself, not on its extension, so a point
            ' beyond the end splits at the end.
            Dim actParam As Double = BaseCurve2D.GetParameterAtPoint(BaseCurve2D.GetClosestPointTo(Pnt, False))
            Dim Splitcurve = BaseCurve2D.GetSplitCurves(New DoubleCollection({actParam}))
            BaseCurve2D = Splitcurve(0)
        End If

    End Sub

    ''' <summary>
    ''' Reads the digits at the end of the layer name as a length in thousandths, traces that length
    ''' over the surface from the curve's end along its end direction, and appends the traced points
    ''' as 2D vertices; only a Polyline is extended.
    ''' </summary>
    Private Shared Sub extendCurveOnEndByLayer(ByRef BaseCurve2D As Curve, ByRef Surf As TinSurface, ByRef CuttingEdgeLayerName As String)
        Dim RoundLen As Double = 0.0
        If Not String.IsNullOrEmpty(CuttingEdgeLayerName) Then
            Dim ActLayerValue As String = ""
            ' Characters are read from the end backwards and collection stops at the first
            ' non-digit, so "A12B345" yields "345" and 0.345, while a name ending in a letter
            ' yields no extension.
            For _k As Integer = CuttingEdgeLayerName.Length To 1 Step -1
                Dim ActChar As String = Mid(CuttingEdgeLayerName, _k, 1)
                If "0123456789".IndexOf(ActChar) >= 0 Then
                    ActLayerValue = ActChar & ActLayerValue
                Else
                    Exit For
                End If
            Next
            If ActLayerValue.Length > 0 Then
                RoundLen = Val(ActLayerValue) / 1000.0
            End If
        End If
        If RoundLen > 0 Then
            Dim LastPnt As Point3d = BaseCurve2D.EndPoint
            ' The end tangent's angle in pPlaneXY is the plan direction the surface walk continues
            ' in.
            Dim ActAngEnd As Double = BaseCurve2D.GetFirstDerivative(BaseCurve2D.EndPoint).AngleOnPlane(pPlaneXY)
            Dim ColRoundPnts As Point3dCollection = createCenterline3D_KD(LastPnt, ActAngEnd, RoundLen, Surf)
            If Not ColRoundPnts Is Nothing AndAlso ColRoundPnts.Count > 0 Then
                Select Case BaseCurve2D.GetType.Name
                    Case GetType(Polyline).Name
                        Dim ActPolyline As Polyline = BaseCurve2D
                        If Not ActPolyline.IsWriteEnabled Then BaseCurve2D.UpgradeOpen()
                        For Each RoundPnt As Point3d In ColRoundPnts
                            Dim RoundPntZ0 As Point3d = New Point3d(RoundPnt.X, RoundPnt.Y, 0.0)
                            ' Each point is compared with the current end, which moves as vertices
                            ' are added, so the first traced point, lying at the end in plan, and
                            ' consecutive duplicates are skipped.
                            If ActPolyline.EndPoint.DistanceTo(RoundPntZ0) > ToleranceDist Then
                                Dim RoundPnt2D As Point2d = New Point2d(RoundPnt.X, RoundPnt.Y)
                                ' Vertices are flattened to 2D, so on sloping ground the polyline
                                ' gains less than the traced 3D length.
                                ActPolyline.AddVertexAt(ActPolyline.NumberOfVertices, RoundPnt2D, 0.0, 0.0, 0.0)
                            End If
                        Next
                    Case Else
                        MsgBox("Unbekannter Objekttyp '" & BaseCurve2D.GetType.Name & "' für 'extendCurveOnEndByLayer'", vbApplicationModal)
                End Select
            End If

        End If


    End Sub

    ''' <summary>
    ''' Traces ExtendLength over the surface from the start point in the reverse of the start
    ''' tangent and prepends the traced points to a Polyline; other curve types only raise a
    ''' message.
    ''' </summary>
    Private Shared Sub extendCurveOnStart(ByRef BaseCurve2D As Curve, ByRef Surf As TinSurface, ExtendLength As Double)
        If ExtendLength > 0 Then
            Dim StartPnt As Point3d = BaseCurve2D.StartPoint
            ' Adding PI points the walk away from the curve instead of back along it.
            Dim ActAngStart As Double = BaseCurve2D.GetFirstDerivative(BaseCurve2D.StartPoint).AngleOnPlane(pPlaneXY) + Math.PI
            Dim ColRoundPnts As Point3dCollection = createCenterline3D_KD(StartPnt, ActAngStart, ExtendLength, Surf)
            If Not ColRoundPnts Is Nothing AndAlso ColRoundPnts.Count > 0 Then
                Select Case BaseCurve2D.GetType.Name
                    Case GetType(Polyline).Name
                        Dim ActPolyline As Polyline = BaseCurve2D
                        If Not ActPolyline.IsWriteEnabled Then BaseCurve2D.UpgradeOpen()
                        For _i As Integer = 0 To ColRoundPnts.Count - 1
                            Dim RoundPntZ0 As Point3d = New Point3d(ColRoundPnts(_i).X, ColRoundPnts(_i).Y, 0.0)
                            If ActPolyline.StartPoint.DistanceTo(RoundPntZ0) > ToleranceDist Then
                                Dim RoundPnt2D As Point2d = New Point2d(ColRoundPnts(_i).X, ColRoundPnts(_i).Y)
                                ' Inserting each point at index 0 in trace order puts the farthest
                                ' point first, so vertices still run from the new start toward the
                                ' old one, and each point is compared with the vertex inserted
                                ' just before it.
                                ActPolyline.AddVertexAt(0, RoundPnt2D, 0.0, 0.0, 0.0)
                            End If
                        Next
                    Case Else
                        MsgBox("Unbekannter Objekttyp '" & BaseCurve2D.GetType.Name & "' für 'extendCurveOnStart'", vbApplicationModal)
                End Select
            End If

        End If


    End Sub

    ''' <summary>
    ''' Adds one straight vertex along the end tangent so the curve's length reaches MaxLen; curves
    ''' already that long, or Nothing, are left alone.
    ''' </summary>
    Private Shared Sub extendCurveOnEndToMaxlen(ByRef CurveToExtend As Curve, MaxLen As Double)
        If CurveToExtend Is Nothing Then Exit Sub
        If CurveToExtend.GetDistanceAtParameter(CurveToExtend.EndParam) >= MaxLen Then Exit Sub

        Dim Vec2Polyline As Vector3d = CurveToExtend.GetFirstDerivative(CurveToExtend.EndParam)
        ' The cast throws for any curve that is not a Polyline.
        Dim ActPolyline As Polyline = CType(CurveToExtend, Polyline)

        Dim ActLenPolyline As Double = CurveToExtend.GetDistanceAtParameter(CurveToExtend.EndParam)
        ' The tangent is scaled to unit length and then to the missing length; with length 100 and
        ' MaxLen 110 the new vertex lies 10 units past the end.
        Dim NewPnt As Point3d = CurveToExtend.EndPoint + (Vec2Polyline * (MaxLen - ActLenPolyline) * (1.0 / Vec2Polyline.Length))
        ActPolyline.AddVertexAt(ActPolyline.NumberOfVertices, New Point2d(NewPnt.X, NewPnt.Y), 0.0, 0.0, 0.0)
    End Sub


End Class
