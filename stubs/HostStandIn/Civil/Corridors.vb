' Stand-in for the host CAD program's API (not the real library): corridors (baselines, regions, applied assemblies, code points), COGO points and point groups.
'
' A corridor has baselines; a baseline follows an alignment (and optionally a profile) and has
' regions. A region has a station range, a frequency (interval), extra stations added by
' AddStation, and one assembly: code points (code, offset, elevation). A code point's elevation is
' the profile elevation at the station plus its value when the baseline has a profile, otherwise
' its value itself. The corridor's stations of a baseline (SortedStations) are, per region, its
' start, every interval after the start, its end and its added stations; they are computed by
' Rebuild (and when the corridor is read), so stations added later count only after Rebuild.
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    <DwgKind("CORRIDOR", DxfName:="AECC_CORRIDOR")>
    Public NotInheritable Class Corridor
        Inherits Entity

        Private mBaselines As New List(Of Baseline)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Baselines As BaselineCollection
            Get
                Return New BaselineCollection(mBaselines)
            End Get
        End Property

        Public ReadOnly Property FeatureLineCodeInfos As FeatureLineCodeInfoCollection
            Get
                Return New FeatureLineCodeInfoCollection(mBaselines.SelectMany(Function(b) b.Regions).SelectMany(Function(g) g.Codes).Distinct().ToArray())
            End Get
        End Property

        ''' <summary>
        ''' Here Rebuild only recomputes each baseline's sorted station list from its regions, so
        ''' that stations added since the last build are counted; in Civil 3D, Rebuild regenerates
        ''' the corridor model itself.
        ''' </summary>
        Public Sub Rebuild()
            For Each b In mBaselines
                b.Build()
            Next
        End Sub

        ' COGO points at every code point of every corridor station (for the selector's codes),
        ' collected in the point group of that name (made when missing); returns the group's id.
        Public Function ExportFeatureLinesAsCogoPoints(pointGroupName As String, selector As CorridorPointCodeSelector) As AcDb.ObjectId
            Dim db = Database
            Dim grp = db.Objects.OfType(Of PointGroup)().FirstOrDefault(Function(g) String.Equals(g.Name, pointGroupName, StringComparison.OrdinalIgnoreCase))
            If grp Is Nothing Then
                grp = New PointGroup() With {.Name = pointGroupName}
                db.AddObject(grp)
            Else
                grp.ObjectId.GetObject(AcDb.OpenMode.ForWrite)
            End If
            Dim points As New CogoPointCollection(db)
            For Each b In mBaselines
                For Each sta In b.SortedStations()
                    Dim aa = b.AppliedAssembly(sta)
                    For Each code In selector.Codes
                        For Each cp As CalculatedPoint In aa.PointsByCode(code)
                            Dim id = points.Add(b.StationOffsetElevationToXYZ(cp.StationOffsetElevationToBaseline), True)
                            CType(id.Target, CogoPoint).RawDescription = code
                            grp.PointIds.Add(id)
                        Next
                    Next
                Next
            Next
            Return grp.ObjectId
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            For i = 0 To mBaselines.Count - 1
                mBaselines(i).WriteTo(r, "b" & i)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mBaselines = New List(Of Baseline)
            Dim i = 0
            While r.Has("b" & i & "alignment")
                mBaselines.Add(New Baseline(Me, r, "b" & i))
                i += 1
            End While
            For Each b In mBaselines
                b.Invalidate()
            Next
        End Sub
    End Class

    Public NotInheritable Class BaselineCollection
        Implements IEnumerable

        Private ReadOnly mItems As List(Of Baseline)

        Friend Sub New(items As List(Of Baseline))
            mItems = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Baseline
            Get
                Return mItems(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class Baseline
        Private Const StaTol As Double = 0.0001
        Private ReadOnly mCorridor As Corridor
        Private ReadOnly mAlignment As AcDb.ObjectId
        Private ReadOnly mProfile As AcDb.ObjectId
        Friend ReadOnly Regions As New List(Of BaselineRegion)
        Private mBuilt As List(Of Double)

        Friend Sub New(corridor As Corridor, r As DwgRecord, prefix As String)
            mCorridor = corridor
            mAlignment = r.Ref(prefix & "alignment")
            mProfile = r.Ref(prefix & "profile")
            Dim k = 0
            While r.Has(prefix & "r" & k & "start")
                Regions.Add(New BaselineRegion(corridor, r, prefix & "r" & k))
                k += 1
            End While
        End Sub

        Friend Sub WriteTo(r As DwgRecord, prefix As String)
            r.Put(prefix & "alignment", mAlignment)
            If Not mProfile.IsNull Then r.Put(prefix & "profile", mProfile)
            For k = 0 To Regions.Count - 1
                Regions(k).WriteTo(r, prefix & "r" & k)
            Next
        End Sub

        Public ReadOnly Property AlignmentId As AcDb.ObjectId
            Get
                Return mAlignment
            End Get
        End Property

        Private ReadOnly Property Alignment As Alignment
            Get
                Dim a = TryCast(mAlignment.Target, Alignment)
                If a Is Nothing Then Throw New InvalidOperationException("The baseline has no alignment.")
                Return a
            End Get
        End Property

        Public ReadOnly Property BaselineRegions As BaselineRegionCollection
            Get
                Return New BaselineRegionCollection(Regions)
            End Get
        End Property

        Friend Sub Invalidate()
            mBuilt = Nothing
        End Sub

        Friend Sub Build()
            Dim sts As New List(Of Double)
            For Each g In Regions
                sts.AddRange(g.Stations())
            Next
            sts.Sort()
            mBuilt = New List(Of Double)
            For Each s In sts
                If mBuilt.Count = 0 OrElse s - mBuilt(mBuilt.Count - 1) > StaTol Then mBuilt.Add(s)
            Next
        End Sub

        Public Function SortedStations() As Double()
            If mBuilt Is Nothing Then Build()
            Return mBuilt.ToArray()
        End Function

        ' The assembly applied at a corridor station (within 1e-4); throws at any other station.
        Public Function AppliedAssembly(station As Double) As AppliedAssembly
            Dim sta = SortedStations().Where(Function(s) Math.Abs(s - station) <= StaTol).Cast(Of Double?)().FirstOrDefault()
            If Not sta.HasValue Then Throw New ArgumentException("No assembly is applied at station " & station.ToString())
            Dim g = Regions.FirstOrDefault(Function(x) sta.Value >= x.StartStation - StaTol AndAlso sta.Value <= x.EndStation + StaTol)
            If g Is Nothing Then Throw New ArgumentException("No region at station " & station.ToString())
            Dim baseZ = 0.0
            If Not mProfile.IsNull Then
                Dim p = TryCast(mProfile.Target, Profile)
                If p Is Nothing Then Throw New InvalidOperationException("The baseline's profile is missing.")
                baseZ = p.ElevationAt(sta.Value)
            End If
            Dim pts As New List(Of CalculatedPoint)
            For k = 0 To g.Codes.Count - 1
                pts.Add(New CalculatedPoint(g.Codes(k), New Point3d(sta.Value, g.Offsets(k), baseZ + g.Elevations(k))))
            Next
            Return New AppliedAssembly(pts)
        End Function

        ' (station, offset right positive, elevation) -> world point.
        Public Function StationOffsetElevationToXYZ(soe As Point3d) As Point3d
            Dim x, y As Double
            Alignment.PointLocation(soe.X, soe.Y, x, y)
            Return New Point3d(x, y, soe.Z)
        End Function

        ' Unit plan direction of the alignment at the station.
        Public Function DirectionAtStation(station As Double) As Vector3d
            Dim p As Point3d, u As Vector3d
            Alignment.Locate(station, p, u)
            Return u
        End Function
    End Class

    Public NotInheritable Class BaselineRegionCollection
        Implements IEnumerable

        Private ReadOnly mItems As List(Of BaselineRegion)

        Friend Sub New(items As List(Of BaselineRegion))
            mItems = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As BaselineRegion
            Get
                Return mItems(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class BaselineRegion
        Private ReadOnly mCorridor As Corridor
        Private ReadOnly mStart As Double
        Private ReadOnly mEnd As Double
        Private ReadOnly mInterval As Double
        Friend ReadOnly Codes As List(Of String)
        Friend ReadOnly Offsets As List(Of Double)
        Friend ReadOnly Elevations As List(Of Double)
        Private ReadOnly mAdded As List(Of Double)
        Private ReadOnly mAddedDescs As List(Of String)

        Friend Sub New(corridor As Corridor, r As DwgRecord, prefix As String)
            mCorridor = corridor
            mStart = r.Dbl(prefix & "start")
            mEnd = r.Dbl(prefix & "end")
            mInterval = r.Dbl(prefix & "interval", 0)
            Codes = r.Strs(prefix & "codes")
            Offsets = r.Dbls(prefix & "offsets")
            Elevations = r.Dbls(prefix & "elevations")
            If Offsets.Count <> Codes.Count OrElse Elevations.Count <> Codes.Count Then Throw New FormatException("CORRIDOR region " & prefix & ": codes, offsets and elevations need the same count")
            mAdded = r.Dbls(prefix & "stations")
            mAddedDescs = r.Strs(prefix & "descs")
            While mAddedDescs.Count < mAdded.Count
                mAddedDescs.Add("")
            End While
        End Sub

        Friend Sub WriteTo(r As DwgRecord, prefix As String)
            r.Put(prefix & "start", mStart)
            r.Put(prefix & "end", mEnd)
            If mInterval > 0 Then r.Put(prefix & "interval", mInterval)
            r.Put(prefix & "codes", Codes)
            r.Put(prefix & "offsets", Offsets)
            r.Put(prefix & "elevations", Elevations)
            If mAdded.Count > 0 Then
                r.Put(prefix & "stations", mAdded)
                r.Put(prefix & "descs", mAddedDescs)
            End If
        End Sub

        Public ReadOnly Property StartStation As Double
            Get
                Return mStart
            End Get
        End Property

        Public ReadOnly Property EndStation As Double
            Get
                Return mEnd
            End Get
        End Property

        Friend Function Stations() As List(Of Double)
            Dim res As New List(Of Double) From {mStart}
            If mInterval > 0 Then
                Dim k = 1
                While mStart + k * mInterval < mEnd
                    res.Add(mStart + k * mInterval)
                    k += 1
                End While
            End If
            res.Add(mEnd)
            res.AddRange(mAdded)
            Return res
        End Function

        ' Adds a station inside the region (the corridor must be open for write; Rebuild applies it).
        Public Sub AddStation(station As Double, description As String)
            If station < mStart - 0.0001 OrElse station > mEnd + 0.0001 Then Throw New ArgumentException("The station lies outside the region.")
            If Not mCorridor.IsWriteEnabled Then Throw New InvalidOperationException("eNotOpenForWrite")
            If Stations().Any(Function(s) Math.Abs(s - station) <= 0.0001) Then Return
            mAdded.Add(station)
            mAddedDescs.Add(description)
        End Sub
    End Class

    Public NotInheritable Class AppliedAssembly
        Private ReadOnly mPoints As List(Of CalculatedPoint)

        Friend Sub New(points As List(Of CalculatedPoint))
            mPoints = points
        End Sub

        ' The calculated points with this code (case-sensitive); none gives an empty collection.
        Public Function PointsByCode(code As String) As CalculatedPointCollection
            Return New CalculatedPointCollection(mPoints.Where(Function(p) p.Code = code).ToList())
        End Function
    End Class

    Public NotInheritable Class CalculatedPointCollection
        Implements IEnumerable

        Private ReadOnly mItems As List(Of CalculatedPoint)

        Friend Sub New(items As List(Of CalculatedPoint))
            mItems = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class CalculatedPoint
        Friend ReadOnly Code As String
        Private ReadOnly mSoe As Point3d

        Friend Sub New(code As String, soe As Point3d)
            Me.Code = code
            mSoe = soe
        End Sub

        ' X = station, Y = offset (negative = left), Z = elevation.
        Public ReadOnly Property StationOffsetElevationToBaseline As Point3d
            Get
                Return mSoe
            End Get
        End Property
    End Class

    Public NotInheritable Class FeatureLineCodeInfoCollection
        Private ReadOnly mCodes As String()

        Friend Sub New(codes As String())
            mCodes = codes
        End Sub

        Public Function CodeNames() As String()
            Return CType(mCodes.Clone(), String())
        End Function
    End Class

    ' Selects every code of the corridor.
    Public NotInheritable Class CorridorPointCodeSelector
        Friend ReadOnly Codes As String()

        Public Sub New(corridor As Corridor)
            Codes = corridor.FeatureLineCodeInfos.CodeNames()
        End Sub
    End Class

    <DwgKind("COGOPOINT", DxfName:="AECC_COGO_POINT")>
    Public NotInheritable Class CogoPoint
        Inherits Entity

        Private mLocation As Point3d
        Private mNumber As Long
        Private mDesc As String = ""
        Private mLabel As Point3d?

        Friend Sub New()
        End Sub

        Friend Sub Init(location As Point3d, number As Long)
            mLocation = location
            mNumber = number
        End Sub

        Friend ReadOnly Property Number As Long
            Get
                Return mNumber
            End Get
        End Property

        Public ReadOnly Property Location As Point3d
            Get
                Return mLocation
            End Get
        End Property

        Public Property RawDescription As String
            Get
                Return mDesc
            End Get
            Set(value As String)
                mDesc = value
            End Set
        End Property

        ' Where the label sits (the point itself until it is moved).
        Public Property LabelLocation As Point3d
            Get
                Return If(mLabel, mLocation)
            End Get
            Set(value As Point3d)
                mLabel = value
            End Set
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {mLocation}
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("number", mNumber.ToString())
            r.Put("pos", mLocation)
            If mDesc <> "" Then r.Put("desc", mDesc)
            If mLabel.HasValue Then r.Put("label", mLabel.Value)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mNumber = CLng(r.Dbl("number"))
            mLocation = r.Pt("pos")
            mDesc = r.Str("desc")
            mLabel = If(r.Has("label"), r.Pt("label"), CType(Nothing, Point3d?))
        End Sub
    End Class

    ' A named group of COGO points ("points": their handles).
    <DwgKind("POINTGROUP", DxfName:="AECC_POINT_GROUP")>
    Public NotInheritable Class PointGroup
        Inherits DBObject

        Friend PointIds As New List(Of AcDb.ObjectId)

        Friend Sub New()
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("points", PointIds)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            PointIds = r.Refs("points")
        End Sub
    End Class

End Namespace
