' Fills the version label from the application's assembly version when the control loads.
Imports System.Windows.Forms

Public Class UC_CT_MattenGlobalSettings


    Private Sub UC_CT_MattenGlobalSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' ToString gives all four version parts, such as 1.2.0.0.
        Me.L_VersionInformation.Text = My.Application.Info.Version.ToString()
    End Sub


End Class
