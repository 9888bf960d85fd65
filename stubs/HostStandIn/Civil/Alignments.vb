' Stand-in for the host CAD program's API (not the real library): alignments, profiles, sample line groups and sample lines.
'
' An alignment is a plan polyline of straight tangents (its vertices, Z ignored) with a starting
' station; station = starting station + distance along it. Offsets are positive to the RIGHT of the
' direction of travel. Station strings look like "1+234.50" (km + metres with 2 decimals, "."
' as decimal point); station equations are not supported (StationEquations.Count is always 0).
' A profile is a list of PVIs (station, elevation), linear between them.
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    <DwgKind("ALIGNMENT", DxfName:="AECC_ALIGNMENT")>
    Public NotInheritable Class Alignment
        Inherits Feature

        Private Const Tol As Double = 0.000001
        Private mVerts As New List(Of Point3d)
        Private mStart As Double

        Friend Sub New()
        End Sub

        Friend Overrides Function Pts() As List(Of Point3d)
            Return New List(Of Point3d)(mVerts)
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mVerts = pts.Select(Function(p) New Point3d(p.X, p.Y, 0)).ToList()
        End Sub

        Public ReadOnly Property StartingStation As Double
            Get
                Return mStart
            End Get
        End Property

        Public ReadOnly Property EndingStation As Double
            Get
                Return mStart + PolyMath.Length(mVerts, False)
            End Get
        End Property

        Public ReadOnly Property StationEquations As StationEquationCollection
            Get
                Return New StationEquationCollection()
            End Get
        End Property

        ' Station and signed offset (right positive) of a plan point; throws when its foot lies
        ' before the start or beyond the end of the alignment.
        Public Sub StationOffset(easting As Double, northing As Double, ByRef station As Double, ByRef offset As Double)
            Dim best = -1, bestT = 0.0, bestD = Double.MaxValue
            For i = 0 To mVerts.Count - 2
                Dim a = mVerts(i), b = mVerts(i + 1)
                Dim dx = b.X - a.X, dy = b.Y - a.Y
                Dim l2 = dx * dx + dy * dy
                If l2 = 0 Then Continue For
                Dim t = ((easting - a.X) * dx + (northing - a.Y) * dy) / l2
                Dim tc = Math.Max(0, Math.Min(1, t))
                Dim px = a.X + tc * dx - easting, py = a.Y + tc * dy - northing
                Dim d = Math.Sqrt(px * px + py * py)
                If d < bestD - 0.000000001 Then best = i : bestT = t : bestD = d
            Next
            If best < 0 Then Throw New InvalidOperationException("The alignment has no geometry.")
            Dim len = Math.Sqrt((mVerts(best + 1).X - mVerts(best).X) ^ 2 + (mVerts(best + 1).Y - mVerts(best).Y) ^ 2)
            If (best = 0 AndAlso bestT * len < -Tol) OrElse (best = mVerts.Count - 2 AndAlso (bestT - 1) * len > Tol) Then
                Throw New ArgumentException("The point cannot be projected onto the alignment.")
            End If
            Dim tcl = Math.Max(0, Math.Min(1, bestT))
            station = mStart + PolyMath.DistAtParam(mVerts, False, best + tcl)
            Dim ux = (mVerts(best + 1).X - mVerts(best).X) / len, uy = (mVerts(best + 1).Y - mVerts(best).Y) / len
            Dim fx = mVerts(best).X + tcl * (mVerts(best + 1).X - mVerts(best).X), fy = mVerts(best).Y + tcl * (mVerts(best + 1).Y - mVerts(best).Y)
            Dim cross = ux * (northing - fy) - uy * (easting - fx)
            offset = If(cross > 0, -bestD, bestD)
        End Sub

        ' Plan point at a station and offset (right positive); throws outside the station range.
        Public Sub PointLocation(station As Double, offset As Double, ByRef easting As Double, ByRef northing As Double)
            Dim p As Point3d, u As Vector3d
            Locate(station, p, u)
            easting = p.X + offset * u.Y
            northing = p.Y - offset * u.X
        End Sub

        ' Point and unit tangent at a station.
        Friend Sub Locate(station As Double, ByRef p As Point3d, ByRef u As Vector3d)
            Dim d = station - mStart
            Dim len = PolyMath.Length(mVerts, False)
            If d < -Tol OrElse d > len + Tol Then Throw New ArgumentException("The station lies outside the alignment.")
            Dim param = PolyMath.ParamAtDist(mVerts, False, Math.Max(0, Math.Min(len, d)))
            p = PolyMath.PointAtParam(mVerts, False, param)
            Dim t = PolyMath.Tangent(mVerts, False, param)
            u = t / t.Length
        End Sub

        Public Function GetStationStringWithEquations(station As Double) As String
            Dim a = Math.Round(Math.Abs(station), 2, MidpointRounding.AwayFromZero)
            Dim km = Math.Floor(a / 1000)
            Dim s = km.ToString("0", CultureInfo.InvariantCulture) & "+" & (a - km * 1000).ToString("000.00", CultureInfo.InvariantCulture)
            Return If(station < 0 AndAlso a > 0, "-" & s, s)
        End Function

        ' A new lightweight polyline in model space through the alignment's vertices.
        Public Function GetPolyline() As AcDb.ObjectId
            Dim pl = CType(NewLike(Pts(), False), AcDb.Polyline)
            pl.Layer = Layer
            Return Database.ModelSpace.AppendEntity(pl)
        End Function

        Public Function GetProfileIds() As AcDb.ObjectIdCollection
            Return New AcDb.ObjectIdCollection(Dependents(Of Profile)(Function(p) p.AlignmentId).OrderBy(Function(p) p.Handle.Value).Select(Function(p) p.ObjectId).ToArray())
        End Function

        Public Function GetSampleLineGroupIds() As AcDb.ObjectIdCollection
            Return New AcDb.ObjectIdCollection(Dependents(Of SampleLineGroup)(Function(g) g.AlignmentId).OrderBy(Function(g) g.Handle.Value).Select(Function(g) g.ObjectId).ToArray())
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("start", mStart)
            r.Put("pts", String.Join(";", mVerts.Select(Function(p) DwgRecord.FormatDbl(p.X) & "," & DwgRecord.FormatDbl(p.Y))))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mStart = r.Dbl("start")
            SetPts(r.Pts("pts"))
        End Sub
    End Class

    ' Station equations are not supported: always empty.
    Public NotInheritable Class StationEquationCollection
        Implements IEnumerable

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New Object() {}.GetEnumerator()
        End Function
    End Class

    <DwgKind("PROFILE", DxfName:="AECC_PROFILE")>
    Public NotInheritable Class Profile
        Inherits Feature

        Private mAlignment As AcDb.ObjectId
        Private mStations As New List(Of Double)
        Private mElevations As New List(Of Double)

        Friend Sub New()
        End Sub

        Friend ReadOnly Property AlignmentId As AcDb.ObjectId
            Get
                Return mAlignment
            End Get
        End Property

        ' Linear between the PVIs; throws outside the first..last PVI station.
        Public Function ElevationAt(station As Double) As Double
            Dim n = mStations.Count
            ' Elevations are interpolated in straight lines between PVIs, with none of the
            ' vertical curves that Civil 3D profiles can have at a PVI.
            If n = 0 OrElse station < mStations(0) - 0.000001 OrElse station > mStations(n - 1) + 0.000001 Then
                Throw New ArgumentException("The station lies outside the profile.")
            End If
            If n = 1 Then Return mElevations(0)
            For i = 0 To n - 2
                If station <= mStations(i + 1) OrElse i = n - 2 Then
                    Dim s0 = mStations(i), s1 = mStations(i + 1)
                    Dim t = If(s1 > s0, (station - s0) / (s1 - s0), 0)
                    Return mElevations(i) + Math.Max(0, Math.Min(1, t)) * (mElevations(i + 1) - mElevations(i))
                End If
            Next
            Return mElevations(n - 1)
        End Function

        Public Overrides ReadOnly Property AcadObject As Object
            Get
                Return New ComProfile(ObjectId)
            End Get
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("alignment", mAlignment)
            r.Put("stations", mStations)
            r.Put("elevations", mElevations)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mAlignment = r.Ref("alignment")
            Dim s = r.Dbls("stations"), z = r.Dbls("elevations")
            If s.Count <> z.Count Then Throw New FormatException("PROFILE needs as many elevations as stations")
            Dim order = Enumerable.Range(0, s.Count).OrderBy(Function(i) s(i)).ToList()
            mStations = order.Select(Function(i) s(i)).ToList()
            mElevations = order.Select(Function(i) z(i)).ToList()
        End Sub
    End Class

    ' A sample line group of an alignment; "sources" lists the handles of the surfaces it samples.
    <DwgKind("SAMPLELINEGROUP", DxfName:="AECC_SAMPLE_LINE_GROUP")>
    Public NotInheritable Class SampleLineGroup
        Inherits GeoEntity

        Private mAlignment As AcDb.ObjectId
        Private mSources As New List(Of AcDb.ObjectId)

        Friend Sub New()
        End Sub

        Friend ReadOnly Property AlignmentId As AcDb.ObjectId
            Get
                Return mAlignment
            End Get
        End Property

        ' The group's sample lines in station order.
        Public Function GetSampleLineIds() As AcDb.ObjectIdCollection
            Return New AcDb.ObjectIdCollection(Dependents(Of SampleLine)(Function(s) s.GroupId).OrderBy(Function(s) s.Station).ThenBy(Function(s) s.Handle.Value).Select(Function(s) s.ObjectId).ToArray())
        End Function

        ' Every surface of the drawing is a source the group can sample; those in "sources" are sampled.
        Public Function GetSectionSources() As SectionSourceCollection
            ' Only surfaces are offered as sources here, whereas Civil 3D also lists other source
            ' kinds such as corridors.
            Return New SectionSourceCollection(CivilIds.Of(Of Surface)(Database).Select(Function(id) New SectionSource(id, mSources.Contains(id))).ToList())
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("alignment", mAlignment)
            If mSources.Count > 0 Then r.Put("sources", mSources)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mAlignment = r.Ref("alignment")
            mSources = r.Refs("sources")
        End Sub
    End Class

    Public NotInheritable Class SectionSourceCollection
        Inherits ObjectModel.ReadOnlyCollection(Of SectionSource)

        Friend Sub New(sources As IList(Of SectionSource))
            MyBase.New(sources)
        End Sub
    End Class

    Public NotInheritable Class SectionSource
        Public ReadOnly Property SourceId As AcDb.ObjectId
        Public ReadOnly Property IsSampled As Boolean

        Friend Sub New(id As AcDb.ObjectId, sampled As Boolean)
            SourceId = id
            IsSampled = sampled
        End Sub
    End Class

    ' A sample line: its station on the group's alignment and its plan vertices. Without vertices
    ' in the file it runs straight across the alignment at that station, "width" (default 10) to
    ' each side, from left to right.
    <DwgKind("SAMPLELINE", DxfName:="AECC_SAMPLE_LINE")>
    Public NotInheritable Class SampleLine
        Inherits GeoEntity

        Private mGroup As AcDb.ObjectId
        Private mStation As Double
        Private mVerts As New List(Of Point3d)
        Private mWidth As Double = 10

        Friend Sub New()
        End Sub

        Friend ReadOnly Property GroupId As AcDb.ObjectId
            Get
                Return mGroup
            End Get
        End Property

        Public ReadOnly Property Station As Double
            Get
                Return mStation
            End Get
        End Property

        Friend Overrides Function Pts() As List(Of Point3d)
            If mVerts.Count > 0 Then Return New List(Of Point3d)(mVerts)
            Dim grp = TryCast(mGroup.Target, SampleLineGroup)
            Dim al = If(grp Is Nothing, Nothing, TryCast(grp.AlignmentId.Target, Alignment))
            If al Is Nothing Then Return New List(Of Point3d)
            Dim p As Point3d, u As Vector3d
            al.Locate(mStation, p, u)
            Return New List(Of Point3d) From {New Point3d(p.X - mWidth * u.Y, p.Y + mWidth * u.X, 0), New Point3d(p.X + mWidth * u.Y, p.Y - mWidth * u.X, 0)}
        End Function

        Friend Overrides Sub SetPts(pts As List(Of Point3d))
            mVerts = New List(Of Point3d)(pts)
        End Sub

        Public Overrides ReadOnly Property AcadObject As Object
            Get
                Return New ComSampleLine(ObjectId)
            End Get
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("group", mGroup)
            r.Put("station", mStation)
            If mVerts.Count > 0 Then r.Put("pts", mVerts)
            If mWidth <> 10 Then r.Put("width", mWidth)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mGroup = r.Ref("group")
            mStation = r.Dbl("station")
            mVerts = r.Pts("pts")
            mWidth = r.Dbl("width", 10)
        End Sub
    End Class

End Namespace
