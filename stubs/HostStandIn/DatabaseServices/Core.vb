' Stand-in for the host CAD program's API (not the real library): ids, handles, enums, typed values and the small collections.
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    ''' <summary>
    ''' Holds only a few members of the real DxfCode enum, which names many more group codes; each
    ''' value shown is the DXF group code number itself.
    ''' </summary>
    Public Enum DxfCode
        Start = 0
        Text = 1
        BlockName = 2
        LayerName = 8
        LayoutName = 410
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataHandle = 1005
        ExtendedDataReal = 1040
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum AnnotativeStates
        NotApplicable = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Structure Handle
        Private ReadOnly mValue As Long

        Public Sub New(value As Long)
            mValue = value
        End Sub

        Public ReadOnly Property Value As Long
            Get
                Return mValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mValue.ToString("X")
        End Function
    End Structure

    ' An id is the pair (database, handle); the object behind it is looked up in the database,
    ' so SwapIdWith can hand an id to another object.
    Public Structure ObjectId
        Friend ReadOnly Db As Database
        Friend ReadOnly HandleValue As Long

        Friend Sub New(db As Database, handle As Long)
            If handle <> 0 Then Me.Db = db
            HandleValue = handle
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Db Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Dim o = Target
                Return o IsNot Nothing AndAlso o.IsErased
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property

        Public ReadOnly Property ObjectClass As RXClass
            Get
                Dim o = Target
                If o Is Nothing Then Return Nothing
                Return New RXClass(HostStandIn.DrawingFile.DxfNameOf(o.GetType()))
            End Get
        End Property

        ' The object behind the id (erased or not), Nothing when there is none.
        Friend ReadOnly Property Target As DBObject
            Get
                If Db Is Nothing Then Return Nothing
                Return Db.Lookup(HandleValue)
            End Get
        End Property

        ' Opens the object outside any transaction of the caller; a write open is recorded in the
        ' database's top transaction so that its rollback restores the object.
        Friend Function GetObject(mode As OpenMode) As DBObject
            ' The real ObjectId.GetObject is public, needs an active top transaction and throws
            ' for an erased object; this one needs neither and returns erased objects as well.
            Dim o = Target
            If o Is Nothing Then Throw New InvalidOperationException("eInvalidObjectId: " & Handle.ToString())
            If mode = OpenMode.ForWrite Then o.Touch()
            Return o
        End Function

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Db Is b.Db AndAlso a.HandleValue = b.HandleValue
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = CType(obj, ObjectId)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return HandleValue.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return "(" & HandleValue.ToString() & ")"
        End Function
    End Structure

    Public Structure TypedValue
        Private ReadOnly mCode As Short
        Private ReadOnly mValue As Object

        Public Sub New(typeCode As Integer, value As Object)
            mCode = CShort(typeCode)
            mValue = value
        End Sub

        Public ReadOnly Property TypeCode As Short
            Get
                Return mCode
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return mValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "(" & mCode & "," & Convert.ToString(mValue, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public NotInheritable Class ResultBuffer
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of TypedValue)

        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then mItems.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            mItems.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return mItems.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class DBObjectCollection
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of DBObject)

        Public Sub New()
        End Sub

        Public Function Add(value As DBObject) As Integer
            mItems.Add(value)
            Return mItems.Count - 1
        End Function

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public Function Contains(value As DBObject) As Boolean
            Return mItems.Contains(value)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As DBObject
            Get
                Return mItems(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class ObjectIdCollection
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub New(ids As ObjectId())
            If ids IsNot Nothing Then mItems.AddRange(ids)
        End Sub

        Public Function Add(id As ObjectId) As Integer
            mItems.Add(id)
            Return mItems.Count - 1
        End Function

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return mItems(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class DoubleCollection
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mItems As New List(Of Double)

        Public Sub New()
        End Sub

        Public Sub New(values As Double())
            If values IsNot Nothing Then mItems.AddRange(values)
        End Sub

        Public Function Add(value As Double) As Integer
            mItems.Add(value)
            Return mItems.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Return mItems(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public Structure IdPair
        Private ReadOnly mKey As ObjectId
        Private ReadOnly mValue As ObjectId

        Friend Sub New(key As ObjectId, value As ObjectId)
            mKey = key
            mValue = value
        End Sub

        Public ReadOnly Property Key As ObjectId
            Get
                Return mKey
            End Get
        End Property

        Public ReadOnly Property Value As ObjectId
            Get
                Return mValue
            End Get
        End Property
    End Structure

    Public NotInheritable Class IdMapping
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly mPairs As New Dictionary(Of ObjectId, IdPair)

        Public Sub New()
        End Sub

        Friend Sub Add(pair As IdPair)
            mPairs(pair.Key) = pair
        End Sub

        Default Public ReadOnly Property Item(key As ObjectId) As IdPair
            Get
                Return mPairs(key)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mPairs.Values.GetEnumerator()
        End Function
    End Class

    Public Structure Transparency
        Private ReadOnly mAlpha As Byte

        Public Sub New(alpha As Byte)
            mAlpha = alpha
        End Sub

        Public ReadOnly Property Alpha As Byte
            Get
                Return mAlpha
            End Get
        End Property
    End Structure

    Public Class ObjectContext
        Inherits RXObject

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public Class AnnotationScale
        Inherits ObjectContext

        Friend Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class ObjectContextCollection
        Inherits RXObject

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Any name, whether or not such a scale is defined, gives a new AnnotationScale here on
        ''' each call, while the real collection holds only the drawing's own contexts.
        ''' </summary>
        Public Function GetContext(name As String) As ObjectContext
            Return New AnnotationScale(name)
        End Function
    End Class

    Public Class ObjectContextManager
        Inherits RXObject

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' The name is ignored and each call returns a new, empty collection, while the real
        ''' manager returns the collection registered under that name.
        ''' </summary>
        Public Function GetContextCollection(name As String) As ObjectContextCollection
            Return New ObjectContextCollection()
        End Function
    End Class

    Public Class ObjectEventArgs
        Inherits EventArgs

        Friend Sub New(obj As DBObject)
            DBObject = obj
        End Sub

        Public ReadOnly Property DBObject As DBObject
    End Class

    Public Structure Extents3d
        Private mMin As Geometry.Point3d
        Private mMax As Geometry.Point3d

        Public Sub New(min As Geometry.Point3d, max As Geometry.Point3d)
            mMin = min
            mMax = max
        End Sub

        Public ReadOnly Property MinPoint As Geometry.Point3d
            Get
                Return mMin
            End Get
        End Property

        Public ReadOnly Property MaxPoint As Geometry.Point3d
            Get
                Return mMax
            End Get
        End Property

        Public Sub AddPoint(p As Geometry.Point3d)
            mMin = New Geometry.Point3d(Math.Min(mMin.X, p.X), Math.Min(mMin.Y, p.Y), Math.Min(mMin.Z, p.Z))
            mMax = New Geometry.Point3d(Math.Max(mMax.X, p.X), Math.Max(mMax.Y, p.Y), Math.Max(mMax.Z, p.Z))
        End Sub
    End Structure

End Namespace
