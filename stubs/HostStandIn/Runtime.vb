' Stand-in for the host CAD program's API (not the real library): runtime types (commands, disposable wrappers, class info) and the console the editor talks through.
Namespace Autodesk.AutoCAD.Runtime

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPaperSpace = &H40
        NoBlockEditor = &H2000000
        Session = &H200000
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public Sub New(globalName As String)
            Me.New(globalName, CommandFlags.Modal)
        End Sub

        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub

        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public MustInherit Class DisposableWrapper
        Inherits MarshalByRefObject
        Implements IDisposable

        ''' <summary>
        ''' Dispose does nothing in this stub; in AutoCAD, DisposableWrapper.Dispose releases the
        ''' wrapped native object.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class RXObject
        Inherits DisposableWrapper
    End Class

    Public Class RXClass
        Inherits RXObject

        Friend Sub New(dxfName As String)
            Me.DxfName = dxfName
        End Sub

        Public ReadOnly Property DxfName As String
    End Class

End Namespace

Namespace HostStandIn

    Public Module HostConsole
        Public Property Input As IO.TextReader = Console.In
        Public Property Output As IO.TextWriter = Console.Out
    End Module

End Namespace
