' Stand-in for the maker's messaging library (not the real library): a numbered message list;
' MessagesShow writes the messages after an id to the host's command line.
Namespace TORTERIO.TORTERIOTools
    Public NotInheritable Class TORTERIOMessaging
        Public Enum MsgTypes
            All = 0
            [Error] = 1
            Warning = 2
        End Enum

        Private Shared ReadOnly pMessages As New List(Of KeyValuePair(Of MsgTypes, String))

        Public Shared Function MessagesLastID(MsgType As MsgTypes) As Long
            For i As Integer = pMessages.Count - 1 To 0 Step -1
                If MsgType = MsgTypes.All OrElse pMessages(i).Key = MsgType Then Return i + 1
            Next
            Return 0
        End Function

        Public Shared Sub MessageAdd2(Msg As String, ex As Exception, MsgType As MsgTypes, ShowNow As Boolean, Owner As Object)
            If ex IsNot Nothing Then Msg &= " (" & ex.Message & ")"
            pMessages.Add(New KeyValuePair(Of MsgTypes, String)(MsgType, Msg))
            If ShowNow Then MessagesShow(pMessages.Count - 1, MsgType, Owner, False, False, False)
        End Sub

        Public Shared Sub MessagesShow(FromID As Long, MsgType As MsgTypes, Owner As Object, A As Boolean, B As Boolean, C As Boolean)
            For i As Integer = CInt(FromID) To pMessages.Count - 1
                If MsgType = MsgTypes.All OrElse pMessages(i).Key = MsgType Then
                    HostStandIn.HostConsole.Output.WriteLine(pMessages(i).Key.ToString() & ": " & pMessages(i).Value)
                End If
            Next
        End Sub
    End Class
End Namespace
