' Stand-in for the host program (not the real CAD program): it opens a drawing file, loads the
' plug-in, calls each IExtensionApplication.Initialize as the host does, then reads commands from
' standard input and runs the matching <CommandMethod>. After each command the drawing is written
' back to <drawing>.out.
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

Namespace HostStandIn

    Public Module Host

        Private ReadOnly pCommands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Loads a plug-in assembly: initialises its extension applications and registers its commands.</summary>
        Public Sub LoadPlugin(asm As Assembly)
            Dim types As Type() = asm.GetTypes()
            For Each t As Type In types.Where(Function(x) Not x.IsAbstract AndAlso GetType(IExtensionApplication).IsAssignableFrom(x))
                Try
                    CType(Activator.CreateInstance(t), IExtensionApplication).Initialize()
                Catch ex As System.Exception
                    Dim inner As System.Exception = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                    HostConsole.Output.WriteLine("Fehler beim Initialisieren von " & t.FullName & ": " & inner.Message)
                End Try
            Next
            For Each t As Type In types
                For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                    For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        pCommands(a.GlobalName) = m
                    Next
                Next
            Next
        End Sub

        ''' <summary>Runs one command by its name, as typed on the command line.</summary>
        Public Function RunCommand(name As String) As Boolean
            Dim m As MethodInfo = Nothing
            If Not pCommands.TryGetValue(name.Trim(), m) Then
                HostConsole.Output.WriteLine("Unbekannter Befehl: " & name.Trim())
                Return False
            End If
            Try
                m.Invoke(If(m.IsStatic, Nothing, Activator.CreateInstance(m.DeclaringType)), Nothing)
            Catch ex As TargetInvocationException
                HostConsole.Output.WriteLine("Fehler in " & name.Trim() & ": " & ex.InnerException.Message)
            End Try
            Return True
        End Function

        <ThreadStatic> Private pConfirmTimer As Windows.Forms.Timer

        ''' <summary>
        ''' For runs with nobody at the screen: every message box that opens on this thread is
        ''' written to the output and confirmed with its first button, as a user's click would.
        ''' </summary>
        Public Sub ConfirmMessageBoxes()
            If pConfirmTimer IsNot Nothing Then Return
            pConfirmTimer = New Windows.Forms.Timer With {.Interval = 200}
            AddHandler pConfirmTimer.Tick,
                Sub()
                    For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
                        If f.GetType().Name <> "MessageBoxForm" Then Continue For
                        Dim msg = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                        HostConsole.Output.WriteLine("[Meldung] " & f.Text & ": " & CStr(msg))
                        f.Controls.OfType(Of Windows.Forms.Button)().First().PerformClick()
                    Next
                End Sub
            pConfirmTimer.Start()
        End Sub

        ''' <summary>
        ''' The host is a native program, so a plug-in sees no managed entry assembly (My.Application.Info
        ''' then describes the plug-in). The session therefore runs in an application domain of its own.
        ''' </summary>
        Public Function Main(args As String()) As Integer
            Dim session As AppDomain = AppDomain.CreateDomain("Host", Nothing, AppDomain.CurrentDomain.SetupInformation)
            session.SetData("args", args)
            session.DoCallBack(AddressOf RunSession)
            Return CInt(session.GetData("rc"))
        End Function

        Private Sub RunSession()
            AppDomain.CurrentDomain.SetData("rc", Session(CType(AppDomain.CurrentDomain.GetData("args"), String())))
        End Sub

        Private Function Session(args As String()) As Integer
            If args.Length > 0 AndAlso args(0) = "--confirm" Then
                ConfirmMessageBoxes()
                args = args.Skip(1).ToArray()
            End If
            If args.Length < 1 Then
                Console.Error.WriteLine("Aufruf: Host.exe [--confirm] <Zeichnung> [Plug-in.dll]")
                Return 2
            End If
            Dim drawing As String = IO.Path.GetFullPath(args(0))
            Dim plugin As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORTERIO_CivilTools.dll"))
            Dim db = DrawingFile.Load(drawing)
            HostSession.OpenDocument(db, drawing)
            LoadPlugin(Assembly.LoadFrom(plugin))
            Do
                HostConsole.Output.Write("Befehl: ")
                Dim line As String = HostConsole.Input.ReadLine()
                If line Is Nothing Then Exit Do
                HostConsole.Output.WriteLine(line)
                If line.Trim() = "" Then Continue Do
                If RunCommand(line) Then DrawingFile.Save(db, drawing & ".out")
            Loop
            HostConsole.Output.WriteLine()
            Return 0
        End Function
    End Module
End Namespace
