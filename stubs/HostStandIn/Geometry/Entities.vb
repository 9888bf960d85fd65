' Stand-in for the host CAD program's API (not the real library): planes, 2D lines and 3D curves.
Namespace Autodesk.AutoCAD.Geometry

    Public MustInherit Class Entity2d
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Entity3d
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' A plane with an origin, a unit normal and two unit in-plane axes (right-handed).
    ' Plane(origin, normal) takes as X axis the world X axis projected onto the plane (the world
    ' Y axis when the normal is nearly parallel to X), so the XY plane has the world X and Y axes.
    Public Class Plane
        Inherits Entity3d

        Friend ReadOnly Origin As Point3d
        Friend ReadOnly XAxis As Vector3d
        Friend ReadOnly YAxis As Vector3d
        Private ReadOnly mNormal As Vector3d

        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub

        Public Sub New(origin As Point3d, normal As Vector3d)
            Me.Origin = origin
            mNormal = normal.GetNormal()
            Dim n = mNormal
            Dim w = If(Math.Abs(n.X) < 0.99, Vector3d.XAxis, Vector3d.YAxis)
            XAxis = w.Add(n * -w.DotProduct(n)).GetNormal()
            YAxis = n.CrossProduct(XAxis).GetNormal()
        End Sub

        Public Sub New(origin As Point3d, uAxis As Vector3d, vAxis As Vector3d)
            Me.Origin = origin
            mNormal = uAxis.CrossProduct(vAxis).GetNormal()
            XAxis = uAxis.GetNormal()
            YAxis = mNormal.CrossProduct(XAxis).GetNormal()
        End Sub

        Public ReadOnly Property Normal As Vector3d
            Get
                Return mNormal
            End Get
        End Property
    End Class

    Public MustInherit Class Curve2d
        Inherits Entity2d

        Public MustOverride Function EvaluatePoint(param As Double) As Point2d
    End Class

    ' An unbounded straight line through a base point with a direction; parameter 0 is the
    ' base point and parameter 1 the base point plus the direction.
    Public MustInherit Class LinearEntity2d
        Inherits Curve2d

        Protected ReadOnly BasePoint As Point2d
        Protected ReadOnly Direction As Vector2d

        Protected Sub New(p As Point2d, dir As Vector2d)
            BasePoint = p
            Direction = dir
        End Sub

        Public Overrides Function EvaluatePoint(param As Double) As Point2d
            Return BasePoint + Direction * param
        End Function

        ' Crossing point of the two unbounded lines; Nothing when they are parallel.
        Public Function IntersectWith(other As LinearEntity2d) As Point2d()
            Dim s As Double, t As Double
            If Not HostStandIn.PolyMath.LineCross(BasePoint, Direction, other.BasePoint, other.Direction, s, t) Then Return Nothing
            Return New Point2d() {EvaluatePoint(s)}
        End Function
    End Class

    Public Class Line2d
        Inherits LinearEntity2d

        Public Sub New(p1 As Point2d, p2 As Point2d)
            MyBase.New(p1, p1.GetVectorTo(p2))
        End Sub
    End Class

    ' A 3D curve made of straight segments through its vertices. Its parameters are those of the
    ' database curve it comes from: toPoly maps them to the vertex index (vertex i at i).
    Public Class Curve3d
        Inherits Entity3d

        Private ReadOnly mPts As List(Of Point3d)
        Private ReadOnly mClosed As Boolean
        Private ReadOnly mToPoly As Func(Of Double, Double)

        Friend Sub New(pts As IEnumerable(Of Point3d), closed As Boolean, toPoly As Func(Of Double, Double))
            mPts = pts.ToList()
            mClosed = closed
            mToPoly = toPoly
        End Sub

        ' Points at fromParam, at every vertex strictly between and at toParam (straight
        ' segments never deviate from their chords, so approxEps adds no points). Parameters
        ' outside the curve are clamped to its ends.
        Public Function GetNewSamplePoints(fromParam As Double, toParam As Double, approxEps As Double) As PointOnCurve3d()
            Dim endParam = HostStandIn.PolyMath.EndParam(mPts, mClosed)
            Dim f = mToPoly(fromParam), t = mToPoly(toParam)
            Dim a = Math.Max(0, Math.Min(endParam, Math.Min(f, t)))
            Dim b = Math.Max(0, Math.Min(endParam, Math.Max(f, t)))
            Dim res As New List(Of PointOnCurve3d)
            res.Add(New PointOnCurve3d(Me, a))
            For i = CInt(Math.Floor(a)) + 1 To CInt(Math.Ceiling(b)) - 1
                If i > a AndAlso i < b Then res.Add(New PointOnCurve3d(Me, i))
            Next
            If b > a Then res.Add(New PointOnCurve3d(Me, b))
            Return res.ToArray()
        End Function

        ' Point at a vertex-index parameter.
        Friend Function PointAt(polyParam As Double) As Point3d
            Return HostStandIn.PolyMath.PointAtParam(mPts, mClosed, polyParam)
        End Function
    End Class

    Public Class PointOnCurve3d
        Inherits Entity3d

        Private ReadOnly mPoint As Point3d

        Friend Sub New(curve As Curve3d, polyParam As Double)
            mPoint = curve.PointAt(polyParam)
        End Sub

        Public Function GetPoint() As Point3d
            Return mPoint
        End Function

        Public ReadOnly Property Point As Point3d
            Get
                Return mPoint
            End Get
        End Property
    End Class

End Namespace
