Imports System.Windows.Forms
Imports HostStandIn

''' <summary>Runs the plug-in in the host stand-in as the host program does, on a drawing given as text.</summary>
Friend Module TestHost
    Private pLoaded As Boolean

    ''' <summary>Opens the drawing, loads the plug-in once, and feeds the editor the answer lines; returns the output writer.</summary>
    Friend Function Open(drawingText As String, ParamArray answers As String()) As StringWriter
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, drawingText)
        Dim out As New StringWriter()
        HostConsole.Output = out
        HostConsole.Input = New StringReader(String.Join(vbLf, answers))
        HostSession.OpenDocument(DrawingFile.Load(path), path)
        ' Dialogs save their choices in the user's settings; every test starts from the defaults.
        TORTERIO.My.MySettings.Default.Reset()
        Host.ConfirmMessageBoxes()
        If Not pLoaded Then
            Host.LoadPlugin(GetType(TORTERIO.TORTERIO_CivilTools_Load).Assembly)
            pLoaded = True
        End If
        Return out
    End Function

    ''' <summary>
    ''' Once the command's dialog of type T is shown, runs the action on it as a user would (fill the
    ''' controls, click a button). A dialog still open 30 seconds later is closed, so a test cannot hang.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(action As Action(Of T))
        Dim done As Date = Date.MaxValue
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                If dlg Is Nothing Then
                    If done < Date.MaxValue Then timer.Dispose()
                ElseIf done = Date.MaxValue Then
                    done = Date.Now.AddSeconds(30)
                    action(dlg)
                ElseIf Date.Now > done Then
                    dlg.Close()
                End If
            End Sub
        timer.Start()
    End Sub

    ''' <summary>The active drawing as the host writes it back.</summary>
    Friend Function Saved() As String
        Dim path As String = IO.Path.GetTempFileName()
        DrawingFile.Save(HostSession.ActiveDocument.Database, path)
        Return File.ReadAllText(path)
    End Function
End Module

Friend Module DrawingText
    ''' <summary>The line of a written-back drawing that holds the object with this handle, or Nothing.</summary>
    Friend Function LineOf(drawing As String, handle As String) As String
        Return drawing.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault(Function(l) l.Contains(" handle=" & handle & " "))
    End Function

    ''' <summary>The value of key= in a line of a written-back drawing ("" when it has none).</summary>
    Friend Function Field(line As String, key As String) As String
        Dim v = Text.RegularExpressions.Regex.Match(line, " " & key & "=(""(?:[^""\\]|\\.)*""|\S*)").Groups(1).Value
        If v.StartsWith("""") Then v = v.Substring(1, v.Length - 2).Replace("\""", """")
        Return v
    End Function

    ''' <summary>The text of the attribute with this tag of the block reference with this handle.</summary>
    Friend Function Att(drawing As String, owner As String, tag As String) As String
        Return Field(LinesOf(drawing, "ATTRIB").Single(Function(l) Field(l, "owner") = owner AndAlso Field(l, "tag") = tag), "text")
    End Function

    ''' <summary>The lines of a written-back drawing that start with this keyword.</summary>
    Friend Function LinesOf(drawing As String, keyword As String) As String()
        Return drawing.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith(keyword & " ")).ToArray()
    End Function
End Module
