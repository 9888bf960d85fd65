Public Class UC_CT_Matten

    ''' <summary>
    ''' Defaults for new base blocks, edited in PG_BaseBlock; edits are saved to the settings.
    ''' </summary>
    Friend ReadOnly baseBlockSettingsCurrent As ISHCT_Matten2.myBaseBlockInfo = ISHCT_Matten2.myBaseBlockInfo.getBaseItemWithDefaults()
    Friend ReadOnly globalSettings As New ISHCT_Matten2.myProjectGlobalInfo

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Me.TXT_IDGroup.Text = My.Settings.Matten_IDGroup
        Me.TXT_IDCounter_NextValue.Text = My.Settings.Matten_IDNextValue.ToString
        Me.TXT_IDCounter_Format.Text = My.Settings.Matten_IDFormat
        Me.PG_BaseBlock.SelectedObject = baseBlockSettingsCurrent
        fillSurfaceNames()
    End Sub

    ''' <summary>
    ''' The TIN surface chosen in the list; Nothing when the drawing has none.
    ''' </summary>
    Friend ReadOnly Property surfaceNameCurrent As String
        Get
            Return CStr(Me.COMB_Surfaces.SelectedItem)
        End Get
    End Property

    ''' <summary>
    ''' Lists the TIN surfaces of the active drawing and keeps the chosen one if it is still there.
    ''' </summary>
    Private Sub fillSurfaceNames()
        Dim LastName As String = surfaceNameCurrent
        Me.COMB_Surfaces.Items.Clear()

        Dim DgmNames As List(Of String) = ISHCT_CivilFunctions.ISHCT_getDgmNames(False)
        If DgmNames IsNot Nothing Then
            For Each DgmName As String In DgmNames
                If TypeOf ISHCT_CivilFunctions.ISHCT_getDgm(DgmName, False, Nothing) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                    Me.COMB_Surfaces.Items.Add(DgmName)
                End If
            Next
        End If

        If LastName IsNot Nothing AndAlso Me.COMB_Surfaces.Items.Contains(LastName) Then
            Me.COMB_Surfaces.SelectedItem = LastName
        ElseIf Me.COMB_Surfaces.Items.Count > 0 Then
            Me.COMB_Surfaces.SelectedIndex = 0
        End If
    End Sub

    ' Surfaces may have been added or another drawing activated since the palette opened.
    Private Sub COMB_Surfaces_DropDown(sender As Object, e As EventArgs) Handles COMB_Surfaces.DropDown
        fillSurfaceNames()
    End Sub

    ' Each text box keeps its setting; the counter box is also advanced by the roll-ID numbering.
    ' Only a changed value is saved, so filling the boxes in New saves nothing.
    Private Sub TXT_IDGroup_TextChanged(sender As Object, e As EventArgs) Handles TXT_IDGroup.TextChanged
        If My.Settings.Matten_IDGroup <> Me.TXT_IDGroup.Text Then
            My.Settings.Matten_IDGroup = Me.TXT_IDGroup.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub TXT_IDCounter_NextValue_TextChanged(sender As Object, e As EventArgs) Handles TXT_IDCounter_NextValue.TextChanged
        If My.Settings.Matten_IDNextValue <> CInt(Val(Me.TXT_IDCounter_NextValue.Text)) Then
            My.Settings.Matten_IDNextValue = CInt(Val(Me.TXT_IDCounter_NextValue.Text))
            My.Settings.Save()
        End If
    End Sub

    Private Sub TXT_IDCounter_Format_TextChanged(sender As Object, e As EventArgs) Handles TXT_IDCounter_Format.TextChanged
        If My.Settings.Matten_IDFormat <> Me.TXT_IDCounter_Format.Text Then
            My.Settings.Matten_IDFormat = Me.TXT_IDCounter_Format.Text
            My.Settings.Save()
        End If
    End Sub
End Class
