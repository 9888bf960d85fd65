' Stand-in for the host CAD program's API (not the real library): the database object, entity and curve base classes.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HostStandIn

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public MustInherit Class Drawable
        Inherits RXObject
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public MustInherit Class DBObject
        Inherits GraphicsInterface.Drawable

        Friend mDb As Database
        Friend mHandle As Long
        Friend mOwner As ObjectId
        Friend mErased As Boolean
        Friend mWrite As Boolean = True
        Friend mXData As New List(Of TypedValue)

        Public ReadOnly Property ObjectId As ObjectId
            Get
                If mDb Is Nothing Then Return ObjectId.Null
                Return New ObjectId(mDb, mHandle)
            End Get
        End Property

        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return mOwner
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(mHandle)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return mDb
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return mErased
            End Get
        End Property

        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return mWrite OrElse mDb Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsAProxy As Boolean
            Get
                ' This is always False here; in AutoCAD it is True for proxy objects whose
                ' defining application is not loaded.
                Return False
            End Get
        End Property

        ' COM view of the object (classes with their own COM view override this).
        Public Overridable ReadOnly Property AcadObject As Object
            Get
                ' Objects that are not entities get Nothing here, while AutoCAD gives a COM object
                ' for database objects in general.
                Return If(TypeOf Me Is Entity, New HostStandIn.ComEntity(CType(Me, Entity)), Nothing)
            End Get
        End Property

        Public Sub UpgradeOpen()
            Touch()
            mWrite = True
        End Sub

        ''' <summary>
        ''' Empty body: the context is not added, unlike AutoCAD, which adds the annotation scale
        ''' context to the object.
        ''' </summary>
        Public Sub AddContext(context As ObjectContext)
        End Sub

        ' All xdata sections (1001 name followed by its values), Nothing when there are none.
        Public Property XData As ResultBuffer
            Get
                If mXData.Count = 0 Then Return Nothing
                Return New ResultBuffer(mXData.ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                Dim items = value.AsArray()
                Dim i = 0
                While i < items.Length
                    If items(i).TypeCode <> 1001 Then Throw New ArgumentException("eBadDxfSequence: xdata must start with a 1001 application name.")
                    Dim app = CStr(items(i).Value)
                    If mDb IsNot Nothing AndAlso Not mDb.RegApps.Has(app) Then Throw New InvalidOperationException("eRegappIdNotFound: " & app)
                    Dim j = SectionEnd(items, i)
                    RemoveXDataSection(app)
                    If j > i + 1 Then mXData.AddRange(items.Skip(i).Take(j - i))
                    i = j
                End While
            End Set
        End Property

        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim start = FindXDataSection(applicationName)
            If start < 0 Then Return Nothing
            Return New ResultBuffer(mXData.GetRange(start, SectionEnd(mXData, start) - start).ToArray())
        End Function

        ' Index just after the xdata section that starts (with its 1001 name) at start.
        Private Shared Function SectionEnd(items As IList(Of TypedValue), start As Integer) As Integer
            Dim j = start + 1
            While j < items.Count AndAlso items(j).TypeCode <> 1001
                j += 1
            End While
            Return j
        End Function

        Private Function FindXDataSection(app As String) As Integer
            For i = 0 To mXData.Count - 1
                If mXData(i).TypeCode = 1001 AndAlso String.Equals(CStr(mXData(i).Value), app, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Private Sub RemoveXDataSection(app As String)
            Dim start = FindXDataSection(app)
            If start < 0 Then Return
            mXData.RemoveRange(start, SectionEnd(mXData, start) - start)
        End Sub

        ' Erasing an object also erases what it owns (attributes of a block reference).
        Public Sub [Erase]()
            Touch()
            mErased = True
            For Each child In Children().ToList()
                child.Erase()
            Next
        End Sub

        ' A copy of the object's state that is not in any database.
        Public Overridable Function Clone() As Object
            Dim r = ToRecord()
            Dim c = CType(Activator.CreateInstance(Me.GetType(), nonPublic:=True), DBObject)
            c.ReadFrom(r)
            c.mHandle = 0
            Return c
        End Function

        ' Exchanges the ids (handles) of the two objects; with swapXdata the xdata go with the ids.
        Public Sub SwapIdWith(otherId As ObjectId, swapXdata As Boolean, swapExtDicts As Boolean)
            Dim other = otherId.Target
            If other Is Nothing OrElse mDb Is Nothing OrElse other.mDb IsNot mDb Then Throw New InvalidOperationException("eWrongDatabase")
            Touch()
            other.Touch()
            mDb.SwapHandles(Me, other)
            ' swapExtDicts is ignored, so extension dictionaries never move with the ids as they
            ' can in AutoCAD.
            If swapXdata Then
                Dim x = mXData
                mXData = other.mXData
                other.mXData = x
            End If
        End Sub

        ' The live objects this one owns, in insertion order (none outside a database).
        Friend Function Children() As IEnumerable(Of DBObject)
            If mDb Is Nothing Then Return New DBObject() {}
            Return mDb.ChildrenOf(Me)
        End Function

        ' Records the object in the top transaction of its database (for rollback).
        Friend Sub Touch()
            If mDb Is Nothing Then Return
            Dim tr = mDb.TopTransaction
            If tr IsNot Nothing Then tr.Record(Me)
        End Sub

        Friend Function ToRecord() As DwgRecord
            Dim r As New DwgRecord(DrawingFile.KeywordOf(Me.GetType()), mDb)
            WriteTo(r)
            Return r
        End Function

        Protected Friend Overridable Sub WriteTo(r As DwgRecord)
            r.Put("handle", New Handle(mHandle))
            For Each section In DwgRecord.FormatXData(mXData)
                r.Put("xdata", section)
            Next
        End Sub

        Protected Friend Overridable Sub ReadFrom(r As DwgRecord)
            mHandle = r.HandleValue("handle")
            mXData = DwgRecord.ParseXData(r.All("xdata"))
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject

        Private mLayer As String = "0"
        Private mColor As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 256)
        Private mLineWeight As LineWeight = LineWeight.ByLayer

        Public Property Layer As String
            Get
                Return mLayer
            End Get
            Set(value As String)
                If mDb IsNot Nothing Then
                    Dim id = mDb.Layers.Find(value)
                    If id.IsNull Then Throw New InvalidOperationException("eKeyNotFound: layer " & value)
                    value = CType(id.Target, LayerTableRecord).Name
                End If
                mLayer = value
            End Set
        End Property

        Public Property LayerId As ObjectId
            Get
                If mDb Is Nothing Then Return ObjectId.Null
                Return mDb.Layers.Find(mLayer)
            End Get
            Set(value As ObjectId)
                Dim rec = TryCast(value.Target, LayerTableRecord)
                If rec Is Nothing Then Throw New InvalidOperationException("eInvalidInput: not a layer id")
                mLayer = rec.Name
            End Set
        End Property

        Public Property Color As Colors.Color
            Get
                Return mColor
            End Get
            Set(value As Colors.Color)
                mColor = value
            End Set
        End Property

        Public Property ColorIndex As Integer
            Get
                Return mColor.ColorIndex
            End Get
            Set(value As Integer)
                mColor = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property

        Public Property LineWeight As LineWeight
            Get
                Return mLineWeight
            End Get
            Set(value As LineWeight)
                mLineWeight = value
            End Set
        End Property

        ''' <summary>
        ''' Empty body: nothing is taken from the database, whereas AutoCAD sets the current layer,
        ''' color, linetype and other defaults on the entity.
        ''' </summary>
        Public Sub SetDatabaseDefaults()
        End Sub

        ''' <summary>
        ''' Highlight, Unhighlight and Draw do nothing here; in AutoCAD they change or redraw the
        ''' entity's display.
        ''' </summary>
        Public Sub Highlight()
        End Sub

        Public Sub Unhighlight()
        End Sub

        Public Sub Draw()
        End Sub

        ' Points that bound the entity (for GeometricExtents).
        Friend Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {}
        End Function

        ' The entity as a polyline for IntersectWith (Nothing: the entity has no path).
        Friend Overridable Function PathForIntersect(ByRef closed As Boolean) As IList(Of Point3d)
            Return Nothing
        End Function

        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts = ExtentPoints().ToList()
                If pts.Count = 0 Then Throw New InvalidOperationException("eNullExtents")
                Dim e As New Extents3d(pts(0), pts(0))
                For Each p In pts
                    e.AddPoint(p)
                Next
                Return e
            End Get
        End Property

        ''' <summary>
        ''' This base body leaves the geometry unchanged (Curve overrides it); AutoCAD transforms
        ''' the entity's geometry.
        ''' </summary>
        Public Overridable Sub TransformBy(transform As Matrix3d)
        End Sub

        ''' <summary>
        ''' This base body adds no points (Curve overrides it), whereas AutoCAD returns the entity's
        ''' stretch points.
        ''' </summary>
        Public Overridable Sub GetStretchPoints(stretchPoints As Point3dCollection)
        End Sub

        Public Overridable Sub JoinEntity(secondaryEntity As Entity)
            Throw New InvalidOperationException("eNotApplicable")
        End Sub

        ''' <summary>
        ''' intersectType and both graphic system markers are not passed on, so intersections cannot
        ''' be found on extended entities as AutoCAD does for the extending intersect types.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            AddIntersections(entityPointer, Nothing, points)
        End Sub

        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            ' Here too intersectType is not passed on; only the plane's normal is used, as the
            ' projection direction.
            AddIntersections(entityPointer, projectionPlane.Normal, points)
        End Sub

        Private Sub AddIntersections(other As Entity, dir As Vector3d?, points As Point3dCollection)
            Dim ac As Boolean, bc As Boolean
            Dim a = PathForIntersect(ac), b = other.PathForIntersect(bc)
            If a Is Nothing OrElse b Is Nothing OrElse a.Count = 0 OrElse b.Count = 0 Then Return
            For Each p In PolyMath.Intersect(a, ac, b, bc, dir)
                points.Add(p)
            Next
        End Sub

        Friend Sub CopyEntityProps(source As Entity)
            mLayer = source.mLayer
            mColor = source.mColor
            mLineWeight = source.mLineWeight
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("layer", mLayer)
            If mColor.ToString() <> "256" Then r.Put("color", mColor.ToString())
            If mLineWeight <> LineWeight.ByLayer Then r.Put("lweight", CInt(mLineWeight))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mLayer = r.Str("layer", "0")
            mColor = If(r.Has("color"), Colors.Color.Parse(r.Str("color")), Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 256))
            mLineWeight = CType(r.Int("lweight", CInt(LineWeight.ByLayer)), LineWeight)
        End Sub
    End Class

    ' Every curve is handled as a polyline (PolyMath): Pts gives its vertices, Closed its closure.
    ' Subclasses whose parameter is not the vertex index map it with ToPoly/FromPoly.
    Public MustInherit Class Curve
        Inherits Entity

        Private Const OnCurveTol As Double = 0.000001

        Friend Overridable Function Pts() As List(Of Point3d)
            Return New List(Of Point3d)
        End Function

        Friend Overridable ReadOnly Property IsClosedPath As Boolean
            Get
                Return False
            End Get
        End Property

        ' Replaces the geometry by these vertices (TransformBy, ReverseCurve, JoinEntity, end points).
        Friend Overridable Sub SetPts(pts As List(Of Point3d))
            Throw New InvalidOperationException("eNotApplicable")
        End Sub

        ' A new curve of the same class (not in a database) through these vertices.
        Friend Overridable Function NewLike(pts As List(Of Point3d), closed As Boolean) As Curve
            Throw New InvalidOperationException("eNotApplicable")
        End Function

        ' A new curve for a projection onto the plane (default: same class).
        Friend Overridable Function NewProjected(pts As List(Of Point3d), plane As Plane) As Curve
            Return NewLike(pts, IsClosedPath)
        End Function

        Friend Overridable Function ToPoly(param As Double) As Double
            Return param
        End Function

        Friend Overridable Function FromPoly(param As Double) As Double
            Return param
        End Function

        ' d(vertex-index parameter) / d(own parameter); constant for every class here.
        Friend Overridable ReadOnly Property PolyPerParam As Double
            Get
                Return 1
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Pts()
        End Function

        Friend Overrides Function PathForIntersect(ByRef closed As Boolean) As IList(Of Point3d)
            closed = IsClosedPath
            Return Pts()
        End Function

        Private Function Derived(pts As List(Of Point3d), closed As Boolean) As Curve
            Dim c = NewLike(pts, closed)
            c.CopyEntityProps(Me)
            Return c
        End Function

        Public ReadOnly Property Closed As Boolean
            Get
                Return IsClosedPath
            End Get
        End Property

        Public Overridable ReadOnly Property IsPlanar As Boolean
            Get
                Dim p = Pts()
                If p.Count < 4 Then Return True
                Dim n As Vector3d? = Nothing
                For i = 1 To p.Count - 2
                    Dim c = p(0).GetVectorTo(p(i)).CrossProduct(p(0).GetVectorTo(p(i + 1)))
                    If c.Length > 0.000000001 Then
                        n = c.GetNormal()
                        Exit For
                    End If
                Next
                If Not n.HasValue Then Return True
                Return p.All(Function(q) Math.Abs(p(0).GetVectorTo(q).DotProduct(n.Value)) <= OnCurveTol)
            End Get
        End Property

        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return FromPoly(0)
            End Get
        End Property

        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return FromPoly(PolyMath.EndParam(Pts(), IsClosedPath))
            End Get
        End Property

        Public Overridable Property StartPoint As Point3d
            Get
                Return PolyMath.PointAtParam(Pts(), IsClosedPath, 0)
            End Get
            Set(value As Point3d)
                Dim p = Pts()
                p(0) = value
                SetPts(p)
            End Set
        End Property

        Public Overridable Property EndPoint As Point3d
            Get
                Dim p = Pts()
                Return PolyMath.PointAtParam(p, IsClosedPath, PolyMath.EndParam(p, IsClosedPath))
            End Get
            Set(value As Point3d)
                Dim p = Pts()
                If IsClosedPath Then p(0) = value Else p(p.Count - 1) = value
                SetPts(p)
            End Set
        End Property

        Public Overridable Function GetDistanceAtParameter(value As Double) As Double
            Return PolyMath.DistAtParam(Pts(), IsClosedPath, ToPoly(value))
        End Function

        Public Overridable Function GetParameterAtDistance(dist As Double) As Double
            Return FromPoly(PolyMath.ParamAtDist(Pts(), IsClosedPath, dist))
        End Function

        Public Overridable Function GetPointAtParameter(value As Double) As Point3d
            Return PolyMath.PointAtParam(Pts(), IsClosedPath, ToPoly(value))
        End Function

        Public Overridable Function GetPointAtDist(value As Double) As Point3d
            Dim p = Pts()
            Return PolyMath.PointAtParam(p, IsClosedPath, PolyMath.ParamAtDist(p, IsClosedPath, value))
        End Function

        ' Parameter (vertex-index form) of a point that must lie on the curve.
        Private Function PolyParamOnCurve(point As Point3d) As Double
            Dim p = Pts()
            Dim t = PolyMath.ParamAtPoint(p, IsClosedPath, point)
            If PolyMath.PointAtParam(p, IsClosedPath, t).DistanceTo(point) > OnCurveTol Then
                Throw New ArgumentException("eInvalidInput: the point is not on the curve.")
            End If
            Return t
        End Function

        Public Overridable Function GetParameterAtPoint(point As Point3d) As Double
            Return FromPoly(PolyParamOnCurve(point))
        End Function

        Public Overridable Function GetDistAtPoint(point As Point3d) As Double
            Return PolyMath.DistAtParam(Pts(), IsClosedPath, PolyParamOnCurve(point))
        End Function

        Public Overridable Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            ' extend is ignored here (Line overrides this), while AutoCAD searches the extended
            ' curve when extend is True.
            Return PolyMath.ClosestPoint(Pts(), IsClosedPath, givenPoint)
        End Function

        Public Overridable Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            ' extend is ignored here too, unlike AutoCAD, which searches the extended curve when
            ' it is True.
            Return PolyMath.ClosestPointAlong(Pts(), IsClosedPath, givenPoint, direction)
        End Function

        ' Derivative with respect to the curve's own parameter (chain rule over ToPoly).
        Public Overridable Function GetFirstDerivative(value As Double) As Vector3d
            Return PolyMath.Tangent(Pts(), IsClosedPath, ToPoly(value)) * PolyPerParam
        End Function

        Public Overridable Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(FromPoly(PolyParamOnCurve(point)))
        End Function

        Public Overridable Function GetSplitCurves(parameters As DoubleCollection) As DBObjectCollection
            Dim ps As New List(Of Double)
            For Each v As Double In parameters
                ps.Add(ToPoly(v))
            Next
            Return SplitAtPoly(ps)
        End Function

        Public Overridable Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim ps As New List(Of Double)
            For Each p As Point3d In points
                ps.Add(PolyParamOnCurve(p))
            Next
            Return SplitAtPoly(ps)
        End Function

        Private Function SplitAtPoly(ps As List(Of Double)) As DBObjectCollection
            ps.Sort()
            Dim res As New DBObjectCollection()
            For Each piece In PolyMath.Split(Pts(), IsClosedPath, ps)
                res.Add(Derived(piece, False))
            Next
            Return res
        End Function

        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim res As New DBObjectCollection()
            res.Add(Derived(PolyMath.Offset(Pts(), IsClosedPath, offsetDist), IsClosedPath))
            Return res
        End Function

        Public Overridable Function GetOrthoProjectedCurve(planeToProjectOn As Plane) As Curve
            Return GetProjectedCurve(planeToProjectOn, planeToProjectOn.Normal)
        End Function

        Public Overridable Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            Dim c = NewProjected(PolyMath.ProjectOnPlane(Pts(), planeToProjectOn, projectionDirection), planeToProjectOn)
            c.CopyEntityProps(Me)
            Return c
        End Function

        Public Overridable Sub ReverseCurve()
            Dim p = Pts()
            If IsClosedPath AndAlso p.Count > 1 Then
                p.Reverse(1, p.Count - 1)
            Else
                p.Reverse()
            End If
            SetPts(p)
        End Sub

        Public Overridable Function GetGeCurve() As Curve3d
            Return New Curve3d(Pts(), IsClosedPath, AddressOf ToPoly)
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            SetPts(PolyMath.Transform(Pts(), transform))
        End Sub

        Public Overrides Sub GetStretchPoints(stretchPoints As Point3dCollection)
            For Each p In Pts()
                stretchPoints.Add(p)
            Next
        End Sub

        ' Joins a curve that touches this one at an end point (either direction).
        Public Overrides Sub JoinEntity(secondaryEntity As Entity)
            Dim other = TryCast(secondaryEntity, Curve)
            If other Is Nothing OrElse IsClosedPath OrElse other.IsClosedPath Then Throw New InvalidOperationException("eNotApplicable")
            Dim a = Pts(), b = other.Pts()
            Dim tol = OnCurveTol
            If a(a.Count - 1).DistanceTo(b(0)) <= tol Then
                a.AddRange(b.Skip(1))
            ElseIf a(a.Count - 1).DistanceTo(b(b.Count - 1)) <= tol Then
                b.Reverse()
                a.AddRange(b.Skip(1))
            ElseIf a(0).DistanceTo(b(b.Count - 1)) <= tol Then
                b.AddRange(a.Skip(1))
                a = b
            ElseIf a(0).DistanceTo(b(0)) <= tol Then
                b.Reverse()
                b.AddRange(a.Skip(1))
                a = b
            Else
                Throw New InvalidOperationException("eNotConnected: the curves do not meet at an end point.")
            End If
            SetPts(a)
        End Sub
    End Class

End Namespace
