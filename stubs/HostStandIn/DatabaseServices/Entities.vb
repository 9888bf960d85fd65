' Stand-in for the host CAD program's API (not the real library): points, faces, texts, attributes, block references, hatches and solids.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HostStandIn

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module EntityHelp
        ' Rotation (plan angle of the transformed X axis) and length factor of a transform.
        Friend Sub AxisChange(m As Matrix3d, angle As Double, ByRef newAngle As Double, ByRef factor As Double)
            Dim v = m.ApplyVector(New Vector3d(Math.Cos(angle), Math.Sin(angle), 0))
            newAngle = Math.Atan2(v.Y, v.X)
            If newAngle < 0 Then newAngle += 2 * Math.PI
            factor = v.Length
        End Sub
    End Module

    <DwgKind("POINT")>
    Public Class DBPoint
        Inherits Entity

        Private mPosition As Point3d

        Friend Sub New()
        End Sub

        Public Sub New(position As Point3d)
            mPosition = position
        End Sub

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {mPosition}
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            mPosition = transform.Apply(mPosition)
        End Sub

        Public Overrides Sub GetStretchPoints(stretchPoints As Point3dCollection)
            stretchPoints.Add(mPosition)
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pos", mPosition)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPosition = r.Pt("pos")
        End Sub
    End Class

    ' 3D face with four corners (a triangle repeats its third corner).
    <DwgKind("3DFACE")>
    Public Class Face
        Inherits Entity

        Private mPts As New List(Of Point3d)
        Private mVisible As Boolean() = {True, True, True, True}

        Friend Sub New()
        End Sub

        Public Sub New(pt0 As Point3d, pt1 As Point3d, pt2 As Point3d, edge1Visible As Boolean, edge2Visible As Boolean, edge3Visible As Boolean, edge4Visible As Boolean)
            mPts = New List(Of Point3d) From {pt0, pt1, pt2, pt2}
            mVisible = {edge1Visible, edge2Visible, edge3Visible, edge4Visible}
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return mPts
        End Function

        Friend Overrides Function PathForIntersect(ByRef closed As Boolean) As IList(Of Point3d)
            closed = True
            Dim res As New List(Of Point3d)
            For Each p In mPts
                If Not res.Any(Function(q) q.DistanceTo(p) = 0) Then res.Add(p)
            Next
            Return res
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            mPts = PolyMath.Transform(mPts, transform)
        End Sub

        Public Overrides Sub GetStretchPoints(stretchPoints As Point3dCollection)
            For Each p In mPts
                stretchPoints.Add(p)
            Next
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pts", mPts)
            If Not mVisible.All(Function(v) v) Then r.Put("visible", String.Join("", mVisible.Select(Function(v) If(v, "1", "0"))))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPts = r.Pts("pts")
            If mPts.Count = 3 Then mPts.Add(mPts(2))
            If mPts.Count <> 4 Then Throw New FormatException("3DFACE needs 3 or 4 points")
            Dim v = r.Str("visible", "1111")
            mVisible = Enumerable.Range(0, 4).Select(Function(i) i >= v.Length OrElse v(i) <> "0"c).ToArray()
        End Sub
    End Class

    <DwgKind("TEXT")>
    Public Class DBText
        Inherits Entity

        Private mPosition As Point3d
        Private mText As String = ""
        Private mHeight As Double = 2.5
        Private mRotation As Double

        Public Sub New()
        End Sub

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Public Property TextString As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, "")
            End Set
        End Property

        Public Property Height As Double
            Get
                Return mHeight
            End Get
            Set(value As Double)
                mHeight = value
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        ' Approximate text box: 0.8 height per character.
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim w = 0.8 * mHeight * Math.Max(1, mText.Length)
            Dim u = New Vector3d(Math.Cos(mRotation), Math.Sin(mRotation), 0)
            Dim v = New Vector3d(-Math.Sin(mRotation), Math.Cos(mRotation), 0)
            Return {mPosition, mPosition + u * w, mPosition + u * w + v * mHeight, mPosition + v * mHeight}
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim f As Double
            AxisChange(transform, mRotation, mRotation, f)
            mHeight *= f
            mPosition = transform.Apply(mPosition)
        End Sub

        Public Overrides Sub GetStretchPoints(stretchPoints As Point3dCollection)
            stretchPoints.Add(mPosition)
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pos", mPosition)
            r.Put("text", mText)
            r.Put("height", mHeight)
            If mRotation <> 0 Then r.Put("rot", mRotation)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPosition = r.Pt("pos")
            mText = r.Str("text")
            mHeight = r.Dbl("height", 2.5)
            mRotation = r.Dbl("rot")
        End Sub
    End Class

    <DwgKind("ATTDEF")>
    Public Class AttributeDefinition
        Inherits DBText

        Private mTag As String = ""
        Private mConstant As Boolean
        Private mLock As Boolean

        ''' <summary>
        ''' Here the parameterless constructor is Friend, so only code in this assembly can create
        ''' one with New; AutoCAD's AttributeDefinition has a public parameterless constructor.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public Property Tag As String
            Get
                Return mTag
            End Get
            Set(value As String)
                mTag = value
            End Set
        End Property

        Public Property Constant As Boolean
            Get
                Return mConstant
            End Get
            Set(value As Boolean)
                mConstant = value
            End Set
        End Property

        Public Property LockPositionInBlock As Boolean
            Get
                Return mLock
            End Get
            Set(value As Boolean)
                mLock = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("tag", mTag)
            If mConstant Then r.Put("constant", True)
            If mLock Then r.Put("lock", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mTag = r.Str("tag")
            mConstant = r.Bool("constant")
            mLock = r.Bool("lock")
        End Sub
    End Class

    ' An attribute value of a block reference (owned by the reference).
    <DwgKind("ATTRIB")>
    Public Class AttributeReference
        Inherits DBText

        Private mTag As String = ""
        Private mLock As Boolean

        Public Sub New()
        End Sub

        Public Property Tag As String
            Get
                Return mTag
            End Get
            Set(value As String)
                mTag = value
            End Set
        End Property

        Public ReadOnly Property LockPositionInBlock As Boolean
            Get
                Return mLock
            End Get
        End Property

        ' Tag, default text, layer and placement from the definition, placed by the block transform.
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            mTag = attDef.Tag
            mLock = attDef.LockPositionInBlock
            TextString = attDef.TextString
            CopyEntityProps(attDef)
            Position = attDef.Position
            Height = attDef.Height
            Rotation = attDef.Rotation
            TransformBy(blockTransform)
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("tag", mTag)
            If mLock Then r.Put("lock", True)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mTag = r.Str("tag")
            mLock = r.Bool("lock")
        End Sub
    End Class

    ' The attributes of a block reference: the AttributeReference objects it owns.
    Public NotInheritable Class AttributeCollection
        Inherits RXObject
        Implements IEnumerable

        Private ReadOnly mOwner As BlockReference

        Friend Sub New(owner As BlockReference)
            mOwner = owner
        End Sub

        Private Function Items() As List(Of ObjectId)
            Return mOwner.Children().OfType(Of AttributeReference)().Select(Function(a) a.ObjectId).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property

        Public Function AppendAttribute(attributeReference As AttributeReference) As ObjectId
            Dim db = mOwner.Database
            If db Is Nothing Then Throw New InvalidOperationException("eNotInDatabase: append the block reference first")
            Return db.AddObject(attributeReference, mOwner.ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function
    End Class

    <DwgKind("INSERT")>
    Public Class BlockReference
        Inherits Entity

        Private mBlock As ObjectId
        Private mPosition As Point3d
        Private mRotation As Double
        Private mScale As New Scale3d(1)

        Friend Sub New()
        End Sub

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            mPosition = position
            mBlock = blockTableRecord
        End Sub

        Public Property Position As Point3d
            Get
                Return mPosition
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = value
            End Set
        End Property

        Public Property ScaleFactors As Scale3d
            Get
                Return mScale
            End Get
            Set(value As Scale3d)
                mScale = value
            End Set
        End Property

        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return mBlock
            End Get
        End Property

        Private ReadOnly Property Definition As BlockTableRecord
            Get
                Return TryCast(mBlock.Target, BlockTableRecord)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Dim d = Definition
                Return If(d Is Nothing, "", d.Name)
            End Get
        End Property

        ' Block coordinates -> world: move the base point to the origin, scale, rotate, move to the position.
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim d = Definition
                Dim base = If(d Is Nothing, Point3d.Origin, d.Origin)
                Return Matrix3d.Displacement(mPosition.GetAsVector()) *
                    Matrix3d.Rotation(mRotation, Vector3d.ZAxis, Point3d.Origin) *
                    Matrix3d.Scaling(mScale.X, mScale.Y, mScale.Z, Point3d.Origin) *
                    Matrix3d.Displacement(base.GetAsVector().Negate())
            End Get
        End Property

        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim res As New List(Of Point3d)
            Dim d = Definition
            If d IsNot Nothing Then
                Dim m = BlockTransform
                For Each e In d.Children().OfType(Of Entity)()
                    If TypeOf e Is AttributeDefinition Then Continue For
                    res.AddRange(e.ExtentPoints().Select(Function(p) m.Apply(p)))
                Next
            End If
            For Each a In Children().OfType(Of Entity)()
                res.AddRange(a.ExtentPoints())
            Next
            If res.Count = 0 Then res.Add(mPosition)
            Return res
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim fx As Double, fy As Double, a2 As Double
            AxisChange(transform, mRotation, a2, fx)
            AxisChange(transform, mRotation + Math.PI / 2, Nothing, fy)
            Dim fz = transform.ApplyVector(Vector3d.ZAxis).Length
            mRotation = a2
            mScale = New Scale3d(mScale.X * fx, mScale.Y * fy, mScale.Z * fz)
            mPosition = transform.Apply(mPosition)
        End Sub

        Public Overrides Sub GetStretchPoints(stretchPoints As Point3dCollection)
            stretchPoints.Add(mPosition)
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("block", Name)
            r.Put("pos", mPosition)
            If mRotation <> 0 Then r.Put("rot", mRotation)
            If mScale.X <> 1 OrElse mScale.Y <> 1 OrElse mScale.Z <> 1 Then r.Put("scale", New Point3d(mScale.X, mScale.Y, mScale.Z))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mBlock = If(r.Db Is Nothing, ObjectId.Null, r.Db.Blocks.Find(r.Str("block")))
            If mBlock.IsNull Then Throw New FormatException("INSERT of unknown block '" & r.Str("block") & "'")
            mPosition = r.Pt("pos")
            mRotation = r.Dbl("rot")
            Dim s = If(r.Has("scale"), r.Pt("scale"), New Point3d(1, 1, 1))
            mScale = New Scale3d(s.X, s.Y, s.Z)
        End Sub
    End Class

    ' Hatch with its boundary loops copied from the boundary curves.
    <DwgKind("HATCH")>
    Public Class Hatch
        Inherits Entity

        Private mPattern As String = ""
        Private mLoops As New List(Of List(Of Point3d))

        Public Sub New()
        End Sub

        Public ReadOnly Property PatternName As String
            Get
                Return mPattern
            End Get
        End Property

        Public Sub SetHatchPattern(patType As HatchPatternType, name As String)
            ' This stub ignores patType and keeps only the name; AutoCAD's SetHatchPattern also
            ' records the pattern type.
            mPattern = name
        End Sub

        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            ' loopType is ignored, so every loop is stored alike as a flat run of points gathered
            ' from the curves; AutoCAD's AppendLoop keeps the loop type with each loop.
            Dim pts As New List(Of Point3d)
            For Each id As ObjectId In dbObjIds
                Dim c = TryCast(id.Target, Curve)
                If c Is Nothing Then Throw New InvalidOperationException("eInvalidInput: a hatch loop needs curves")
                pts.AddRange(c.Pts())
            Next
            mLoops.Add(pts)
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return mLoops.SelectMany(Function(l) l)
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            mLoops = mLoops.Select(Function(l) PolyMath.Transform(l, transform)).ToList()
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("pattern", mPattern)
            For Each l In mLoops
                r.Put("loop", l)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mPattern = r.Str("pattern")
            mLoops = r.All("loop").Select(Function(s) s.Split(";"c).Select(Function(p) DwgRecord.ParsePt(p)).ToList()).ToList()
        End Sub
    End Class

    Public Class SweepOptions
        Inherits DisposableWrapper

        Public Sub New()
        End Sub
    End Class

    ' Solid kept as the extruded profile corners and the extrusion vector.
    <DwgKind("3DSOLID")>
    Public Class Solid3d
        Inherits Entity

        Private mProfile As New List(Of Point3d)
        Private mDir As Vector3d

        Public Sub New()
        End Sub

        Public Sub CreateExtrudedSolid(profile As Entity, extrudeVector As Vector3d, sweepOptions As SweepOptions)
            Dim closed As Boolean
            ' sweepOptions is ignored here, and the solid keeps only the profile's corner points
            ' from PathForIntersect plus the vector; AutoCAD builds real solid geometry from the
            ' profile and applies the sweep options.
            Dim p = profile.PathForIntersect(closed)
            mProfile = If(p Is Nothing, New List(Of Point3d), p.ToList())
            mDir = extrudeVector
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return mProfile.Concat(mProfile.Select(Function(q) q + mDir))
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("profile", mProfile)
            r.Put("dir", New Point3d(mDir.X, mDir.Y, mDir.Z))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mProfile = r.Pts("profile")
            Dim d = r.Pt("dir")
            mDir = New Vector3d(d.X, d.Y, d.Z)
        End Sub
    End Class

End Namespace
