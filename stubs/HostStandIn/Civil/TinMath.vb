' Stand-in for the host CAD program's API (not the real library): triangle-mesh math behind the Civil surfaces.
'
' A TinMesh is a list of 3D points and triangles (vertex-index triples, stored counter-clockwise in
' plan). When a drawing file gives no triangles, a plain Delaunay triangulation (Bowyer-Watson,
' O(n^2), meant for small surfaces) of the points is made. Elevations are linear on each triangle.
' VolumeMath integrates the difference of two meshes exactly (piecewise linear over the overlay of
' both triangulations), optionally clipped to one boundary polygon.
Imports Autodesk.AutoCAD.Geometry

Namespace HostStandIn

    Friend Class TinMesh
        Friend Const Tol As Double = 0.000001
        Friend ReadOnly Pts As List(Of Point3d)
        Friend ReadOnly Tris As New List(Of Integer())
        Private ReadOnly edgeTris As New Dictionary(Of Long, List(Of Integer))
        Private ReadOnly boxes As New List(Of Double())

        Friend Sub New(points As IEnumerable(Of Point3d), triangles As IList(Of Integer()))
            Pts = points.ToList()
            Dim src As IEnumerable(Of Integer()) = If(triangles IsNot Nothing AndAlso triangles.Count > 0, triangles, Delaunay(Pts))
            For Each t In src
                Dim a = Pts(t(0)), b = Pts(t(1)), c = Pts(t(2))
                Dim cr = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
                If Math.Abs(cr) < 0.000000000001 Then Continue For
                Dim tri = If(cr > 0, New Integer() {t(0), t(1), t(2)}, New Integer() {t(0), t(2), t(1)})
                Dim k = Tris.Count
                Tris.Add(tri)
                boxes.Add(New Double() {Math.Min(a.X, Math.Min(b.X, c.X)), Math.Min(a.Y, Math.Min(b.Y, c.Y)), Math.Max(a.X, Math.Max(b.X, c.X)), Math.Max(a.Y, Math.Max(b.Y, c.Y))})
                For e = 0 To 2
                    Dim key = EdgeKey(tri(e), tri((e + 1) Mod 3))
                    If Not edgeTris.ContainsKey(key) Then edgeTris(key) = New List(Of Integer)
                    edgeTris(key).Add(k)
                Next
            Next
        End Sub

        Friend Shared Function EdgeKey(i As Integer, j As Integer) As Long
            Return CLng(Math.Min(i, j)) * 2147483648L + Math.Max(i, j)
        End Function

        Friend Shared Sub EdgeOf(key As Long, ByRef i As Integer, ByRef j As Integer)
            i = CInt(key \ 2147483648L)
            j = CInt(key Mod 2147483648L)
        End Sub

        ' Triangles on the edge i-j (one on the hull, two inside).
        Friend Function TrianglesOfEdge(i As Integer, j As Integer) As List(Of Integer)
            Dim l As List(Of Integer) = Nothing
            If edgeTris.TryGetValue(EdgeKey(i, j), l) Then Return l
            Return New List(Of Integer)
        End Function

        ' Signed plan distance of (x, y) to the left of a->b (positive inside a CCW triangle).
        Private Function Side(a As Point3d, b As Point3d, x As Double, y As Double) As Double
            Dim dx = b.X - a.X, dy = b.Y - a.Y
            Return (dx * (y - a.Y) - dy * (x - a.X)) / Math.Sqrt(dx * dx + dy * dy)
        End Function

        Friend Function FindTriangle(x As Double, y As Double) As Integer
            Dim best = -1, bestMin = Double.NegativeInfinity
            For k = 0 To Tris.Count - 1
                Dim bx = boxes(k)
                If x < bx(0) - Tol OrElse y < bx(1) - Tol OrElse x > bx(2) + Tol OrElse y > bx(3) + Tol Then Continue For
                Dim t = Tris(k)
                Dim m = Math.Min(Side(Pts(t(0)), Pts(t(1)), x, y), Math.Min(Side(Pts(t(1)), Pts(t(2)), x, y), Side(Pts(t(2)), Pts(t(0)), x, y)))
                If m >= -Tol AndAlso m > bestMin Then best = k : bestMin = m
                If bestMin > 0 Then Exit For
            Next
            Return best
        End Function

        Friend Function ElevationIn(k As Integer, x As Double, y As Double) As Double
            Dim t = Tris(k)
            Dim a = Pts(t(0)), b = Pts(t(1)), c = Pts(t(2))
            Dim det = (b.X - a.X) * (c.Y - a.Y) - (c.X - a.X) * (b.Y - a.Y)
            Dim u = ((x - a.X) * (c.Y - a.Y) - (c.X - a.X) * (y - a.Y)) / det
            Dim v = ((b.X - a.X) * (y - a.Y) - (x - a.X) * (b.Y - a.Y)) / det
            Return a.Z + u * (b.Z - a.Z) + v * (c.Z - a.Z)
        End Function

        ' Elevation at (x, y); throws when the point lies outside every triangle.
        Friend Function Elevation(x As Double, y As Double) As Double
            Dim k = FindTriangle(x, y)
            If k < 0 Then Throw New ArgumentException("The point lies outside the surface.")
            Return ElevationIn(k, x, y)
        End Function

        Friend Function Contains(x As Double, y As Double) As Boolean
            Return FindTriangle(x, y) >= 0
        End Function

        ' Edge nearest to (x, y) in plan, or -1 (as key) when none is within Tol * 10.
        Friend Function NearestEdge(x As Double, y As Double) As Long
            Dim best As Long = -1, bestD = Tol * 10
            For Each key In edgeTris.Keys
                Dim i, j As Integer
                EdgeOf(key, i, j)
                Dim d = SegDist(Pts(i), Pts(j), x, y)
                If d <= bestD Then best = key : bestD = d
            Next
            Return best
        End Function

        Private Shared Function SegDist(a As Point3d, b As Point3d, x As Double, y As Double) As Double
            Dim dx = b.X - a.X, dy = b.Y - a.Y
            Dim l2 = dx * dx + dy * dy
            Dim t = If(l2 > 0, Math.Max(0, Math.Min(1, ((x - a.X) * dx + (y - a.Y) * dy) / l2)), 0)
            Dim px = a.X + t * dx - x, py = a.Y + t * dy - y
            Return Math.Sqrt(px * px + py * py)
        End Function

        ' Drapes a plan polyline on the mesh: its vertices and every crossing with a triangle edge, in
        ' curve order, with the surface elevation; parts outside the surface are left out.
        Friend Function Drape(path As IList(Of Point3d)) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            For s = 0 To path.Count - 2
                Dim a = path(s), b = path(s + 1)
                Dim ts As New List(Of Double) From {0.0, 1.0}
                Dim rx = b.X - a.X, ry = b.Y - a.Y
                For Each key In edgeTris.Keys
                    Dim i, j As Integer
                    EdgeOf(key, i, j)
                    Dim p = Pts(i), q = Pts(j)
                    Dim sx = q.X - p.X, sy = q.Y - p.Y
                    Dim den = rx * sy - ry * sx
                    If Math.Abs(den) < 0.000000000001 * (Math.Abs(rx) + Math.Abs(ry)) * (Math.Abs(sx) + Math.Abs(sy)) OrElse den = 0 Then Continue For
                    Dim t = ((p.X - a.X) * sy - (p.Y - a.Y) * sx) / den
                    Dim u = ((p.X - a.X) * ry - (p.Y - a.Y) * rx) / den
                    If t >= 0 AndAlso t <= 1 AndAlso u >= -0.000000001 AndAlso u <= 1.000000001 Then ts.Add(t)
                Next
                For Each t In ts.OrderBy(Function(v) v)
                    Dim x = a.X + t * rx, y = a.Y + t * ry
                    Dim k = FindTriangle(x, y)
                    If k < 0 Then Continue For
                    Dim pt As New Point3d(x, y, ElevationIn(k, x, y))
                    If res.Count > 0 AndAlso Math.Abs(res(res.Count - 1).X - x) < 0.000000001 AndAlso Math.Abs(res(res.Count - 1).Y - y) < 0.000000001 Then Continue For
                    res.Add(pt)
                Next
            Next
            Return res
        End Function

        ' Closed outer (and inner) border loops as vertex-index lists, following the triangles' CCW order.
        Friend Function BorderLoops() As List(Of List(Of Integer))
            Dim nexts As New Dictionary(Of Integer, List(Of Integer))
            Dim count = 0
            For Each t In Tris
                For e = 0 To 2
                    Dim i = t(e), j = t((e + 1) Mod 3)
                    If edgeTris(EdgeKey(i, j)).Count = 1 Then
                        If Not nexts.ContainsKey(i) Then nexts(i) = New List(Of Integer)
                        nexts(i).Add(j) : count += 1
                    End If
                Next
            Next
            Dim loops As New List(Of List(Of Integer))
            While nexts.Count > 0
                Dim start = nexts.Keys.First()
                Dim lp As New List(Of Integer)
                Dim cur = start
                Do
                    lp.Add(cur)
                    Dim l = nexts(cur)
                    Dim nx = l(0)
                    l.RemoveAt(0)
                    If l.Count = 0 Then nexts.Remove(cur)
                    cur = nx
                Loop While cur <> start AndAlso nexts.ContainsKey(cur)
                loops.Add(lp)
            End While
            Return loops
        End Function

        ' Bowyer-Watson Delaunay triangulation of the plan points (duplicates in plan are skipped).
        Private Shared Function Delaunay(p As List(Of Point3d)) As List(Of Integer())
            Dim res As New List(Of Integer())
            If p.Count < 3 Then Return res
            Dim minX = p.Min(Function(q) q.X), maxX = p.Max(Function(q) q.X)
            Dim minY = p.Min(Function(q) q.Y), maxY = p.Max(Function(q) q.Y)
            Dim cx = (minX + maxX) / 2, cy = (minY + maxY) / 2
            Dim d = Math.Max(maxX - minX, maxY - minY) * 1000 + 1
            Dim xs As New List(Of Double), ys As New List(Of Double)
            For Each q In p
                xs.Add(q.X - cx) : ys.Add(q.Y - cy)
            Next
            Dim n = p.Count
            xs.AddRange({-d, d, 0}) : ys.AddRange({-d, -d, d})
            Dim tris As New List(Of Integer()) From {New Integer() {n, n + 1, n + 2}}
            Dim inCircle = Function(t As Integer(), x As Double, y As Double) As Boolean
                               Dim ax = xs(t(0)) - x, ay = ys(t(0)) - y, bx = xs(t(1)) - x, by = ys(t(1)) - y, qx = xs(t(2)) - x, qy = ys(t(2)) - y
                               Return (ax * ax + ay * ay) * (bx * qy - qx * by) - (bx * bx + by * by) * (ax * qy - qx * ay) + (qx * qx + qy * qy) * (ax * by - bx * ay) > 0
                           End Function
            For i = 0 To n - 1
                Dim dup = False
                For j = 0 To i - 1
                    If Math.Abs(xs(j) - xs(i)) < 0.000000001 AndAlso Math.Abs(ys(j) - ys(i)) < 0.000000001 Then dup = True : Exit For
                Next
                If dup Then Continue For
                Dim px = xs(i), py = ys(i)
                Dim bad = tris.Where(Function(t) inCircle(t, px, py)).ToList()
                Dim edges As New List(Of Integer())
                For Each t In bad
                    For e = 0 To 2
                        Dim a = t(e), b = t((e + 1) Mod 3)
                        Dim shared_ = bad.Any(Function(o) o IsNot t AndAlso o.Contains(a) AndAlso o.Contains(b))
                        If Not shared_ Then edges.Add(New Integer() {a, b})
                    Next
                Next
                tris.RemoveAll(Function(t) bad.Contains(t))
                For Each e In edges
                    tris.Add(New Integer() {e(0), e(1), i})
                Next
            Next
            For Each t In tris
                If t.All(Function(v) v < n) Then res.Add(t)
            Next
            Return res
        End Function
    End Class

    ' Exact cut/fill integration of (comparison - base) over the overlay of two meshes.
    Friend Module VolumeMath

        ' Keeps the part of the polygon where a*x + b*y + c >= 0 (one Sutherland-Hodgman step; a
        ' concave input gives zero-area bridges that do not change area integrals).
        Private Function ClipHalf(poly As List(Of Point2d), a As Double, b As Double, c As Double) As List(Of Point2d)
            Dim res As New List(Of Point2d)
            If poly.Count = 0 Then Return res
            For i = 0 To poly.Count - 1
                Dim p = poly(i), q = poly((i + 1) Mod poly.Count)
                Dim fp = a * p.X + b * p.Y + c, fq = a * q.X + b * q.Y + c
                If fp >= 0 Then res.Add(p)
                If (fp >= 0) <> (fq >= 0) Then
                    Dim t = fp / (fp - fq)
                    res.Add(New Point2d(p.X + t * (q.X - p.X), p.Y + t * (q.Y - p.Y)))
                End If
            Next
            Return res
        End Function

        ' Clips by a convex counter-clockwise polygon.
        Private Function ClipConvex(subject As List(Of Point2d), convex As List(Of Point2d)) As List(Of Point2d)
            Dim res = subject
            For i = 0 To convex.Count - 1
                Dim p = convex(i), q = convex((i + 1) Mod convex.Count)
                ' A near-zero edge (left by an earlier clip) has no usable direction.
                If Math.Abs(q.X - p.X) + Math.Abs(q.Y - p.Y) < 0.000000001 Then Continue For
                res = ClipHalf(res, -(q.Y - p.Y), q.X - p.X, (q.Y - p.Y) * p.X - (q.X - p.X) * p.Y)
                If res.Count < 3 Then Return New List(Of Point2d)
            Next
            Return res
        End Function

        ' Integral of f = a*x + b*y + c over the polygon (signed by its orientation).
        Private Function Integral(poly As List(Of Point2d), a As Double, b As Double, c As Double) As Double
            Dim s = 0.0
            For i = 1 To poly.Count - 2
                Dim p0 = poly(0), p1 = poly(i), p2 = poly(i + 1)
                Dim area = ((p1.X - p0.X) * (p2.Y - p0.Y) - (p2.X - p0.X) * (p1.Y - p0.Y)) / 2
                s += area * (a * (p0.X + p1.X + p2.X) / 3 + b * (p0.Y + p1.Y + p2.Y) / 3 + c)
            Next
            Return s
        End Function

        ' Plane z = a*x + b*y + c through a triangle (coordinates shifted by ox, oy).
        Private Function PlaneOf(m As TinMesh, k As Integer, ox As Double, oy As Double) As Double()
            Dim t = m.Tris(k)
            Dim p1 = m.Pts(t(0)), p2 = m.Pts(t(1)), p3 = m.Pts(t(2))
            Dim x1 = p1.X - ox, y1 = p1.Y - oy, x2 = p2.X - ox, y2 = p2.Y - oy, x3 = p3.X - ox, y3 = p3.Y - oy
            Dim det = (x2 - x1) * (y3 - y1) - (x3 - x1) * (y2 - y1)
            Dim a = ((p2.Z - p1.Z) * (y3 - y1) - (p3.Z - p1.Z) * (y2 - y1)) / det
            Dim b = ((x2 - x1) * (p3.Z - p1.Z) - (x3 - x1) * (p2.Z - p1.Z)) / det
            Return New Double() {a, b, p1.Z - a * x1 - b * y1}
        End Function

        Private Function TriPoly(m As TinMesh, k As Integer, ox As Double, oy As Double) As List(Of Point2d)
            Return m.Tris(k).Select(Function(i) New Point2d(m.Pts(i).X - ox, m.Pts(i).Y - oy)).ToList()
        End Function

        Friend Sub CutFill(baseMesh As TinMesh, compMesh As TinMesh, boundary As IList(Of Point2d), ByRef cut As Double, ByRef fill As Double)
            cut = 0 : fill = 0
            If baseMesh.Pts.Count = 0 OrElse compMesh.Pts.Count = 0 Then Return
            Dim ox = baseMesh.Pts(0).X, oy = baseMesh.Pts(0).Y
            Dim clip As List(Of Point2d) = Nothing
            Dim cb As Double() = Nothing
            If boundary IsNot Nothing AndAlso boundary.Count >= 3 Then
                clip = boundary.Select(Function(p) New Point2d(p.X - ox, p.Y - oy)).ToList()
                If Integral(clip, 0, 0, 1) < 0 Then clip.Reverse()
                cb = {clip.Min(Function(p) p.X), clip.Min(Function(p) p.Y), clip.Max(Function(p) p.X), clip.Max(Function(p) p.Y)}
            End If
            Dim bbox = Function(poly As List(Of Point2d)) New Double() {poly.Min(Function(p) p.X), poly.Min(Function(p) p.Y), poly.Max(Function(p) p.X), poly.Max(Function(p) p.Y)}
            Dim overlaps = Function(u As Double(), v As Double()) u(0) <= v(2) AndAlso v(0) <= u(2) AndAlso u(1) <= v(3) AndAlso v(1) <= u(3)
            Dim compBoxes = Enumerable.Range(0, compMesh.Tris.Count).Select(Function(k) bbox(TriPoly(compMesh, k, ox, oy))).ToList()
            For ka = 0 To baseMesh.Tris.Count - 1
                Dim ta = TriPoly(baseMesh, ka, ox, oy)
                Dim boxA = bbox(ta)
                If cb IsNot Nothing AndAlso Not overlaps(boxA, cb) Then Continue For
                Dim pa = PlaneOf(baseMesh, ka, ox, oy)
                For kb = 0 To compMesh.Tris.Count - 1
                    If Not overlaps(boxA, compBoxes(kb)) Then Continue For
                    Dim piece = ClipConvex(ta, TriPoly(compMesh, kb, ox, oy))
                    ' Triangles that only touch give a point or a sliver: no area, no usable clip window.
                    If piece.Count < 3 OrElse Integral(piece, 0, 0, 1) < 0.0000000001 Then Continue For
                    If clip IsNot Nothing Then piece = ClipConvex(clip, piece)
                    If piece.Count < 3 Then Continue For
                    Dim pb = PlaneOf(compMesh, kb, ox, oy)
                    Dim a = pb(0) - pa(0), b = pb(1) - pa(1), c = pb(2) - pa(2)
                    fill += Integral(ClipHalf(piece, a, b, c), a, b, c)
                    cut -= Integral(ClipHalf(piece, -a, -b, -c), a, b, c)
                Next
            Next
        End Sub

        ' Even-odd point-in-polygon test in plan.
        Friend Function Inside(poly As IList(Of Point2d), x As Double, y As Double) As Boolean
            Dim res = False
            Dim j = poly.Count - 1
            For i = 0 To poly.Count - 1
                If (poly(i).Y > y) <> (poly(j).Y > y) AndAlso x < (poly(j).X - poly(i).X) * (y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then res = Not res
                j = i
            Next
            Return res
        End Function
    End Module

End Namespace
