' Collects the inputs for placing attribute blocks as labels along a corridor and passes them to
' ISHCT_getQpLabelsPK. Loading fills the alignment, block and corridor lists. Picking an alignment
' refills the section-line group and corridor lists, picking a corridor rebuilds the code
' checklist, and picking a block refills the six attribute lists. Almost every choice is written
' to My.Settings and saved at once, so the next opening can restore it. The Start button checks
' the choices in a fixed order and hands them over in one call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Microsoft.Win32.Registry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Public Class F_Civil_AcPkLabelCreate
    ''' <summary>
    ''' Joined with the alignment name to form the data object name passed at Start; alignment "A1"
    ''' gives "ISHCT_AcPkLabelCreate_A1".
    ''' </summary>
    Private Const EEDAppName_AcPkLabelCreate As String = "ISHCT_AcPkLabelCreate"
    Private pLastAchsName As String = ""
    Private pLastQpLinienGruppeName As String = ""

    ''' <summary>
    ''' The loading steps run as a chain: each runs only if the previous one returned True. ErrMsg
    ''' is set only while still empty, so it names the first step that failed. For example, if
    ''' getBlockNames fails, getAchsCorridors is skipped and the message says there are no blocks
    ''' with attributes.
    ''' </summary>
    Private Sub F_Civil_AcPkLabelCreate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fillStatBar()
        Dim ErrMsg As String = ""
        Dim Daten_OK As Boolean = True
        ' Selecting the first alignment inside getAchsen already fills the line-group and corridor
        ' lists through the alignment's change handler. The corridor call further down repeats
        ' this only to get a success value.
        If Daten_OK Then Daten_OK = getAchsen()
        If Not Daten_OK And ErrMsg.Length = 0 Then ErrMsg = "keine Achse in aktueller Zeichnung."

        If Daten_OK Then Daten_OK = getBlockNames()
        If Not Daten_OK And ErrMsg.Length = 0 Then ErrMsg = "keine Blöcke mit Attributen in aktueller Zeichnung."

        If Daten_OK Then Daten_OK = getAchsCorridors()
        If Not Daten_OK And ErrMsg.Length = 0 Then ErrMsg = "keine Profilkörper in aktueller Zeichnung."

        If Daten_OK Then
            ' A change of Checked raises the matching CheckedChanged handler, which writes the
            ' same value back to the settings and saves them.
            CHK_LabelOnInterval.Checked = My.Settings.LastSel_LabelOnCorrdorInterval
            CHK_LabelOnSections.Checked = My.Settings.LastSel_LabelOnCorridorAtSection
            CHK_DeletePreviousObjects.Checked = My.Settings.LastSel_LabelDeleteAuto
        Else
            MsgBox("Daten nicht verfügbar, " & ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal)
            ' Closing from inside Load still raises FormClosing, so the settings are saved on this
            ' path too.
            Me.Close()
        End If
    End Sub

    Private Sub F_Civil_AcPkLabelCreate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Any save error is swallowed, so a failing save never keeps the form open.
        Try
            My.Settings.Save()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub fillStatBar()
        StatBar_ProductName.Text = My.Application.Info.ProductName

        StatBar_ModuleName.Text = Me.Text

        StatBar_Copyright.Text = My.Application.Info.Copyright
        ' ToString(3) keeps major, minor and build, e.g. "Vers.: 2.1.0".
        StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub
    ''' <summary>
    ''' Returns True only when at least one alignment name was found. After Clear the selection is
    ''' -1, so setting index 0 always raises COMB_CivilAchsen_SelectedIndexChanged and loads the
    ''' dependent lists for the first alignment.
    ''' </summary>
    Private Function getAchsen() As Boolean
        getAchsen = False
        Try
            Dim Achsen_Liste As Collection = ISHCT_getAchsen_Names()
            If Achsen_Liste IsNot Nothing AndAlso Achsen_Liste.Count > 0 Then
                COMB_CivilAchsen.Items.Clear()
                For Each _Achse As String In Achsen_Liste
                    COMB_CivilAchsen.Items.Add(_Achse)
                Next
                COMB_CivilAchsen.SelectedIndex = 0
                getAchsen = True
            Else
                ISHAT_SendMessage("keine Achsen in der aktuellen Zeichnung gefunden", True)
            End If
        Catch ex As Exception
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsen'" & vbCrLf & ex.Message, True)
        End Try
    End Function
    ''' <summary>
    ''' Always leaves exactly one entry selected: the first group, or a placeholder when the
    ''' alignment has none. The return value also becomes the combo's Enabled state, and
    ''' CMD_Start_Click relies on that to reject the placeholder.
    ''' </summary>
    Private Function getAchsQPLinGruppen(ByVal AchsName As String) As Boolean
        getAchsQPLinGruppen = False
        ' Cleared before the Try, so an exception leaves an empty or partial list that the last
        ' line then disables.
        COMB_QpLinGruppen.Items.Clear()
        Try
            Dim QPLinGruppen_Liste As Collection = ISHCT_getQpLinGruppen_Names(AchsName)
            If QPLinGruppen_Liste IsNot Nothing AndAlso QPLinGruppen_Liste.Count > 0 Then
                For Each _GruppenName As String In QPLinGruppen_Liste
                    COMB_QpLinGruppen.Items.Add(_GruppenName)
                Next
            End If
            If COMB_QpLinGruppen.Items.Count > 0 Then
                COMB_QpLinGruppen.SelectedIndex = 0
                getAchsQPLinGruppen = True
            Else
                ' The placeholder is selectable text. Only the disabled state shows that it is not
                ' a real group.
                COMB_QpLinGruppen.Items.Add("<keine QP-Liniengruppen an Achse>")
                COMB_QpLinGruppen.SelectedIndex = 0
                getAchsQPLinGruppen = False
            End If
        Catch ex As Exception
            getAchsQPLinGruppen = False
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsQPLinGruppen'" & vbCrLf & ex.Message, True)
        End Try
        COMB_QpLinGruppen.Enabled = getAchsQPLinGruppen
    End Function
    ''' <summary>
    ''' Reads the alignment from the combo text, not from a parameter, so an alignment must be
    ''' selected before this runs.
    ''' </summary>
    Private Function getAchsCorridors() As Boolean
        getAchsCorridors = False
        COMB_CivilCorridors.Items.Clear()
        Try
            Dim Achse As String = COMB_CivilAchsen.Text.Trim()

            Dim corridorListe As List(Of String) = ISHCT_getCorridorNames(Achse)
            If Not corridorListe Is Nothing AndAlso corridorListe.Count > 0 Then
                ' The corridor list of the previous alignment was cleared above, so stale
                ' corridors never remain.
                COMB_CivilCorridors.Items.AddRange(corridorListe.ToArray)
                getAchsCorridors = True
            Else
                COMB_CivilCorridors.Items.Add("<keine Profilkörper an Achse>")
                getAchsCorridors = False
            End If
            ' Runs for the real list and for the placeholder alike. It raises
            ' COMB_CivilCorridors_SelectedIndexChanged, which rebuilds the code checklist from
            ' whatever text is now selected.
            COMB_CivilCorridors.SelectedIndex = 0
        Catch ex As Exception
            getAchsCorridors = False
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsCorridors'" & vbCrLf & ex.Message, True)
        End Try
        ' A disabled corridor combo holds only the placeholder. The Start checks treat that as "no
        ' corridor".
        COMB_CivilCorridors.Enabled = getAchsCorridors
    End Function
    ''' <summary>
    ''' Called once from Load and never clears the combo. Because the combo is filled from the same
    ''' list in the same order, a list index equals a combo index.
    ''' </summary>
    Private Function getBlockNames() As Boolean
        getBlockNames = False
        Try
            Dim _BlockNamesList As List(Of String) = ISHAT_getBlockNames(True)
            If Not _BlockNamesList Is Nothing AndAlso _BlockNamesList.Count > 0 Then
                COMB_BlockNames.Items.AddRange(_BlockNamesList.ToArray())
                ' IndexOf is an exact, case-sensitive match. A stored block name that no longer
                ' exists falls back to the first block.
                If _BlockNamesList.IndexOf(My.Settings.LastSel_BlockName) >= 0 Then
                    ' Setting the index raises COMB_BlockNames_SelectedIndexChanged, which fills
                    ' the six attribute lists for this block.
                    COMB_BlockNames.SelectedIndex = _BlockNamesList.IndexOf(My.Settings.LastSel_BlockName)
                Else
                    COMB_BlockNames.SelectedIndex = 0
                End If
                getBlockNames = True
            Else
                ISHAT_SendMessage("kein Blöcke in der Zeichnung definiert", True)
            End If
        Catch ex As Exception
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getBlockNames'" & vbCrLf & ex.Message, True)
        End Try
    End Function
    Private Sub COMB_CivilAchsen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_CivilAchsen.SelectedIndexChanged
        Dim AchsName As String = COMB_CivilAchsen.Text
        ' A blank alignment text is ignored, so the dependent lists keep their current content.
        If AchsName.Trim.Length > 0 Then
            getAchsQPLinGruppen(AchsName)
            getAchsCorridors()
        End If
    End Sub
    ''' <summary>
    ''' Stores the block first, then rebuilds all six attribute lists from that block's attribute
    ''' definitions. Each list gets "&lt;nicht beschriften&gt;" at index 0, so an attribute at list
    ''' position i sits at combo index i+1.
    ''' </summary>
    Private Sub COMB_BlockNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_BlockNames.SelectedIndexChanged
        My.Settings.LastSel_BlockName = COMB_BlockNames.Text
        My.Settings.Save()
        COMB_AttName_Hoehe.Items.Clear()
        COMB_AttName_DistToAlignment.Items.Clear()
        COMB_AttName_SideToAlignment.Items.Clear()
        COMB_AttName_Stationierung.Items.Clear()
        COMB_AttName_QPLineID.Items.Clear()
        COMB_AttName_PKCode.Items.Clear()

        Dim _Attributes As List(Of String) = ISHAT_getBlockDefAttributes(COMB_BlockNames.Text)
        If Not _Attributes Is Nothing AndAlso _Attributes.Count > 0 Then
            COMB_AttName_Hoehe.Items.Add("<nicht beschriften>")
            COMB_AttName_Hoehe.Items.AddRange(_Attributes.ToArray())
            ' Example: attributes ["H","ST"] with a stored height attribute "ST" give IndexOf 1,
            ' so the combo index is 2.
            If _Attributes.IndexOf(My.Settings.LastSel_AttHoehe) >= 0 Then
                ' Setting the index raises the attribute's own handler, which writes the combo
                ' text back to the settings. When the stored name is not found, "<nicht
                ' beschriften>" becomes the stored value.
                COMB_AttName_Hoehe.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttHoehe) + 1
            Else
                COMB_AttName_Hoehe.SelectedIndex = 0
            End If

            COMB_AttName_Stationierung.Items.Add("<nicht beschriften>")
            COMB_AttName_Stationierung.Items.AddRange(_Attributes.ToArray())
            If _Attributes.IndexOf(My.Settings.LastSel_AttStationierung) >= 0 Then
                COMB_AttName_Stationierung.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttStationierung) + 1
            Else
                COMB_AttName_Stationierung.SelectedIndex = 0
            End If
            COMB_AttName_DistToAlignment.Items.Add("<nicht beschriften>")
            COMB_AttName_DistToAlignment.Items.AddRange(_Attributes.ToArray())
            If _Attributes.IndexOf(My.Settings.LastSel_AttDistToAlignment) >= 0 Then
                COMB_AttName_DistToAlignment.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttDistToAlignment) + 1
            Else
                COMB_AttName_DistToAlignment.SelectedIndex = 0
            End If
            COMB_AttName_SideToAlignment.Items.Add("<nicht beschriften>")
            COMB_AttName_SideToAlignment.Items.AddRange(_Attributes.ToArray())
            If _Attributes.IndexOf(My.Settings.LastSel_AttSideToAlignment) >= 0 Then
                COMB_AttName_SideToAlignment.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttSideToAlignment) + 1
            Else
                COMB_AttName_SideToAlignment.SelectedIndex = 0
            End If

            COMB_AttName_QPLineID.Items.Add("<nicht beschriften>")
            COMB_AttName_QPLineID.Items.AddRange(_Attributes.ToArray())
            If _Attributes.IndexOf(My.Settings.LastSel_AttQPLineID) >= 0 Then
                COMB_AttName_QPLineID.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttQPLineID) + 1
            Else
                COMB_AttName_QPLineID.SelectedIndex = 0
            End If

            COMB_AttName_PKCode.Items.Add("<nicht beschriften>")
            COMB_AttName_PKCode.Items.AddRange(_Attributes.ToArray())
            If _Attributes.IndexOf(My.Settings.LastSel_AttPkCode) >= 0 Then
                COMB_AttName_PKCode.SelectedIndex = _Attributes.IndexOf(My.Settings.LastSel_AttPkCode) + 1
            Else
                COMB_AttName_PKCode.SelectedIndex = 0
            End If
        Else
            ' With no attributes, each list shows only this text. That text is what reaches
            ' ISHCT_getQpLabelsPK as the attribute name if Start is pressed.
            COMB_AttName_Hoehe.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Hoehe.SelectedIndex = 0
            COMB_AttName_Stationierung.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Stationierung.SelectedIndex = 0
            COMB_AttName_DistToAlignment.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_DistToAlignment.SelectedIndex = 0
            COMB_AttName_SideToAlignment.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_SideToAlignment.SelectedIndex = 0
            COMB_AttName_QPLineID.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_QPLineID.SelectedIndex = 0
            COMB_AttName_PKCode.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_PKCode.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' This and the five handlers below also fire during the programmatic refills above, not only
    ''' on user picks.
    ''' </summary>
    Private Sub COMB_AttName_Hoehe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Hoehe.SelectedIndexChanged
        My.Settings.LastSel_AttHoehe = COMB_AttName_Hoehe.Text
        My.Settings.Save()
    End Sub

    Private Sub COMB_AttName_DistToAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_DistToAlignment.SelectedIndexChanged
        My.Settings.LastSel_AttDistToAlignment = COMB_AttName_DistToAlignment.Text
        My.Settings.Save()
    End Sub

    Private Sub COMB_AttName_SideToAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_SideToAlignment.SelectedIndexChanged
        My.Settings.LastSel_AttSideToAlignment = COMB_AttName_SideToAlignment.Text
        My.Settings.Save()
    End Sub

    Private Sub COMB_AttName_Stationierung_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Stationierung.SelectedIndexChanged
        My.Settings.LastSel_AttStationierung = COMB_AttName_Stationierung.Text
        My.Settings.Save()
    End Sub
    Private Sub COMB_AttName_QPLineID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_QPLineID.SelectedIndexChanged
        My.Settings.LastSel_AttQPLineID = COMB_AttName_QPLineID.Text
        My.Settings.Save()
    End Sub
    Private Sub COMB_AttName_PKCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_PKCode.SelectedIndexChanged
        My.Settings.LastSel_AttPkCode = COMB_AttName_PKCode.Text
        My.Settings.Save()
    End Sub
    Private Sub COMB_CivilCorridors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_CivilCorridors.SelectedIndexChanged
        'Labelcodes-Liste wird aufgebaut, um die Codes zu bestimmen, die als Label ausgegeben werden sollen. 
        CHKLST_LabelCodes.Items.Clear()
        ' The transaction is only used to read codes and is never committed. Disposing it in
        ' Finally ends it without changing the drawing.
        Dim BlockTransaction As Transaction = Nothing
        Try
            Try
                BlockTransaction = ISHAT_getActiveAcadDoc().Database.TransactionManager.StartTransaction()
                Dim _CorridorCodes As List(Of String) = ISHCT_getCorridorCodes(BlockTransaction, COMB_CivilCorridors.Text.Trim)
                If Not _CorridorCodes Is Nothing Then
                    CHKLST_LabelCodes.Items.AddRange(_CorridorCodes.ToArray())
                    ' The stored value has the form ";A;B;" as built in CHKLST_LabelCodes_MouseUp.
                    ' Removing the separators tests whether any code is stored at all.
                    If Not My.Settings.LastSel_CorridorCodesToLabel.Replace(";", "").Trim().Length = 0 Then
                        Dim _List As String() = My.Settings.LastSel_CorridorCodesToLabel.Split(";"c)
                        For Each _item As String In _List
                            ' Items are strings, so the match is exact and case-sensitive. Stored
                            ' codes that this corridor lacks are simply skipped.
                            If CHKLST_LabelCodes.Items.Contains(_item) Then
                                CHKLST_LabelCodes.SetItemChecked(CHKLST_LabelCodes.Items.IndexOf(_item), True)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' The error is shown to the user. The code list keeps whatever was added before
                ' the failure.
                Debug.Print("Error selecting codes from corridor")
                ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcPkLabelCreate.COMB_CivilCorridors_SelectedIndexChanged'" & vbCrLf & ex.Message, True)
            End Try
        Finally
            ' Runs whether reading succeeded or failed, so no transaction outlives this handler.
            If BlockTransaction IsNot Nothing Then
                BlockTransaction.Dispose()
                BlockTransaction = Nothing
            End If
        End Try
    End Sub

    Private Sub CHK_LabelOnSections_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LabelOnSections.CheckedChanged
        My.Settings.LastSel_LabelOnCorridorAtSection = CHK_LabelOnSections.Checked
        My.Settings.Save()
    End Sub

    Private Sub CHK_LabelOnInterval_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LabelOnInterval.CheckedChanged
        My.Settings.LastSel_LabelOnCorrdorInterval = CHK_LabelOnInterval.Checked
        My.Settings.Save()
    End Sub

    Private Sub CHK_DeletePreviousObjects_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_DeletePreviousObjects.CheckedChanged
        My.Settings.LastSel_LabelDeleteAuto = CHK_DeletePreviousObjects.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Settings are saved before validation, so choices persist even when a check fails. The checks
    ''' run in order, and only the first failing one is reported.
    ''' </summary>
    Private Sub CMD_Start_Click(sender As Object, e As EventArgs) Handles CMD_Start.Click
        My.Settings.Save()
        If COMB_CivilAchsen.Text.Length = 0 Then
            ISHAT_SendMessage("kein Achse angegeben", True)
        ElseIf COMB_QpLinGruppen.Text.Length = 0 OrElse (CHK_LabelOnSections.Checked AndAlso COMB_QpLinGruppen.Enabled = False) Then
            ' A disabled combo shows only the placeholder; the group is read only for labels at sections.
            ISHAT_SendMessage("keine Querprofilliniengruppe angegeben", True)
        ElseIf COMB_CivilCorridors.Text.Length = 0 OrElse COMB_CivilCorridors.Enabled = False Then
            ISHAT_SendMessage("kein Profilkörper angegeben", True)
        ElseIf COMB_BlockNames.Text.Length = 0 Then
            ISHAT_SendMessage("kein Blockname angegeben", True)
        ElseIf CHK_LabelOnInterval.Checked = False AndAlso CHK_LabelOnSections.Checked = False Then
            ISHAT_SendMessage("keine Beschriftungsoption markiert (angehakt)", True)
        Else
            Dim acDataObjName As String = EEDAppName_AcPkLabelCreate & "_" & COMB_CivilAchsen.Text
            Dim Codes2Label As New List(Of String)
            ' With no code checked, an empty list is passed on.
            For Each _item In CHKLST_LabelCodes.CheckedItems
                Codes2Label.Add(_item.ToString())
            Next

            ' Val stops at the first non-numeric character and returns 0 for empty text, so an
            ' empty decimal-places box passes 0. Pasted text "2,5" gives 2.
            If Not ISHCT_getQpLabelsPK(COMB_CivilAchsen.Text,
                                COMB_QpLinGruppen.Text,
                                COMB_CivilCorridors.Text,
                                COMB_BlockNames.Text,
                                CHK_LabelOnInterval.Checked,
                                CHK_LabelOnSections.Checked,
                                COMB_AttName_Hoehe.Text,
                                CInt(Val(TXT_AttHoeheDecPlaces.Text)),
                                COMB_AttName_Stationierung.Text,
                                COMB_AttName_DistToAlignment.Text,
                                CInt(Val(TXT_AttDistToAlignmentDecPlaces.Text)),
                                COMB_AttName_SideToAlignment.Text,
                                COMB_AttName_QPLineID.Text,
                                COMB_AttName_PKCode.Text,
                                CHK_DeletePreviousObjects.Checked,
                                Codes2Label,
                                acDataObjName) Then
                ' The call reports only success or failure, so this message cannot say what went
                ' wrong.
                ISHAT_SendMessage("Fehler bei Erstellung der Labels aufgetreten", True)
            Else
                ISHAT_SendMessage("Erstellung der Labels abgeschlossen", True)
            End If
        End If
    End Sub
    Private Sub TXT_HelpInfo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_HelpInfo.KeyPress
        ' Every typed character is swallowed, so keyboard typing cannot change the help text.
        e.Handled = True
    End Sub
    Private Sub ReduceToInteger_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_AttHoeheDecPlaces.KeyPress, TXT_AttDistToAlignmentDecPlaces.KeyPress
        ' Only digits and Backspace get through, so Val sees no sign or separator when the text is
        ' typed.
        If ("0123456789" & ControlChars.Back).IndexOf(e.KeyChar) < 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Allows digits, Backspace and at most one comma. The existing text is checked, so typing ","
    ''' into "1,5" is rejected. The sender must be a TextBox, or the cast fails.
    ''' </summary>
    Private Sub ReduceToDouble_KeyPress(sender As Object, e As KeyPressEventArgs)
        If ("0123456789" & "," & ControlChars.Back).IndexOf(e.KeyChar) < 0 Then
            e.Handled = True
        ElseIf CStr(e.KeyChar) = "," Then
            If CType(sender, TextBox).Text.Contains(",") Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the stored code string from all checked items when the mouse is released. Checked
    ''' "A" and "B" give ";A;B;", and nothing checked leaves ";", which
    ''' COMB_CivilCorridors_SelectedIndexChanged treats as "nothing stored".
    ''' </summary>
    Private Sub CHKLST_LabelCodes_MouseUp(sender As Object, e As MouseEventArgs) Handles CHKLST_LabelCodes.MouseUp
        Dim CodeString As String = ";"
        For Each _item In CHKLST_LabelCodes.CheckedItems
            CodeString &= _item.ToString & ";"
        Next
        My.Settings.LastSel_CorridorCodesToLabel = CodeString.Replace(";;", ";")
        My.Settings.Save()
    End Sub
End Class
