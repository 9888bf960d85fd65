' Stand-in for the host CAD program's API (not the real library): polyline math shared by the curve classes.
'
' A polyline is a list of vertices plus a closed flag. The parameter of vertex i is i; segment i
' runs straight from vertex i to vertex i+1 (closed: the last segment returns to vertex 0).
' Distances are 3D arc lengths. Parameters or distances more than a tiny tolerance outside the
' curve throw ArgumentOutOfRangeException (as the host does); values just outside are clamped.
'
' OFFSET SIGN: a positive distance offsets to the RIGHT of the direction of travel (seen from
' above, i.e. looking down the Z axis), a negative distance to the LEFT. This follows the callers:
' trimCurve (ISHCT_Matten2.Centerline3D.vb) calls GetOffsetCurves(WidthR) "OffsetRight" and
' GetOffsetCurves(-WidthL) for the left side; createBahn (ISHCT_Matten2.Bahn.vb) shifts the centre by
' (OffSetR - OffSetL)/2 towards rotation - 90 degrees (the right side); drawAlignment
' (ISHCT_Matten.vb) builds side 1 with -Offset1 and side 2 with +Offset2.
Imports Autodesk.AutoCAD.Geometry

Namespace HostStandIn

    Public Module PolyMath

        Private Const ParamTol As Double = 0.000000001
        Private Const PointTol As Double = 0.00000001

        Public Function EndParam(pts As IList(Of Point3d), closed As Boolean) As Double
            If pts.Count = 0 Then Return 0
            Return If(closed, pts.Count, pts.Count - 1)
        End Function

        Private Function SegCount(pts As IList(Of Point3d), closed As Boolean) As Integer
            Return CInt(EndParam(pts, closed))
        End Function

        Private Function SegStart(pts As IList(Of Point3d), i As Integer) As Point3d
            Return pts(i Mod pts.Count)
        End Function

        Private Function SegEnd(pts As IList(Of Point3d), i As Integer) As Point3d
            Return pts((i + 1) Mod pts.Count)
        End Function

        Private Function SegLength(pts As IList(Of Point3d), i As Integer) As Double
            Return SegStart(pts, i).DistanceTo(SegEnd(pts, i))
        End Function

        Private Function CheckParam(pts As IList(Of Point3d), closed As Boolean, param As Double) As Double
            Dim e = EndParam(pts, closed)
            If param < -ParamTol * Math.Max(1, e) OrElse param > e + ParamTol * Math.Max(1, e) Then
                Throw New ArgumentOutOfRangeException("param", param, "Parameter is outside the curve.")
            End If
            Return Math.Max(0, Math.Min(e, param))
        End Function

        ' Segment index and fraction for a parameter (the end parameter belongs to the last segment).
        Private Sub Locate(pts As IList(Of Point3d), closed As Boolean, param As Double, ByRef seg As Integer, ByRef t As Double)
            Dim n = SegCount(pts, closed)
            param = CheckParam(pts, closed, param)
            If n = 0 Then
                seg = 0
                t = 0
                Return
            End If
            seg = Math.Min(CInt(Math.Floor(param)), n - 1)
            t = param - seg
        End Sub

        Public Function Length(pts As IList(Of Point3d), closed As Boolean) As Double
            Dim sum = 0.0
            For i = 0 To SegCount(pts, closed) - 1
                sum += SegLength(pts, i)
            Next
            Return sum
        End Function

        Public Function DistAtParam(pts As IList(Of Point3d), closed As Boolean, param As Double) As Double
            Dim seg As Integer, t As Double
            Locate(pts, closed, param, seg, t)
            Dim sum = 0.0
            For i = 0 To seg - 1
                sum += SegLength(pts, i)
            Next
            If SegCount(pts, closed) > 0 Then sum += t * SegLength(pts, seg)
            Return sum
        End Function

        Public Function ParamAtDist(pts As IList(Of Point3d), closed As Boolean, dist As Double) As Double
            Dim total = Length(pts, closed)
            Dim tol = PointTol * Math.Max(1, total)
            If dist < -tol OrElse dist > total + tol Then
                Throw New ArgumentOutOfRangeException("dist", dist, "Distance is outside the curve.")
            End If
            Dim n = SegCount(pts, closed)
            Dim acc = 0.0
            For i = 0 To n - 1
                Dim l = SegLength(pts, i)
                If dist <= acc + l OrElse i = n - 1 Then
                    If l = 0 Then Return i
                    Return i + Math.Max(0, Math.Min(1, (dist - acc) / l))
                End If
                acc += l
            Next
            Return 0
        End Function

        Public Function PointAtParam(pts As IList(Of Point3d), closed As Boolean, param As Double) As Point3d
            Dim seg As Integer, t As Double
            Locate(pts, closed, param, seg, t)
            If SegCount(pts, closed) = 0 Then Return pts(0)
            Return Lerp(SegStart(pts, seg), SegEnd(pts, seg), t)
        End Function

        Private Function Lerp(a As Point3d, b As Point3d, t As Double) As Point3d
            If t = 0 Then Return a
            If t = 1 Then Return b
            Return New Point3d(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, a.Z + (b.Z - a.Z) * t)
        End Function

        Public Function Tangent(pts As IList(Of Point3d), closed As Boolean, param As Double) As Vector3d
            Dim seg As Integer, t As Double
            Locate(pts, closed, param, seg, t)
            If SegCount(pts, closed) = 0 Then Return New Vector3d(0, 0, 0)
            Return SegStart(pts, seg).GetVectorTo(SegEnd(pts, seg))
        End Function

        ' Fraction along a->b of the point closest to p after both are projected along dir
        ' (dir zero-length: plain 3D closest point).
        Private Function ClosestFraction(a As Point3d, b As Point3d, p As Point3d, dir As Vector3d) As Double
            Dim d = a.GetVectorTo(b)
            Dim w = a.GetVectorTo(p)
            If dir.Length > 0 Then
                Dim u = dir.GetNormal()
                d = d.Add(u * -d.DotProduct(u))
                w = w.Add(u * -w.DotProduct(u))
            End If
            Dim dd = d.DotProduct(d)
            If dd = 0 Then Return 0
            Return Math.Max(0, Math.Min(1, w.DotProduct(d) / dd))
        End Function

        Private Function ClosestParam(pts As IList(Of Point3d), closed As Boolean, p As Point3d, dir As Vector3d) As Double
            Dim n = SegCount(pts, closed)
            If n = 0 Then Return 0
            Dim u = If(dir.Length > 0, dir.GetNormal(), New Vector3d(0, 0, 0))
            Dim best = Double.MaxValue, bestParam = 0.0
            For i = 0 To n - 1
                Dim a = SegStart(pts, i), b = SegEnd(pts, i)
                Dim t = ClosestFraction(a, b, p, dir)
                Dim v = Lerp(a, b, t).GetVectorTo(p)
                If u.Length > 0 Then v = v.Add(u * -v.DotProduct(u))
                Dim dist = v.Length
                If dist < best - PointTol Then
                    best = dist
                    bestParam = i + t
                End If
            Next
            Return bestParam
        End Function

        Public Function ParamAtPoint(pts As IList(Of Point3d), closed As Boolean, p As Point3d) As Double
            Return ClosestParam(pts, closed, p, New Vector3d(0, 0, 0))
        End Function

        Public Function ClosestPoint(pts As IList(Of Point3d), closed As Boolean, p As Point3d) As Point3d
            Return PointAtParam(pts, closed, ClosestParam(pts, closed, p, New Vector3d(0, 0, 0)))
        End Function

        ' The point on the curve that is closest to p when both are projected along dir.
        Public Function ClosestPointAlong(pts As IList(Of Point3d), closed As Boolean, p As Point3d, dir As Vector3d) As Point3d
            Return PointAtParam(pts, closed, ClosestParam(pts, closed, p, dir))
        End Function

        ' Pieces in parameter order. Split parameters are sorted and de-duplicated; for an open
        ' curve parameters at its ends make no empty piece; a closed curve split at k parameters
        ' gives k pieces (the last one runs across vertex 0 back to the first split parameter).
        ' With no usable parameter the single piece is a copy of the vertices (the caller keeps
        ' the closed flag).
        Public Function Split(pts As IList(Of Point3d), closed As Boolean, params As IEnumerable(Of Double)) As List(Of List(Of Point3d))
            Dim e = EndParam(pts, closed)
            Dim ps As New List(Of Double)
            For Each raw As Double In params.OrderBy(Function(x) x)
                Dim q = CheckParam(pts, closed, raw)
                If closed AndAlso q >= e - ParamTol Then q = 0
                If Not closed AndAlso (q <= ParamTol OrElse q >= e - ParamTol) Then Continue For
                If ps.Any(Function(x) Math.Abs(x - q) <= ParamTol) Then Continue For
                ps.Add(q)
            Next
            ps.Sort()
            Dim res As New List(Of List(Of Point3d))
            If ps.Count = 0 Then
                res.Add(pts.ToList())
                Return res
            End If
            If closed Then
                For k = 0 To ps.Count - 1
                    Dim a = ps(k)
                    Dim b = If(k < ps.Count - 1, ps(k + 1), ps(0) + e)
                    res.Add(Piece(pts, closed, a, b))
                Next
            Else
                Dim bounds As New List(Of Double) From {0.0}
                bounds.AddRange(ps)
                bounds.Add(e)
                For k = 0 To bounds.Count - 2
                    res.Add(Piece(pts, closed, bounds(k), bounds(k + 1)))
                Next
            End If
            Return res
        End Function

        ' Vertices from parameter a to parameter b (b may exceed the end parameter of a closed curve).
        Private Function Piece(pts As IList(Of Point3d), closed As Boolean, a As Double, b As Double) As List(Of Point3d)
            Dim e = EndParam(pts, closed)
            Dim wrap = Function(x As Double) If(x > e, x - e, x)
            Dim res As New List(Of Point3d) From {PointAtParam(pts, closed, wrap(a))}
            For i = CInt(Math.Floor(a)) + 1 To CInt(Math.Ceiling(b)) - 1
                If i > a + ParamTol AndAlso i < b - ParamTol Then res.Add(pts(i Mod pts.Count))
            Next
            res.Add(PointAtParam(pts, closed, wrap(b)))
            Return res
        End Function

        ' Plan offset (XY plane) with mitred corners; each vertex keeps its Z. Positive dist = to
        ' the right of the direction of travel. Vertices repeated in plan are merged first.
        ' Loops that a large offset creates at tight inner corners are not removed.
        Public Function Offset(pts As IList(Of Point3d), closed As Boolean, dist As Double) As List(Of Point3d)
            Dim v As New List(Of Point3d)
            For Each p As Point3d In pts
                If v.Count = 0 OrElse PlanDist(v(v.Count - 1), p) > PointTol Then v.Add(p)
            Next
            If closed AndAlso v.Count > 1 AndAlso PlanDist(v(0), v(v.Count - 1)) <= PointTol Then v.RemoveAt(v.Count - 1)
            Dim n = v.Count
            Dim res As New List(Of Point3d)
            If n < 2 Then Return v
            Dim segs = If(closed, n, n - 1)
            Dim normals(segs - 1) As Vector2d
            For i = 0 To segs - 1
                Dim a = v(i), b = v((i + 1) Mod n)
                Dim dx = b.X - a.X, dy = b.Y - a.Y
                Dim l = Math.Sqrt(dx * dx + dy * dy)
                normals(i) = New Vector2d(dy / l, -dx / l)
            Next
            For i = 0 To n - 1
                Dim prevSeg = If(i > 0, i - 1, If(closed, segs - 1, -1))
                Dim nextSeg = If(i < segs, i, -1)
                Dim off As Vector2d
                If prevSeg < 0 Then
                    off = normals(nextSeg) * dist
                ElseIf nextSeg < 0 Then
                    off = normals(prevSeg) * dist
                Else
                    Dim n1 = normals(prevSeg), n2 = normals(nextSeg)
                    Dim sx = n1.X + n2.X, sy = n1.Y + n2.Y
                    Dim c = 1 + n1.X * n2.X + n1.Y * n2.Y
                    If c < 0.000001 Then
                        off = n1 * dist
                    Else
                        off = New Vector2d(sx, sy) * (dist / c)
                    End If
                End If
                res.Add(New Point3d(v(i).X + off.X, v(i).Y + off.Y, v(i).Z))
            Next
            Return res
        End Function

        Private Function PlanDist(a As Point3d, b As Point3d) As Double
            Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
        End Function

        ' Crossings of two polylines, ordered along curve a. projDir Nothing: true 3D crossings
        ' (segments closer than a small tolerance); projDir given: crossings as seen along projDir
        ' (plan crossings for the Z axis). The points lie on curve a. Collinear overlaps give no points.
        Public Function Intersect(a As IList(Of Point3d), aClosed As Boolean, b As IList(Of Point3d), bClosed As Boolean, projDir As Vector3d?) As List(Of Point3d)
            Dim hits As New List(Of KeyValuePair(Of Double, Point3d))
            Dim pl As Plane = Nothing
            If projDir.HasValue Then pl = New Plane(Point3d.Origin, projDir.Value)
            For i = 0 To SegCount(a, aClosed) - 1
                Dim a0 = SegStart(a, i), a1 = SegEnd(a, i)
                For j = 0 To SegCount(b, bClosed) - 1
                    Dim b0 = SegStart(b, j), b1 = SegEnd(b, j)
                    Dim s As Double
                    Dim ok = If(pl Is Nothing, Cross3d(a0, a1, b0, b1, s), Cross2d(a0.Convert2d(pl), a1.Convert2d(pl), b0.Convert2d(pl), b1.Convert2d(pl), s))
                    If ok Then hits.Add(New KeyValuePair(Of Double, Point3d)(i + s, Lerp(a0, a1, s)))
                Next
            Next
            Dim res As New List(Of Point3d)
            For Each h As KeyValuePair(Of Double, Point3d) In hits.OrderBy(Function(x) x.Key)
                If Not res.Any(Function(q) q.DistanceTo(h.Value) <= PointTol) Then res.Add(h.Value)
            Next
            Return res
        End Function

        ' Crossing of the unbounded lines p + s * r and q + t * d; False when they are parallel
        ' (or a direction is zero).
        Friend Function LineCross(p As Point2d, r As Vector2d, q As Point2d, d As Vector2d, ByRef s As Double, ByRef t As Double) As Boolean
            Dim den = r.X * d.Y - r.Y * d.X
            Dim scale = r.Length * d.Length
            If scale = 0 OrElse Math.Abs(den) <= 0.000000000001 * scale Then Return False
            Dim w = p.GetVectorTo(q)
            s = (w.X * d.Y - w.Y * d.X) / den
            t = (w.X * r.Y - w.Y * r.X) / den
            Return True
        End Function

        Private Function Cross2d(p0 As Point2d, p1 As Point2d, q0 As Point2d, q1 As Point2d, ByRef s As Double) As Boolean
            Dim r = p0.GetVectorTo(p1), d = q0.GetVectorTo(q1), t As Double
            If Not LineCross(p0, r, q0, d, s, t) Then Return False
            Dim es = PointTol / r.Length, et = PointTol / d.Length
            If s < -es OrElse s > 1 + es OrElse t < -et OrElse t > 1 + et Then Return False
            s = Math.Max(0, Math.Min(1, s))
            Return True
        End Function

        Private Function Cross3d(p0 As Point3d, p1 As Point3d, q0 As Point3d, q1 As Point3d, ByRef s As Double) As Boolean
            Dim r = p0.GetVectorTo(p1), d = q0.GetVectorTo(q1), w = q0.GetVectorTo(p0)
            Dim aa = r.DotProduct(r), bb = r.DotProduct(d), cc = d.DotProduct(d)
            Dim dd = r.DotProduct(w), ee = d.DotProduct(w)
            Dim den = aa * cc - bb * bb
            If aa = 0 OrElse cc = 0 OrElse den <= 0.000000000001 * aa * cc Then Return False
            s = (bb * ee - cc * dd) / den
            Dim t = (aa * ee - bb * dd) / den
            Dim es = PointTol / Math.Sqrt(aa), et = PointTol / Math.Sqrt(cc)
            If s < -es OrElse s > 1 + es OrElse t < -et OrElse t > 1 + et Then Return False
            s = Math.Max(0, Math.Min(1, s))
            t = Math.Max(0, Math.Min(1, t))
            Return Lerp(p0, p1, s).DistanceTo(Lerp(q0, q1, t)) <= PointTol * 100
        End Function

        Public Function Transform(pts As IList(Of Point3d), m As Matrix3d) As List(Of Point3d)
            Return pts.Select(Function(p) m.Apply(p)).ToList()
        End Function

        ' Each vertex moved along dir onto the plane (GetProjectedCurve); dir parallel to the
        ' plane throws.
        Public Function ProjectOnPlane(pts As IList(Of Point3d), plane As Plane, dir As Vector3d) As List(Of Point3d)
            Dim n = plane.Normal
            Dim dn = dir.DotProduct(n)
            If Math.Abs(dn) < 0.000000000001 * dir.Length Then Throw New ArgumentException("Direction is parallel to the plane.")
            Return pts.Select(Function(p) p + dir * (-plane.Origin.GetVectorTo(p).DotProduct(n) / dn)).ToList()
        End Function

    End Module

End Namespace
