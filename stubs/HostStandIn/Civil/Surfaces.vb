' Stand-in for the host CAD program's API (not the real library): Civil surfaces (TIN, grid, TIN volume) and the TIN triangle/edge/vertex objects.
'
' TIN surface: points plus optional triangles (vertex-index triples); without triangles the points
' are Delaunay-triangulated (small surfaces only). Grid surface: a regular grid of elevations whose
' cells are split along their diagonal into two triangles. TIN volume surface: elevation =
' comparison - base; its data-clip boundary (the last one added) restricts it in plan. Elevations
' outside a surface throw.
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Public MustInherit Class Surface
        Inherits Entity

        Private mMesh As TinMesh
        Private mMeshData As String

        ' The surface's triangles (a volume surface has none of its own).
        Friend Overridable Function BuildMesh() As TinMesh
            Return New TinMesh(New Point3d() {}, Nothing)
        End Function

        ' The triangle mesh, built on first use after every (re)load of the object's state.
        Friend Function Mesh() As TinMesh
            If mMesh Is Nothing Then mMesh = BuildMesh()
            Return mMesh
        End Function

        ' Drops the mesh unless the data it was built from (as written in the record) is unchanged;
        ' a rollback reads every opened surface back, mostly unchanged.
        Friend Sub MeshData(data As String)
            If data <> mMeshData Then mMesh = Nothing
            mMeshData = data
        End Sub

        Public Overridable ReadOnly Property IsVolumeSurface As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable Function FindElevationAtXY(x As Double, y As Double) As Double
            Return Mesh().Elevation(x, y)
        End Function

        ' The curve (a database object) draped on the surface: its vertices and all edge crossings.
        Friend Function SampleCurve(curveId As AcDb.ObjectId) As Point3dCollection
            Dim c = TryCast(curveId.GetObject(AcDb.OpenMode.ForRead), AcDb.Curve)
            If c Is Nothing Then Throw New ArgumentException("eNotApplicable: the id is not a curve.")
            Dim path = c.Pts()
            If c.IsClosedPath AndAlso path.Count > 0 Then path.Add(path(0))
            Return New Point3dCollection(Mesh().Drape(path))
        End Function

        Friend Function SampleSegment(p1 As Point3d, p2 As Point3d) As Point3dCollection
            Return New Point3dCollection(Mesh().Drape(New List(Of Point3d) From {p1, p2}))
        End Function
    End Class

    <DwgKind("TINSURFACE", DxfName:="AECC_TIN_SURFACE")>
    Public NotInheritable Class TinSurface
        Inherits Surface

        Private mPts As New List(Of Point3d)
        Private mTris As New List(Of Integer())

        Friend Sub New()
        End Sub

        Friend Overrides Function BuildMesh() As TinMesh
            Return New TinMesh(mPts, mTris)
        End Function

        Public Function SampleElevations(curveId As AcDb.ObjectId) As Point3dCollection
            Return SampleCurve(curveId)
        End Function

        Public Function SampleElevations(startPoint As Point3d, endPoint As Point3d) As Point3dCollection
            Return SampleSegment(startPoint, endPoint)
        End Function

        Public Function FindTriangleAtXY(x As Double, y As Double) As TinSurfaceTriangle
            Dim k = Mesh().FindTriangle(x, y)
            If k < 0 Then Throw New ArgumentException("No triangle at this point.")
            Return New TinSurfaceTriangle(Me, k)
        End Function

        Public Function FindEdgeAtXY(x As Double, y As Double) As TinSurfaceEdge
            Dim key = Mesh().NearestEdge(x, y)
            If key < 0 Then Throw New ArgumentException("No edge at this point.")
            Dim i, j As Integer
            TinMesh.EdgeOf(key, i, j)
            Return New TinSurfaceEdge(Me, i, j)
        End Function

        ' The border loops as closed lightweight polylines (elevation 0) in model space.
        Public Function ExtractBorder(settingsType As SurfaceExtractionSettingsType) As AcDb.ObjectIdCollection
            ' In this stub settingsType is ignored, and each border loop always becomes a closed
            ' lightweight polyline at elevation 0. In Civil 3D,
            ' SurfaceExtractionSettingsType.Model gives 3D polylines that follow the surface
            ' elevations.
            Dim res As New AcDb.ObjectIdCollection()
            Dim m = Mesh()
            For Each lp In m.BorderLoops()
                Dim pl = CType(NewLike(lp.Select(Function(i) New Point3d(m.Pts(i).X, m.Pts(i).Y, 0)).ToList(), True), AcDb.Polyline)
                pl.Layer = Layer
                res.Add(Database.ModelSpace.AppendEntity(pl))
            Next
            Return res
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", mPts)
            If mTris.Count > 0 Then r.Put("tris", String.Join(";", mTris.Select(Function(t) t(0) & "," & t(1) & "," & t(2))))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPts = r.Pts("pts")
            MeshData(r.Str("pts") & "|" & r.Str("tris"))
            mTris = New List(Of Integer())
            For Each s In r.Str("tris").Split(";"c)
                If s.Trim() = "" Then Continue For
                Dim t = s.Split(","c).Select(Function(v) Integer.Parse(v.Trim())).ToArray()
                If t.Length <> 3 OrElse t.Any(Function(v) v < 0 OrElse v >= mPts.Count) Then Throw New FormatException("TINSURFACE: bad triangle '" & s & "' (three point indices from 0 expected)")
                mTris.Add(t)
            Next
        End Sub
    End Class

    ' Grid of elevations: "columns" nodes per row starting at "origin", spaced "dx" and "dy".
    <DwgKind("GRIDSURFACE", DxfName:="AECC_GRID_SURFACE")>
    Public NotInheritable Class GridSurface
        Inherits Surface

        Private mOrigin As Point3d
        Private mDx As Double = 1
        Private mDy As Double = 1
        Private mColumns As Integer = 1
        Private mElev As New List(Of Double)

        Friend Sub New()
        End Sub

        Friend Overrides Function BuildMesh() As TinMesh
            Dim pts As New List(Of Point3d)
            Dim tris As New List(Of Integer())
            Dim rows = mElev.Count \ mColumns
            For j = 0 To rows - 1
                For i = 0 To mColumns - 1
                    pts.Add(New Point3d(mOrigin.X + i * mDx, mOrigin.Y + j * mDy, mElev(j * mColumns + i)))
                    If i > 0 AndAlso j > 0 Then
                        Dim a = (j - 1) * mColumns + i - 1, b = a + 1, c = j * mColumns + i, d = c - 1
                        tris.Add(New Integer() {a, b, c})
                        tris.Add(New Integer() {a, c, d})
                    End If
                Next
            Next
            Return New TinMesh(pts, tris)
        End Function

        Public Function SampleElevations(curveId As AcDb.ObjectId) As Point3dCollection
            Return SampleCurve(curveId)
        End Function

        Public Function SampleElevations(startPoint As Point3d, endPoint As Point3d) As Point3dCollection
            Return SampleSegment(startPoint, endPoint)
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("origin", mOrigin)
            r.Put("dx", mDx)
            r.Put("dy", mDy)
            r.Put("columns", mColumns)
            r.Put("elevations", mElev)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mOrigin = r.Pt("origin")
            mDx = r.Dbl("dx", 1)
            mDy = r.Dbl("dy", 1)
            mColumns = Math.Max(1, r.Int("columns", 1))
            mElev = r.Dbls("elevations")
            MeshData(String.Join("|", r.Str("origin"), mDx, mDy, mColumns, r.Str("elevations")))
        End Sub
    End Class

    ' Difference surface: comparison minus base, clipped to its data-clip boundary (if any).
    <DwgKind("TINVOLUMESURFACE", DxfName:="AECC_TINVOLUME_SURFACE")>
    Public NotInheritable Class TinVolumeSurface
        Inherits Surface

        Private mBase As AcDb.ObjectId
        Private mComparison As AcDb.ObjectId
        Friend ReadOnly BoundaryNames As New List(Of String)
        Friend ReadOnly Boundaries As New List(Of List(Of Point2d))
        Private mStats As Double()

        Friend Sub New()
        End Sub

        Public Overrides ReadOnly Property IsVolumeSurface As Boolean
            Get
                Return True
            End Get
        End Property

        Private Function SurfaceOf(id As AcDb.ObjectId) As Surface
            Dim s = TryCast(id.Target, Surface)
            If s Is Nothing OrElse TypeOf s Is TinVolumeSurface Then Throw New InvalidOperationException("The volume surface '" & Name & "' has no valid base/comparison surface.")
            Return s
        End Function

        Private Function Clip() As List(Of Point2d)
            Return If(Boundaries.Count = 0, Nothing, Boundaries(Boundaries.Count - 1))
        End Function

        Public Overrides Function FindElevationAtXY(x As Double, y As Double) As Double
            Dim cl = Clip()
            If cl IsNot Nothing AndAlso Not VolumeMath.Inside(cl, x, y) Then Throw New ArgumentException("The point lies outside the surface boundary.")
            Return SurfaceOf(mComparison).FindElevationAtXY(x, y) - SurfaceOf(mBase).FindElevationAtXY(x, y)
        End Function

        Public Overrides ReadOnly Property AcadObject As Object
            Get
                Return New ComTinVolumeSurface(ObjectId)
            End Get
        End Property

        ' Cut, fill (positive volumes) computed by the last Update (computed now if there was none).
        Friend Function Statistics() As Double()
            If mStats Is Nothing Then Update()
            Return mStats
        End Function

        Friend Sub Update()
            Dim cut, fill As Double
            VolumeMath.CutFill(SurfaceOf(mBase).Mesh(), SurfaceOf(mComparison).Mesh(), Clip(), cut, fill)
            mStats = {cut, fill}
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("base", mBase)
            r.Put("comparison", mComparison)
            For i = 0 To Boundaries.Count - 1
                r.Put("bname", BoundaryNames(i))
                r.Put("bpts", String.Join(";", Boundaries(i).Select(Function(p) DwgRecord.FormatDbl(p.X) & "," & DwgRecord.FormatDbl(p.Y))))
            Next
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mBase = r.Ref("base")
            mComparison = r.Ref("comparison")
            Dim names = r.All("bname"), polys = r.All("bpts")
            BoundaryNames.Clear()
            Boundaries.Clear()
            For i = 0 To polys.Count - 1
                BoundaryNames.Add(If(i < names.Count, names(i), ""))
                Boundaries.Add(polys(i).Split(";"c).Where(Function(s) s.Trim() <> "").Select(Function(s) DwgRecord.ParsePt(s)).Select(Function(p) New Point2d(p.X, p.Y)).ToList())
            Next
            mStats = Nothing
        End Sub
    End Class

    ' A triangle, edge or vertex of a TIN surface; equal when it is the same element of the same surface.
    Public MustInherit Class TinSurfaceObject
        Implements IDisposable

        Friend ReadOnly Tin As TinSurface
        Friend ReadOnly Key As Long

        Friend Sub New(tin As TinSurface, key As Long)
            Me.Tin = tin
            Me.Key = key
        End Sub

        Public ReadOnly Property Surface As TinSurface
            Get
                Return Tin
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, TinSurfaceObject)
            Return o IsNot Nothing AndAlso o.GetType() Is Me.GetType() AndAlso o.Tin Is Tin AndAlso o.Key = Key
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Key.GetHashCode() Xor Me.GetType().GetHashCode()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class TinSurfaceVertex
        Inherits TinSurfaceObject

        Friend Sub New(tin As TinSurface, index As Integer)
            MyBase.New(tin, index)
        End Sub

        Public ReadOnly Property Location As Point3d
            Get
                Return Tin.Mesh().Pts(CInt(Key))
            End Get
        End Property
    End Class

    Public NotInheritable Class TinSurfaceTriangle
        Inherits TinSurfaceObject

        Friend Sub New(tin As TinSurface, index As Integer)
            MyBase.New(tin, index)
        End Sub

        Private Function V(k As Integer) As TinSurfaceVertex
            Return New TinSurfaceVertex(Tin, Tin.Mesh().Tris(CInt(Key))(k))
        End Function

        Public ReadOnly Property Vertex1 As TinSurfaceVertex
            Get
                Return V(0)
            End Get
        End Property

        Public ReadOnly Property Vertex2 As TinSurfaceVertex
            Get
                Return V(1)
            End Get
        End Property

        Public ReadOnly Property Vertex3 As TinSurfaceVertex
            Get
                Return V(2)
            End Get
        End Property
    End Class

    ' Vertex1/Vertex2 are the lower/higher point index; Triangle2 is Nothing on the border.
    Public NotInheritable Class TinSurfaceEdge
        Inherits TinSurfaceObject

        Private ReadOnly mI As Integer
        Private ReadOnly mJ As Integer

        Friend Sub New(tin As TinSurface, i As Integer, j As Integer)
            MyBase.New(tin, TinMesh.EdgeKey(i, j))
            mI = Math.Min(i, j)
            mJ = Math.Max(i, j)
        End Sub

        Public ReadOnly Property Vertex1 As TinSurfaceVertex
            Get
                Return New TinSurfaceVertex(Tin, mI)
            End Get
        End Property

        Public ReadOnly Property Vertex2 As TinSurfaceVertex
            Get
                Return New TinSurfaceVertex(Tin, mJ)
            End Get
        End Property

        Private Function T(k As Integer) As TinSurfaceTriangle
            Dim l = Tin.Mesh().TrianglesOfEdge(mI, mJ)
            Return If(k < l.Count, New TinSurfaceTriangle(Tin, l(k)), Nothing)
        End Function

        Public ReadOnly Property Triangle1 As TinSurfaceTriangle
            Get
                Return T(0)
            End Get
        End Property

        Public ReadOnly Property Triangle2 As TinSurfaceTriangle
            Get
                Return T(1)
            End Get
        End Property
    End Class

End Namespace
