' Stand-in for the host CAD program's API (not the real library): documents, the document manager and document locks.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return HostStandIn.HostSession.Documents
            End Get
        End Property
    End Class

    Public NotInheritable Class DocumentCollection
        Friend Sub New()
        End Sub

        Public ReadOnly Property MdiActiveDocument As Document
            Get
                Return HostStandIn.HostSession.ActiveDocument
            End Get
        End Property

        Public ReadOnly Property CurrentDocument As Document
            Get
                Return HostStandIn.HostSession.ActiveDocument
            End Get
        End Property
    End Class

    Public NotInheritable Class Document
        Private ReadOnly _db As Database
        Private ReadOnly _editor As Editor
        Private ReadOnly _tm As TransactionManager
        Private _com As Object
        Friend ReadOnly Path As String
        Friend LockCount As Integer

        Friend Sub New(db As Database, path As String)
            _db = db
            Me.Path = path
            _editor = New Editor(Me)
            _tm = New TransactionManager(db)
        End Sub

        Public ReadOnly Property Database As Database
            Get
                Return _db
            End Get
        End Property

        Public ReadOnly Property Editor As Editor
            Get
                Return _editor
            End Get
        End Property

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _tm
            End Get
        End Property

        ' Raised by Editor.SetImpliedSelection when the pickfirst set changes. A change made by a
        ' handler while the event runs is kept but raises no further event, so a handler that
        ' sets the selection cannot recurse.
        Public Event ImpliedSelectionChanged As EventHandler
        Private mRaisingSelectionChanged As Boolean

        Friend Sub OnImpliedSelectionChanged()
            If mRaisingSelectionChanged Then Return
            mRaisingSelectionChanged = True
            Try
                RaiseEvent ImpliedSelectionChanged(Me, EventArgs.Empty)
            Finally
                mRaisingSelectionChanged = False
            End Try
        End Sub

        Public Function LockDocument() As DocumentLock
            ' Only counts the lock: the stub offers no overload taking a lock mode and never
            ' blocks or refuses a second lock.
            LockCount += 1
            Return New DocumentLock(Me)
        End Function

        ''' <summary>
        ''' Reports Write while any lock from LockDocument is held and NotLocked otherwise. The stub
        ''' knows no other lock modes and takes no lock of its own while a command runs, whereas
        ''' AutoCAD locks the active document itself for a command running in document context.
        ''' </summary>
        Public Function LockMode() As DocumentLockMode
            Return If(LockCount > 0, DocumentLockMode.Write, DocumentLockMode.NotLocked)
        End Function

        ' The COM view of the document (HostStandIn.ComDocument, made once).
        Friend ReadOnly Property ComDocument As Object
            Get
                If _com Is Nothing Then _com = New HostStandIn.ComDocument(Me)
                Return _com
            End Get
        End Property
    End Class

    Public Module DocumentExtension
        <System.Runtime.CompilerServices.Extension>
        Public Function GetAcadDocument(doc As Document) As Object
            Return doc.ComDocument
        End Function
    End Module

    Public NotInheritable Class DocumentLock
        Implements IDisposable
        Private _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _doc IsNot Nothing Then _doc.LockCount -= 1
            _doc = Nothing
        End Sub
    End Class

    Public Enum DocumentLockMode
        NotLocked = 0
        Write = 1
    End Enum

    ' The document's transaction manager works on the transactions of its database.
    Public NotInheritable Class TransactionManager
        Inherits Autodesk.AutoCAD.DatabaseServices.TransactionManager

        Friend Sub New(db As Database)
            MyBase.New(db)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return HostStandIn.HostSession.Documents
            End Get
        End Property
    End Class

End Namespace
