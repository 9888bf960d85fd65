Public Class UC_CT_Matten
    Inherits UserControl

    Friend surfaceNameCurrent As String
    Friend baseBlockSettingsCurrent As ISHCT_Matten2.myBaseBlockInfo
    Friend globalSettings As ISHCT_Matten2.myProjectGlobalInfo
    Friend TXT_IDGroup As TextBox
    Friend TXT_IDCounter_NextValue As TextBox
    Friend TXT_IDCounter_Format As TextBox

    Public Sub New()
        Throw New NotSupportedException("issue 11")
    End Sub
End Class
