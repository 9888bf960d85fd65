' Stand-in for the licence-server client that the plug-in asks at load time (not the real library).
' There is no licence server here: it always refuses, and no key, setting or date makes it pass.
Namespace TORTERIO.RegUpdate
    Public NotInheritable Class Registration
        Public Shared Function TORTERIO_isregistered(AppName As String, AppID As String, AppFileVer As String, AppFileDate As String,
                                                     ShowDialog As Boolean, ForceOnline As Boolean, Info As String, Silent As Boolean) As Boolean
            Return False
        End Function

        Public Shared Function GetRegisteredCustomer(AppName As String, AppID As String, AppFileVer As String) As String
            Return ""
        End Function
    End Class
End Namespace
