' Stand-in for the host CAD program's API (not the real library): the drawing database and its transactions.
Imports Autodesk.AutoCAD.Runtime
Imports HostStandIn

Namespace Autodesk.AutoCAD.DatabaseServices

    ' Objects live in a handle table (erased ones stay until saved) and in insertion order.
    ' Ownership (block -> entities, table -> records, insert -> attributes) is kept on the owned
    ' object, so a rollback that removes an object also removes it from its owner.
    Public NotInheritable Class Database
        Inherits DisposableWrapper

        Private ReadOnly mByHandle As New Dictionary(Of Long, DBObject)
        Private ReadOnly mOrder As New List(Of DBObject)
        Private mNextHandle As Long = 1
        ' Owner handle -> owned objects in insertion order; Nothing = rebuild on next use.
        Private mChildren As Dictionary(Of Long, List(Of DBObject))
        Friend ReadOnly Transactions As New List(Of Transaction)
        Private ReadOnly mTm As TransactionManager

        Friend ReadOnly Blocks As BlockTable
        Friend ReadOnly Layers As LayerTable
        Friend ReadOnly Linetypes As LinetypeTable
        Friend ReadOnly RegApps As RegAppTable
        Friend ReadOnly ModelSpace As BlockTableRecord
        ' Records of the standard objects as created, to leave unchanged ones out of a saved file.
        Friend ReadOnly Defaults As New Dictionary(Of Long, String)
        ' Drawing-file bookkeeping: handles present when loaded, and ERASED lines read.
        Friend ReadOnly LoadedHandles As New HashSet(Of Long)
        Friend ReadOnly ErasedAtLoad As New List(Of Long)

        Friend Sub New()
            mTm = New TransactionManager(Me)
            Blocks = New BlockTable()
            Layers = New LayerTable()
            Linetypes = New LinetypeTable()
            RegApps = New RegAppTable()
            For Each t As DBObject In New DBObject() {Blocks, Layers, Linetypes, RegApps}
                AddObject(t)
            Next
            ModelSpace = New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace}
            Blocks.Add(ModelSpace)
            Layers.Add(New LayerTableRecord() With {.Name = "0"})
            For Each n In {"ByBlock", "ByLayer", "Continuous"}
                Linetypes.Add(New LinetypeTableRecord() With {.Name = n})
            Next
            RegApps.Add(New RegAppTableRecord() With {.Name = "ACAD"})
            For Each o In mOrder
                Defaults(o.mHandle) = o.ToRecord().ToLine()
            Next
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTm
            End Get
        End Property

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return Blocks.ObjectId
            End Get
        End Property

        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return Layers.ObjectId
            End Get
        End Property

        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return Linetypes.ObjectId
            End Get
        End Property

        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return RegApps.ObjectId
            End Get
        End Property

        ''' <summary>
        ''' Always model space in this stub, unlike AutoCAD, where this gives the paper space block
        ''' when a layout is the current space.
        ''' </summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return ModelSpace.ObjectId
            End Get
        End Property

        ''' <summary>
        ''' Always the id of layer "0" in this stub, unlike AutoCAD, where Clayer gives whichever
        ''' layer is current in the drawing.
        ''' </summary>
        Public ReadOnly Property Clayer As ObjectId
            Get
                Return Layers.Find("0")
            End Get
        End Property

        Public ReadOnly Property Handseed As Handle
            Get
                Return New Handle(mNextHandle)
            End Get
        End Property

        ''' <summary>
        ''' A new fixed "1:1" scale on each call in this stub, unlike AutoCAD, which gives the
        ''' drawing's current annotation scale.
        ''' </summary>
        Public ReadOnly Property Cannoscale As AnnotationScale
            Get
                Return New AnnotationScale("1:1")
            End Get
        End Property

        Public ReadOnly Property ObjectContextManager As ObjectContextManager
            Get
                Return New ObjectContextManager()
            End Get
        End Property

        ''' <summary>
        ''' createIfNotFound and xRefId are ignored, so an unknown handle always throws here, unlike
        ''' AutoCAD, which gives an id for the handle when createIfNotFound is True.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, xRefId As Integer) As ObjectId
            If Not mByHandle.ContainsKey(objHandle.Value) Then Throw New InvalidOperationException("eUnknownHandle: " & objHandle.ToString())
            Return New ObjectId(Me, objHandle.Value)
        End Function

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            If mByHandle.ContainsKey(objHandle.Value) Then
                id = New ObjectId(Me, objHandle.Value)
                Return True
            End If
            id = ObjectId.Null
            Return False
        End Function

        ' Copies the objects (with what they own) into the owner block; mapping gets old -> new ids.
        Public Sub DeepCloneObjects(identifiers As ObjectIdCollection, ownerId As ObjectId, mapping As IdMapping, deferXlation As Boolean)
            Dim owner = ownerId.Target
            For Each id As ObjectId In identifiers
                Dim src = id.Target
                If src Is Nothing Then Throw New InvalidOperationException("eInvalidObjectId")
                Dim copy = CloneInto(src, ownerId)
                mapping.Add(New IdPair(id, copy.ObjectId))
            Next
        End Sub

        Private Function CloneInto(src As DBObject, ownerId As ObjectId) As DBObject
            Dim copy = CType(src.Clone(), DBObject)
            AddObject(copy, ownerId)
            For Each child In ChildrenOf(src).ToList()
                CloneInto(child, copy.ObjectId)
            Next
            Return copy
        End Function

        ' ---- Friend plumbing (contract 1) ----

        ' Adds a new object with the next handle (an entity goes into model space); it is removed
        ' again if the current transaction is rolled back.
        Friend Function AddObject(obj As DBObject) As ObjectId
            Return AddObject(obj, If(TypeOf obj Is Entity AndAlso ModelSpace IsNot Nothing, ModelSpace.ObjectId, ObjectId.Null))
        End Function

        Friend Function AddObject(obj As DBObject, ownerId As ObjectId) As ObjectId
            If obj.mDb IsNot Nothing Then Throw New InvalidOperationException("eAlreadyInDb")
            Dim h = mNextHandle
            mNextHandle += 1
            Insert(obj, h, ownerId)
            Dim tr = TopTransaction
            If tr IsNot Nothing Then tr.RecordAdded(obj)
            Return obj.ObjectId
        End Function

        ' Puts an object under a given handle (drawing-file loading).
        Friend Sub Insert(obj As DBObject, handle As Long, ownerId As ObjectId)
            If mByHandle.ContainsKey(handle) Then Throw New InvalidOperationException("eDuplicateHandle: " & handle.ToString("X"))
            obj.mDb = Me
            obj.mHandle = handle
            obj.mOwner = ownerId
            obj.mErased = False
            mByHandle(handle) = obj
            mOrder.Add(obj)
            If handle >= mNextHandle Then mNextHandle = handle + 1
            If mChildren IsNot Nothing AndAlso Not ownerId.IsNull Then ChildList(ownerId.HandleValue).Add(obj)
        End Sub

        Friend Sub ReserveHandle(handle As Long)
            If handle >= mNextHandle Then mNextHandle = handle + 1
        End Sub

        ' Takes objects out of the database for good (rollback of their addition).
        Friend Sub Remove(objs As HashSet(Of DBObject))
            For Each obj In objs
                Unregister(obj)
                obj.mDb = Nothing
                obj.mOwner = ObjectId.Null
            Next
            mOrder.RemoveAll(Function(o) objs.Contains(o))
            Changed()
        End Sub

        Friend Sub Unregister(obj As DBObject)
            Dim cur As DBObject = Nothing
            If mByHandle.TryGetValue(obj.mHandle, cur) AndAlso cur Is obj Then mByHandle.Remove(obj.mHandle)
        End Sub

        Friend Sub Register(obj As DBObject)
            mByHandle(obj.mHandle) = obj
        End Sub

        Friend Sub SwapHandles(a As DBObject, b As DBObject)
            Dim h = a.mHandle
            a.mHandle = b.mHandle
            b.mHandle = h
            mByHandle(a.mHandle) = a
            mByHandle(b.mHandle) = b
        End Sub

        Friend Function Lookup(handle As Long) As DBObject
            Dim o As DBObject = Nothing
            mByHandle.TryGetValue(handle, o)
            Return o
        End Function

        ' To be called after owners were set directly (loading, rollback).
        Friend Sub Changed()
            mChildren = Nothing
        End Sub

        Private Function ChildList(ownerHandle As Long) As List(Of DBObject)
            Dim l As List(Of DBObject) = Nothing
            If Not mChildren.TryGetValue(ownerHandle, l) Then
                l = New List(Of DBObject)
                mChildren(ownerHandle) = l
            End If
            Return l
        End Function

        ' All live (not erased) objects in insertion order.
        Friend ReadOnly Property Objects As IEnumerable(Of DBObject)
            Get
                Return mOrder.Where(Function(o) Not o.mErased).ToList()
            End Get
        End Property

        ' All objects including erased ones, in insertion order.
        Friend ReadOnly Property AllObjects As IEnumerable(Of DBObject)
            Get
                Return mOrder
            End Get
        End Property

        ' Live objects owned by the given one, in insertion order.
        Friend Function ChildrenOf(owner As DBObject) As IEnumerable(Of DBObject)
            If mChildren Is Nothing Then
                mChildren = New Dictionary(Of Long, List(Of DBObject))
                For Each o In mOrder
                    If Not o.mOwner.IsNull Then ChildList(o.mOwner.HandleValue).Add(o)
                Next
            End If
            Dim res As List(Of DBObject) = Nothing
            If owner.mDb IsNot Me OrElse Not mChildren.TryGetValue(owner.mHandle, res) Then Return New DBObject() {}
            Return res.Where(Function(o) Not o.mErased)
        End Function

        ' True for an entity owned by the model space block.
        Friend Function InModelSpace(obj As DBObject) As Boolean
            Return obj.mDb Is Me AndAlso obj.mOwner = ModelSpace.ObjectId
        End Function

        Friend ReadOnly Property TopTransaction As Transaction
            Get
                If Transactions.Count = 0 Then Return Nothing
                Return Transactions(Transactions.Count - 1)
            End Get
        End Property
    End Class

    Public Class TransactionManager
        Inherits RXObject

        Friend ReadOnly Db As Database

        Protected Friend Sub New(db As Database)
            Me.Db = db
        End Sub

        Public Overridable Function StartTransaction() As Transaction
            Dim tr As New Transaction(Db, Me)
            Db.Transactions.Add(tr)
            Return tr
        End Function

        ''' <summary>
        ''' The open-close transaction joins the same stack as ordinary ones in this stub, so it
        ''' becomes TopTransaction and its records pass to an enclosing transaction on Commit; in
        ''' AutoCAD it stays outside the transaction manager's stack.
        ''' </summary>
        Public Overridable Function StartOpenCloseTransaction() As OpenCloseTransaction
            Dim tr As New OpenCloseTransaction(Db, Me)
            Db.Transactions.Add(tr)
            Return tr
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Dim tr = Db.TopTransaction
            If tr Is Nothing Then Throw New InvalidOperationException("eNoActiveTransactions")
            tr.AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    ' Every object a transaction opens, erases or swaps is recorded once (its record, erased
    ' flag and owner); Dispose without Commit restores those records and removes the objects the
    ' transaction added. Commit hands the records to the enclosing transaction, if any.
    Public Class Transaction
        Inherits RXObject

        Private ReadOnly mDb As Database
        Private ReadOnly mTm As TransactionManager
        Private ReadOnly mSnapshots As New Dictionary(Of DBObject, Snapshot)
        Private ReadOnly mAdded As New HashSet(Of DBObject)
        Private ReadOnly mOpened As New List(Of DBObject)
        Private mDone As Boolean

        Private Class Snapshot
            Public Db As Database
            Public Record As DwgRecord
            Public Erased As Boolean
            Public Owner As ObjectId
        End Class

        Friend Sub New(db As Database, tm As TransactionManager)
            mDb = db
            mTm = tm
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTm
            End Get
        End Property

        ' True when the transaction already holds the object (recorded or added).
        Private Function Holds(obj As DBObject) As Boolean
            Return mSnapshots.ContainsKey(obj) OrElse mAdded.Contains(obj)
        End Function

        Friend Sub Record(obj As DBObject)
            If mDone OrElse Holds(obj) Then Return
            TakeSnapshot(obj, New Snapshot With {.Db = obj.mDb, .Record = obj.ToRecord(), .Erased = obj.mErased, .Owner = obj.mOwner})
        End Sub

        Friend Sub RecordAdded(obj As DBObject)
            If mAdded.Add(obj) Then mOpened.Add(obj)
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function

        ''' <summary>
        ''' forceOpenOnLockedLayer is ignored and layer locks are never checked here, unlike
        ''' AutoCAD, which refuses to open an entity on a locked layer for write unless this flag is
        ''' set.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If mDone Then Throw New InvalidOperationException("eNoActiveTransactions")
            If id.IsNull Then Throw New InvalidOperationException("eNullObjectId")
            Dim obj = id.Target
            If obj Is Nothing Then Throw New InvalidOperationException("eInvalidObjectId: " & id.Handle.ToString())
            If obj.mErased AndAlso Not openErased Then Throw New InvalidOperationException("eWasErased: " & id.Handle.ToString())
            Dim first = Not Holds(obj)
            Record(obj)
            If mode = OpenMode.ForWrite Then
                obj.mWrite = True
            ElseIf first Then
                obj.mWrite = False
            End If
            Return obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            ' A vertex appended to a 3D polyline lives in its polyline's vertex list.
            If TypeOf obj Is PolylineVertex3d Then Return
            If obj.mDb Is Nothing Then Throw New InvalidOperationException("eNotInDatabase: append the object first")
            If add Then RecordAdded(obj)
        End Sub

        Public Function GetAllObjects() As DBObjectCollection
            Dim res As New DBObjectCollection()
            For Each o In mOpened
                res.Add(o)
            Next
            Return res
        End Function

        Public Overridable Sub Commit()
            If mDone Then Throw New InvalidOperationException("eNoActiveTransactions")
            Dim i = mDb.Transactions.IndexOf(Me)
            Dim parent = If(i > 0, mDb.Transactions(i - 1), Nothing)
            If parent IsNot Nothing Then
                For Each kv In mSnapshots
                    parent.TakeSnapshot(kv.Key, kv.Value)
                Next
                For Each o In mAdded
                    parent.RecordAdded(o)
                Next
            End If
            Finish()
        End Sub

        Private Sub TakeSnapshot(obj As DBObject, s As Snapshot)
            If Holds(obj) Then Return
            mSnapshots(obj) = s
            mOpened.Add(obj)
        End Sub

        Friend Sub Abort()
            If mDone Then Return
            ' Take every involved object out of its handle table, restore, then put back.
            For Each o In mSnapshots.Keys.Concat(mAdded)
                If o.mDb IsNot Nothing Then o.mDb.Unregister(o)
            Next
            For Each g In mAdded.Where(Function(o) o.mDb IsNot Nothing).GroupBy(Function(o) o.mDb)
                g.Key.Remove(New HashSet(Of DBObject)(g))
            Next
            For Each kv In mSnapshots
                Dim o = kv.Key, sn = kv.Value
                o.ReadFrom(sn.Record)
                o.mErased = sn.Erased
                o.mOwner = sn.Owner
                o.mDb = sn.Db
                sn.Db.Register(o)
                sn.Db.Changed()
            Next
            mDb.Changed()
            Finish()
        End Sub

        Private Sub Finish()
            mDone = True
            For Each o In mOpened
                o.mWrite = False
            Next
            mDb.Transactions.Remove(Me)
        End Sub

        Public Overrides Sub Dispose()
            If Not mDone Then Abort()
        End Sub
    End Class

    ''' <summary>
    ''' Adds nothing to Transaction in this stub: it records, commits and rolls back exactly as an
    ''' ordinary transaction does, and AddNewlyCreatedDBObject on the manager can reach it.
    ''' </summary>
    Public Class OpenCloseTransaction
        Inherits Transaction

        Friend Sub New(db As Database, tm As TransactionManager)
            MyBase.New(db, tm)
        End Sub
    End Class

End Namespace
