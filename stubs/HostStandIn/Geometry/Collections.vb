' Stand-in for the host CAD program's API (not the real library): point collections.
Namespace Autodesk.AutoCAD.Geometry

    ' Contains compares points with the equal-point tolerance (1e-10), not bit for bit.
    Public NotInheritable Class Point3dCollection
        Implements IList, IDisposable

        Friend Const EqualPoint As Double = 0.0000000001
        Private ReadOnly mItems As New List(Of Point3d)

        Public Sub New()
        End Sub

        Friend Sub New(pts As IEnumerable(Of Point3d))
            mItems.AddRange(pts)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public Property Item(index As Integer) As Point3d
            Get
                Return mItems(index)
            End Get
            Set(value As Point3d)
                mItems(index) = value
            End Set
        End Property

        Public Function Add(p As Point3d) As Integer
            mItems.Add(p)
            Return mItems.Count - 1
        End Function

        Public Sub RemoveAt(index As Integer) Implements IList.RemoveAt
            mItems.RemoveAt(index)
        End Sub

        Public Function Contains(p As Point3d) As Boolean
            Return IndexOf(p) >= 0
        End Function

        Friend Function IndexOf(p As Point3d) As Integer
            For i = 0 To mItems.Count - 1
                If mItems(i).DistanceTo(p) <= EqualPoint Then Return i
            Next
            Return -1
        End Function

        Friend Function ToList() As List(Of Point3d)
            Return New List(Of Point3d)(mItems)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function

        ''' <summary>
        ''' Dispose does nothing in this stub, unlike the library's collection, which frees the
        ''' native point storage it wraps.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Property IListItem(index As Integer) As Object Implements IList.Item
            Get
                Return mItems(index)
            End Get
            Set(value As Object)
                mItems(index) = CType(value, Point3d)
            End Set
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return mItems
            End Get
        End Property

        Private ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Private Function IListAdd(value As Object) As Integer Implements IList.Add
            Return Add(CType(value, Point3d))
        End Function

        Private Function IListContains(value As Object) As Boolean Implements IList.Contains
            Return TypeOf value Is Point3d AndAlso Contains(CType(value, Point3d))
        End Function

        Private Function IListIndexOf(value As Object) As Integer Implements IList.IndexOf
            If TypeOf value Is Point3d Then Return IndexOf(CType(value, Point3d))
            Return -1
        End Function

        Private Sub IListInsert(index As Integer, value As Object) Implements IList.Insert
            mItems.Insert(index, CType(value, Point3d))
        End Sub

        Private Sub IListRemove(value As Object) Implements IList.Remove
            Dim i = IListIndexOf(value)
            If i >= 0 Then mItems.RemoveAt(i)
        End Sub

        Private Sub IListClear() Implements IList.Clear
            mItems.Clear()
        End Sub

        Private Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            CType(mItems, ICollection).CopyTo(array, index)
        End Sub
    End Class

    ' Contains compares points with the equal-point tolerance (1e-10), not bit for bit.
    Public NotInheritable Class Point2dCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly mItems As New List(Of Point2d)

        Public Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public Property Item(index As Integer) As Point2d
            Get
                Return mItems(index)
            End Get
            Set(value As Point2d)
                mItems(index) = value
            End Set
        End Property

        Public Function Add(p As Point2d) As Integer
            mItems.Add(p)
            Return mItems.Count - 1
        End Function

        Public Function Contains(p As Point2d) As Boolean
            Return mItems.Any(Function(q) q.GetDistanceTo(p) <= Point3dCollection.EqualPoint)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function

        ''' <summary>
        ''' As in Point3dCollection, Dispose is empty here, whereas the library's class releases its
        ''' native storage.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
