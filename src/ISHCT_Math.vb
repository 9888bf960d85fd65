' Provides plan-view geometry helpers built on AutoCAD geometry types: directions between points,
' a winding-angle point-in-polygon test, polar offsets, chain length, nearest-point search and
' projection onto a curve. The Point3d overloads of the angle and inside tests drop Z and delegate
' to the Point2d versions, so those tests work in the XY plane. All members are shared and the
' class holds no fields.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class ISHCT_Math
    Public Shared Function getAngle2D(ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d) As Double
        ' Z is ignored, so the result is the plan-view direction from Pnt1 to Pnt2.
        Return getAngle2D(New Point2d(Pnt1.X, Pnt1.Y), New Point2d(Pnt2.X, Pnt2.Y))
    End Function
    Public Shared Function getAngle2D(ByVal Pnt1 As Point2d, ByVal Pnt2 As Point2d) As Double
        ' Vector2d.Angle is measured counterclockwise from the positive X axis, in radians within
        ' [0, 2π).
        Return Pnt1.GetVectorTo(Pnt2).Angle
    End Function
    Public Shared Function isPointInside2D(ByVal Pnt As Point3d, ByRef PolygonPnts As Point3dCollection) As Boolean
        Dim retVal As Boolean = False
        Dim PolygonPnts2D As New Point2dCollection
        ' Corners are flattened to XY and repeated positions are skipped, so a closed outline, or
        ' a triangle whose fourth corner repeats the third, is tested with each vertex once.
        For Each P As Point3d In PolygonPnts
            Dim P2 As New Point2d(P.X, P.Y)
            If PolygonPnts2D.Contains(P2) = False Then
                PolygonPnts2D.Add(P2)
            Else
                Debug.Print("")
            End If
        Next
        retVal = isPointInside2D(New Point2d(Pnt.X, Pnt.Y), PolygonPnts2D)
        Return retVal
    End Function
    Public Shared Function isPointInside2D(ByVal Pnt As Point2d, ByRef PolygonPnts As Point2dCollection) As Boolean
        Dim retVal As Boolean = False
        Dim Ang As Double = 0.0
        ' Walks each edge, the last one wrapping back to index 0, and sums the signed angle each
        ' edge sweeps as seen from Pnt. Example: unit square (0,0),(1,0),(1,1),(0,1) with Pnt
        ' (0.5,0.5) gives directions 5π/4, 7π/4, π/4, 3π/4. Each step is π/2, including π/4 − 7π/4
        ' = −3π/2, which wraps to +π/2. The total is 2π, so the point is inside.
        For I = 0 To PolygonPnts.Count - 1
            Dim P1 = PolygonPnts.Item(I)
            Dim P2 As Point2d
            If I < PolygonPnts.Count - 1 Then
                P2 = PolygonPnts.Item(I + 1)
            Else
                P2 = PolygonPnts.Item(0)
            End If
            Dim Ang1 = getAngle2D(Pnt, P1)
            Dim Ang2 = getAngle2D(Pnt, P2)
            ' Each step is wrapped into (-π, π], the angle the edge subtends as seen from Pnt.
            Dim AngStep As Double = Ang2 - Ang1
            If AngStep > Math.PI Then AngStep -= 2 * Math.PI
            If AngStep <= -Math.PI Then AngStep += 2 * Math.PI
            Ang += AngStep
        Next
        ' The steps add up to ±2π for a point inside (the sign follows the polygon's direction)
        ' and to 0 for a point outside.
        If Math.Abs(Math.Abs(Ang) - 2 * Math.PI) < 0.00001 Then
            retVal = True
        End If
        Return retVal
    End Function
    Public Shared Function getPolarPoint(ByRef Pnt As Point3d, ByVal Dist As Double, ByVal Angle As Double) As Point3d
        ' Angle is in radians from the X axis; Z is carried over unchanged.
        Return New Point3d(Pnt.X + Math.Cos(Angle) * Dist, Pnt.Y + Math.Sin(Angle) * Dist, Pnt.Z)
    End Function
    Public Shared Function getPolarPoint(ByRef Pnt As Point2d, ByVal Dist As Double, ByVal Angle As Double) As Point2d
        Return New Point2d(Pnt.X + Math.Cos(Angle) * Dist, Pnt.Y + Math.Sin(Angle) * Dist)
    End Function
    Public Shared Function getPolarPoint(ByRef Pnt() As Double, ByVal Dist As Double, ByVal Angle As Double) As Double()
        ' The result always has three elements; Z is copied only when the input has an index 2,
        ' otherwise it stays 0.
        Dim retVal(2) As Double
        retVal(0) = Pnt(0) + Math.Cos(Angle) * Dist
        retVal(1) = Pnt(1) + Math.Sin(Angle) * Dist
        If Pnt.GetUpperBound(0) > 1 Then
            retVal(2) = Pnt(2)
        End If
        Return retVal
    End Function
    Public Shared Function getLength(ByRef Pnts As Point3dCollection) As Double
        Dim retVal As Double = 0.0
        ' Sums the 3D distances between consecutive points as an open chain; Nothing or fewer than
        ' two points returns 0.
        If Pnts Is Nothing = False AndAlso Pnts.Count > 1 Then
            For I = 1 To Pnts.Count - 1
                retVal += Pnts.Item(I - 1).DistanceTo(Pnts.Item(I))
            Next
        End If
        Return retVal
    End Function
    Public Shared Function getNearestPntFromCollection(ByRef BasePnt As Point3d, ByRef PntColl As Point3dCollection) As Point3d
        Dim retVal As Point3d
        ' Starting at Double.MaxValue lets the first point win. An empty collection returns the
        ' default Point3d, which is the origin. On equal distances the earliest point is kept.
        Dim Dist As Double = Double.MaxValue
        For Each Pnt As Point3d In PntColl
            Dim D = BasePnt.DistanceTo(Pnt)
            If D < Dist Then
                retVal = Pnt
                Dist = D
            End If
        Next
        Return retVal
    End Function
    Public Shared Function getZonCurve(ByVal Curve As Autodesk.AutoCAD.DatabaseServices.Curve, ByVal Pnt As Point3d) As Point3d
        ' Projects along the Z axis, giving the curve point nearest to Pnt in plan view; False
        ' keeps the search on the curve without extending it.
        Return Curve.GetClosestPointTo(Pnt, Vector3d.ZAxis, False)
    End Function
End Class
