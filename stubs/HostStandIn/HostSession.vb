' Stand-in for the host CAD program's API (not the real library): the host session holding the open document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace HostStandIn

    Public Module HostSession
        Friend ReadOnly Documents As New DocumentCollection()
        Private _active As Document

        ' Makes a new document on db the active (MdiActiveDocument / CurrentDocument) one.
        Public Sub OpenDocument(db As Database, path As String)
            _active = New Document(db, path)
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                Return _active
            End Get
        End Property
    End Module

End Namespace
