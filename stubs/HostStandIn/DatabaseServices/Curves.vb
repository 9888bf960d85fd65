' Stand-in for the host CAD program's API (not the real library): the curve classes (line, polylines, arc, circle, spline).
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module CurveHelp
        ' True when the plane is horizontal (normal along Z).
        Friend Function IsHorizontal(plane As Plane) As Boolean
            Dim n = plane.Normal
            Return Math.Abs(n.X) < 0.000000001 AndAlso Math.Abs(n.Y) < 0.000000001
        End Function

        ' Circle through three points in plan (centre Z from the first point).
        Friend Sub FitCircle(a As Point3d, b As Point3d, c As Point3d, ByRef center As Point3d, ByRef radius As Double)
            Dim d = 2 * (a.X * (b.Y - c.Y) + b.X * (c.Y - a.Y) + c.X * (a.Y - b.Y))
            If Math.Abs(d) < 1.0E-300 Then Throw New InvalidOperationException("eDegenerateGeometry: points are collinear")
            Dim a2 = a.X * a.X + a.Y * a.Y, b2 = b.X * b.X + b.Y * b.Y, c2 = c.X * c.X + c.Y * c.Y
            Dim ux = (a2 * (b.Y - c.Y) + b2 * (c.Y - a.Y) + c2 * (a.Y - b.Y)) / d
            Dim uy = (a2 * (c.X - b.X) + b2 * (a.X - c.X) + c2 * (b.X - a.X)) / d
            center = New Point3d(ux, uy, a.Z)
            radius = Math.Sqrt((a.X - ux) ^ 2 + (a.Y - uy) ^ 2)
        End Sub

        Friend Function PlanAngle(center As Point3d, p As Point3d) As Double
            Dim a = Math.Atan2(p.Y - center.Y, p.X - center.X)
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function
    End Module

    ' Parameter = distance from the start point (as the host does for lines).
    <DwgKind("LINE")>
    Public Class Line
        Inherits Curve

        Private mStart As Point3d
        Private mEnd As Point3d

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            mStart = pointer1
            mEnd = pointer2
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return mStart.DistanceTo(mEnd)
            End Get
        End Property

        ' Plan angle of the direction, 0 to 2 pi.
        Public ReadOnly Property Angle As Double
            Get
                Return PlanAngle(mStart, mEnd)
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Return New List(Of Point3d) From {mStart, mEnd}
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            If pts.Count <> 2 Then Throw New InvalidOperationException("eNotApplicable: a line has two points")
            mStart = pts(0)
            mEnd = pts(1)
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Return New Line(pts(0), pts(pts.Count - 1))
        End Function

        Friend Overrides Function ToPoly(param As Double) As Double
            Dim l = Length
            Return If(l = 0, 0, param / l)
        End Function

        Friend Overrides Function FromPoly(param As Double) As Double
            Return param * Length
        End Function

        Friend Overrides ReadOnly Property PolyPerParam As Double
            Get
                Dim l = Length
                Return If(l = 0, 0, 1 / l)
            End Get
        End Property

        Public Overrides Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            If Not extend OrElse Length = 0 Then Return MyBase.GetClosestPointTo(givenPoint, extend)
            Dim d = mStart.GetVectorTo(mEnd)
            Dim t = mStart.GetVectorTo(givenPoint).DotProduct(d) / d.DotProduct(d)
            Return mStart + d * t
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("start", mStart)
            r.Put("end", mEnd)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mStart = r.Pt("start")
            mEnd = r.Pt("end")
        End Sub
    End Class

    ' Lightweight polyline: 2D vertices at one elevation, straight segments, parameter = vertex index.
    <DwgKind("LWPOLYLINE")>
    Public Class Polyline
        Inherits Curve

        Private mVerts As New List(Of Point2d)
        Private mElevation As Double
        Private mClosed As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The bulge and both widths are ignored, so every segment stays straight and unwidened; in
        ''' AutoCAD a non-zero bulge makes the segment an arc and the widths are stored on the
        ''' vertex.
        ''' </summary>
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            mVerts.Insert(index, pt)
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return mVerts.Count
            End Get
        End Property

        Public Shadows Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Friend Overrides ReadOnly Property IsClosedPath As Boolean
            Get
                Return mClosed
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Return mVerts.Select(Function(v) New Point3d(v.X, v.Y, mElevation)).ToList()
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mVerts = pts.Select(Function(p) New Point2d(p.X, p.Y)).ToList()
            If pts.Count > 0 Then mElevation = pts(0).Z
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Dim c As New Polyline() With {.mClosed = closed}
            c.SetPts(pts)
            Return c
        End Function

        Friend Overrides Function NewProjected(pts As List(Of Point3d), plane As Plane) As Curve
            If IsHorizontal(plane) Then Return NewLike(pts, mClosed)
            Return New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(pts), mClosed)
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", String.Join(";", mVerts.Select(Function(v) DwgRecord.FormatPt(v))))
            If mElevation <> 0 Then r.Put("elev", mElevation)
            If mClosed Then r.Put("closed", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mVerts = r.Pts("pts").Select(Function(p) New Point2d(p.X, p.Y)).ToList()
            mElevation = r.Dbl("elev")
            mClosed = r.Bool("closed")
        End Sub
    End Class

    ' Heavy 2D polyline: vertices at one elevation (kept per vertex), parameter = vertex index.
    <DwgKind("POLYLINE2D", DxfName:="POLYLINE")>
    Public Class Polyline2d
        Inherits Curve

        Private mPts As New List(Of Point3d)
        Private mClosed As Boolean

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' The type, both widths and the bulges are ignored, so the vertices are always joined by
        ''' straight segments, whereas AutoCAD uses the bulges for arc segments and stores the
        ''' widths.
        ''' </summary>
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean, startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            For Each p As Point3d In vertices
                mPts.Add(New Point3d(p.X, p.Y, elevation))
            Next
            mClosed = closed
        End Sub

        Public Shadows Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Friend Overrides ReadOnly Property IsClosedPath As Boolean
            Get
                Return mClosed
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Return New List(Of Point3d)(mPts)
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mPts = New List(Of Point3d)(pts)
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Return New Polyline2d() With {.mPts = New List(Of Point3d)(pts), .mClosed = closed}
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", mPts)
            If mClosed Then r.Put("closed", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPts = r.Pts("pts")
            mClosed = r.Bool("closed")
        End Sub
    End Class

    ' 3D polyline: 3D vertices, straight segments, parameter = vertex index.
    <DwgKind("POLYLINE3D", DxfName:="POLYLINE")>
    Public Class Polyline3d
        Inherits Curve

        Private mPts As New List(Of Point3d)
        Private mClosed As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The type is ignored, so a spline-fit type still gives a plain polyline through the
        ''' vertices, unlike AutoCAD, which fits a spline for the spline types.
        ''' </summary>
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            For Each p As Point3d In vertices
                mPts.Add(p)
            Next
            mClosed = closed
        End Sub

        Public Shadows Property Closed As Boolean
            Get
                Return mClosed
            End Get
            Set(value As Boolean)
                mClosed = value
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return PolyMath.Length(mPts, mClosed)
            End Get
        End Property

        ' Vertices are not separate objects here; the id returned is Null.
        Public Function AppendVertex(vertexToAppend As PolylineVertex3d) As ObjectId
            mPts.Add(vertexToAppend.Position)
            Return ObjectId.Null
        End Function

        Friend Overrides ReadOnly Property IsClosedPath As Boolean
            Get
                Return mClosed
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Return New List(Of Point3d)(mPts)
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mPts = New List(Of Point3d)(pts)
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Return New Polyline3d() With {.mPts = New List(Of Point3d)(pts), .mClosed = closed}
        End Function

        ' Projected onto a horizontal plane it becomes a 2D polyline.
        Friend Overrides Function NewProjected(pts As List(Of Point3d), plane As Plane) As Curve
            If IsHorizontal(plane) Then Return New Polyline2d(Poly2dType.SimplePoly, New Point3dCollection(pts), If(pts.Count > 0, pts(0).Z, 0), mClosed, 0, 0, Nothing)
            Return NewLike(pts, mClosed)
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", mPts)
            If mClosed Then r.Put("closed", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPts = r.Pts("pts")
            mClosed = r.Bool("closed")
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Entity

        Private mPosition As Point3d

        Public Sub New(point As Point3d)
            mPosition = point
        End Sub

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property
    End Class

    ' Arc in the XY plane; parameter = angle (radians). Curve math runs on a fine polygon.
    <DwgKind("ARC")>
    Public Class Arc
        Inherits Curve

        Private mCenter As Point3d
        Private mRadius As Double
        Private mStart As Double
        Private mEnd As Double

        ''' <summary>
        ''' Only a non-public parameterless constructor exists here, whereas AutoCAD's Arc also has
        ''' public constructors.
        ''' </summary>
        Friend Sub New()
        End Sub

        Private ReadOnly Property Sweep As Double
            Get
                Dim s = mEnd - mStart
                While s <= 0
                    s += 2 * Math.PI
                End While
                Return s
            End Get
        End Property

        Private ReadOnly Property Segs As Integer
            Get
                ' Distances and lengths along the arc are measured on the chord polygon that Pts
                ' builds from these segments, not on the true arc as in AutoCAD, so they come out
                ' slightly short.
                Return Math.Max(8, CInt(Math.Ceiling(Sweep / (2 * Math.PI) * 1024)))
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Dim n = Segs, sw = Sweep
            Dim res As New List(Of Point3d)
            For i = 0 To n
                Dim a = mStart + sw * i / n
                res.Add(New Point3d(mCenter.X + mRadius * Math.Cos(a), mCenter.Y + mRadius * Math.Sin(a), mCenter.Z))
            Next
            Return res
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            FitCircle(pts(0), pts(pts.Count \ 2), pts(pts.Count - 1), mCenter, mRadius)
            Dim mid = PlanAngle(mCenter, pts(pts.Count \ 2))
            mStart = PlanAngle(mCenter, pts(0))
            mEnd = PlanAngle(mCenter, pts(pts.Count - 1))
            ' Keep the arc counterclockwise through the middle point.
            Dim m = mid - mStart, e = mEnd - mStart
            If m < 0 Then m += 2 * Math.PI
            If e < 0 Then e += 2 * Math.PI
            If m > e Then
                Dim t = mStart
                mStart = mEnd
                mEnd = t
            End If
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Dim c As New Arc()
            c.SetPts(pts)
            Return c
        End Function

        Friend Overrides Function ToPoly(param As Double) As Double
            Dim d = param - mStart
            While d < -0.000000001
                d += 2 * Math.PI
            End While
            While d > Sweep + 0.000000001 AndAlso d - 2 * Math.PI >= -0.000000001
                d -= 2 * Math.PI
            End While
            Return d / Sweep * Segs
        End Function

        Friend Overrides Function FromPoly(param As Double) As Double
            Return mStart + param * Sweep / Segs
        End Function

        Friend Overrides ReadOnly Property PolyPerParam As Double
            Get
                Return Segs / Sweep
            End Get
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("center", mCenter)
            r.Put("radius", mRadius)
            r.Put("start", mStart)
            r.Put("end", mEnd)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mCenter = r.Pt("center")
            mRadius = r.Dbl("radius")
            mStart = r.Dbl("start")
            mEnd = r.Dbl("end")
        End Sub
    End Class

    ' Circle in the XY plane; parameter = angle (radians). Curve math runs on a fine polygon.
    <DwgKind("CIRCLE")>
    Public Class Circle
        Inherits Curve

        ''' <summary>
        ''' Circle math likewise runs on a fixed 1024-chord polygon rather than the exact circle
        ''' AutoCAD uses, and only a non-public constructor exists, unlike AutoCAD's public ones.
        ''' </summary>
        Private Const Segs As Integer = 1024
        Private mCenter As Point3d
        Private mRadius As Double

        Friend Sub New()
        End Sub

        Friend Overrides ReadOnly Property IsClosedPath As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Dim res As New List(Of Point3d)
            For i = 0 To Segs - 1
                Dim a = 2 * Math.PI * i / Segs
                res.Add(New Point3d(mCenter.X + mRadius * Math.Cos(a), mCenter.Y + mRadius * Math.Sin(a), mCenter.Z))
            Next
            Return res
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            FitCircle(pts(0), pts(pts.Count \ 3), pts(2 * pts.Count \ 3), mCenter, mRadius)
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            If closed Then
                Dim c As New Circle()
                c.SetPts(pts)
                Return c
            End If
            Dim a As New Arc()
            a.SetPts(pts)
            Return a
        End Function

        Friend Overrides Function ToPoly(param As Double) As Double
            Return param / (2 * Math.PI) * Segs
        End Function

        Friend Overrides Function FromPoly(param As Double) As Double
            Return param * 2 * Math.PI / Segs
        End Function

        Friend Overrides ReadOnly Property PolyPerParam As Double
            Get
                Return Segs / (2 * Math.PI)
            End Get
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("center", mCenter)
            r.Put("radius", mRadius)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mCenter = r.Pt("center")
            mRadius = r.Dbl("radius")
        End Sub
    End Class

    ' Spline kept as its fit points joined by straight segments; parameter = fit point index.
    <DwgKind("SPLINE")>
    Public Class Spline
        Inherits Curve

        Private mPts As New List(Of Point3d)
        Private mClosed As Boolean

        ''' <summary>
        ''' Only a non-public constructor exists here, and the parameter is the fit point index,
        ''' whereas AutoCAD's Spline has public constructors and a parameter based on its knots.
        ''' </summary>
        Friend Sub New()
        End Sub

        Friend Overrides ReadOnly Property IsClosedPath As Boolean
            Get
                Return mClosed
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            Return New List(Of Point3d)(mPts)
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mPts = New List(Of Point3d)(pts)
        End Sub

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Return New Spline() With {.mPts = New List(Of Point3d)(pts), .mClosed = closed}
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", mPts)
            If mClosed Then r.Put("closed", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPts = r.Pts("pts")
            mClosed = r.Bool("closed")
        End Sub
    End Class

End Namespace
