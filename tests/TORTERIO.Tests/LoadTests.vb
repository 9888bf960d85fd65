''' <summary>
''' Loads the plug-in under a refusing licence check and expects the activation and licence errors,
''' then expects the Matten dialog command to be answered as unregistered with no list of available
''' commands.
''' </summary>
Public Class LoadTests

    <Fact>
    Public Sub Load_WithRefusedLicence_ShowsActivationErrorAndMattenStaysRefused()
        Dim out = TestHost.Open("LAYER name=0")
        HostStandIn.Host.LoadPlugin(GetType(TORTERIO.TORTERIO_CivilTools_Load).Assembly)
        HostStandIn.Host.RunCommand("ISHCT_MattenDlg")
        Dim text As String = out.ToString()
        Assert.Contains("Fehler bei Aktivierung von 'TORTERIO_CivilTools'", text)
        Assert.Contains("Fehler bei Registrierung der Lizenz", text)
        Assert.Contains("Nicht registriertes Command", text)
        Assert.DoesNotContain("Verfügbare Befehle", text)
    End Sub
End Class
