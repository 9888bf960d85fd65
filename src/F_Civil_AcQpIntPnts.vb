''' <summary>
''' Lets the user pick a named entry from COMB_CivilAchsen, one of its QP line groups and one of its
''' Längenschnitte, then shows the point rows that ISHCT_CivilFunctions.ISHCT_getQpPointData returns
''' and exports the checked rows to a text file. Selecting an Achse fills both dependent combo
''' boxes, and their selection events refill the grid through fillDgvPoints. fillDgvPoints fetches
''' again only when a selection or a formatting box differs from the values remembered at the last
''' fetch. Formatting values and the last export path come from My.Settings and are written back and
''' saved only when the form closes.
''' </summary>
Public Class F_Civil_AcQpIntPnts
    ''' <summary>
    ''' These six fields hold the combo and text box values from the last fetch in fillDgvPoints.
    ''' They start empty, so the first call with a real selection always differs and fetches.
    ''' </summary>
    Private pLastAchsName As String = ""
    Private pLastQpLinienGruppeName As String = ""
    Private pLastLaengenschnittName As String = ""
    Private pLastDecPlacesCoords As String = ""
    Private pLastDecPlacesHeight As String = ""
    Private pLastDecSeparator As String = ""

    Private Sub F_Civil_AcQpIntPnts_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '-----------------------------------------------------------------------------------------------------------
        TXT_NumberOfDecimalplacesCoords.Text = My.Settings.DecPlacesCoords.ToString
        TXT_NumberOfDecimalplacesHeight.Text = My.Settings.DecPlacesHeight.ToString
        TXT_DecimalSeparator.Text = My.Settings.DecSeparator
        TXT_AsciiExportFieldSep.Text = My.Settings.AsciiExportFieldSep
        '
        fillStatBar()
        ' getAchsen selects index 0, which cascades into filling the dependent combos and the
        ' grid. If it returns False, the form closes, and FormClosing still stores the text box
        ' values.
        If Me.getAchsen = False Then Me.Close()
    End Sub

    Private Sub F_Civil_AcQpIntPnts_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '-----------------------------------------------------------------------------------------------------------
        My.Settings.DecPlacesCoords = Val(TXT_NumberOfDecimalplacesCoords.Text)
        My.Settings.DecPlacesHeight = Val(TXT_NumberOfDecimalplacesHeight.Text)
        My.Settings.DecSeparator = TXT_DecimalSeparator.Text
        My.Settings.AsciiExportFieldSep = TXT_AsciiExportFieldSep.Text
        '
        Try
            ' This is the only Save call, so AsciiExportLastFileName, set after an export,
            ' persists only once the form closes.
            My.Settings.Save()
        Catch ex As Exception
            ' Es konnten keine der in Benutzereinstellungen geänderten Daten gespeichert werden

        End Try

    End Sub
    Private Sub fillStatBar()
        '-----------------------------------------------------------------------------------------------------------
        StatBar_ProductName.Text = My.Application.Info.ProductName
        StatBar_ModuleName.Text = Me.Text
        StatBar_Copyright.Text = My.Application.Info.Copyright
        StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub
    Private Function getAchsen() As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' Ermittlung der vorhandenen Achsen
        '-----------------------------------------------------------------------------------------------------------
        getAchsen = False
        Try
            Dim oColl As Collection = ISHCT_CivilFunctions.ISHCT_getAchsen_Names()
            If Not (oColl Is Nothing) AndAlso oColl.Count > 0 Then
                Me.COMB_CivilAchsen.Items.Clear()
                For Each Item As String In oColl
                    Me.COMB_CivilAchsen.Items.Add(Item)
                Next
                ' Setting index 0 raises COMB_CivilAchsen_SelectedIndexChanged, which loads QP
                ' groups and Längenschnitte for the first name.
                Me.COMB_CivilAchsen.SelectedIndex = 0
                getAchsen = True
            Else
                ' Both an empty or missing collection and a thrown error leave the result False,
                ' and Load then closes the form.
                ISHAT_AcadFunctions.ISHAT_SendMessage("keine Achsen in der aktuellen Zeichnung gefunden", True)
            End If
        Catch ex As Exception
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpIntPnts.getAchsen'" & vbCrLf & ex.Message, True)
        End Try
    End Function
    Private Function getAchsQPLinGruppen(AchsName As String) As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' Liste der Querprofilliniengruppen aufbauen
        '-----------------------------------------------------------------------------------------------------------
        getAchsQPLinGruppen = False
        ' Clearing happens before the Try, so entries from the previously selected Achse cannot
        ' survive a failed lookup.
        Me.COMB_QpLinGruppen.Items.Clear()
        Try
            Dim oColl As Collection = ISHCT_CivilFunctions.ISHCT_getQpLinGruppen_Names(AchsName)
            If Not (oColl Is Nothing) AndAlso oColl.Count > 0 Then
                For Each Item As String In oColl
                    COMB_QpLinGruppen.Items.Add(Item)
                Next
            End If
            ' Testing the combo's count instead of oColl covers a Nothing result and an empty
            ' collection with one branch.
            If COMB_QpLinGruppen.Items.Count > 0 Then
                Me.COMB_QpLinGruppen.SelectedIndex = 0
                getAchsQPLinGruppen = True
            Else
                ' The placeholder keeps the disabled combo readable. Code elsewhere tests Enabled,
                ' not this text, to know there is no real group.
                COMB_QpLinGruppen.Items.Add("<keine QP-Liniengruppen an Achse>")
                COMB_QpLinGruppen.SelectedIndex = 0
                getAchsQPLinGruppen = False
            End If
        Catch ex As Exception
            getAchsQPLinGruppen = False
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpIntPnts.getAchsQPLinGruppen'" & vbCrLf & ex.Message, True)
        End Try
        ' Enabled mirrors the result, so the combo is also disabled after an exception.
        COMB_QpLinGruppen.Enabled = getAchsQPLinGruppen
        Return getAchsQPLinGruppen
    End Function
    Private Function getAchsLaengenschnitte(AchsName As String) As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' Liste der Längenschnitte aufbauen
        '-----------------------------------------------------------------------------------------------------------
        getAchsLaengenschnitte = False
        Me.COMB_LaengenSchnitte.Items.Clear()
        Try

            ' This lookup returns a List(Of String), while the other lookups return a Collection.
            Dim oNamen As List(Of String) = ISHCT_CivilFunctions.ISHCT_getLaengenschnitte_Names(AchsName)
            If Not (oNamen Is Nothing) AndAlso oNamen.Count > 0 Then
                For Each Item As String In oNamen
                    COMB_LaengenSchnitte.Items.Add(Item)
                Next
            End If
            If COMB_LaengenSchnitte.Items.Count > 0 Then
                Me.COMB_LaengenSchnitte.SelectedIndex = 0
                getAchsLaengenschnitte = True
            Else
                COMB_LaengenSchnitte.Items.Add("<keine Längenschnitte an Achse>")
                COMB_LaengenSchnitte.SelectedIndex = 0
                getAchsLaengenschnitte = False
            End If
        Catch ex As Exception
            getAchsLaengenschnitte = False
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpIntPnts.getAchsLaengenschnitte'" & vbCrLf & ex.Message, True)
        End Try
        COMB_LaengenSchnitte.Enabled = getAchsLaengenschnitte
        Return getAchsLaengenschnitte
    End Function
    ''' <summary>
    ''' Returns True only when a fetch was started. It always ends by enabling or disabling the grid
    ''' and export button according to the row count.
    ''' </summary>
    Private Function fillDgvPoints() As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' die Tabelle mit den Punkten des Querprofils füllen
        '-----------------------------------------------------------------------------------------------------------
        fillDgvPoints = False
        ' es wurde keine Auswahl von QP-Gruppen getroffen
        If Me.COMB_QpLinGruppen.Enabled = False Then
            ' With no real QP group, the grid is emptied and nothing is fetched. The cached values
            ' are left unchanged.
            Me.DGV_Points.Rows.Clear()
        ElseIf Not Me.COMB_CivilAchsen.Text = pLastAchsName Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        ElseIf Not Me.COMB_QpLinGruppen.Text = pLastQpLinienGruppeName Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        ElseIf Not Me.COMB_LaengenSchnitte.Text = pLastLaengenschnittName Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        ElseIf Not Me.TXT_NumberOfDecimalplacesCoords.Text = pLastDecPlacesCoords Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        ElseIf Not Me.TXT_NumberOfDecimalplacesHeight.Text = pLastDecPlacesHeight Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        ElseIf Not Me.TXT_DecimalSeparator.Text = pLastDecSeparator Then
            Me.DGV_Points.Rows.Clear()
            fillDgvPoints = True
        End If
        '
        ' Daten in DataGridView lesen
        '
        If fillDgvPoints Then
            ' The decimal place counts go through Val, so an empty box passes 0. The separator is
            ' passed as raw text.
            Dim oColl As Collection = ISHCT_CivilFunctions.ISHCT_getQpPointData(Me.COMB_CivilAchsen.Text, Me.COMB_QpLinGruppen.Text,
                                                                                Me.COMB_LaengenSchnitte.Text, Val(Me.TXT_NumberOfDecimalplacesCoords.Text),
                                                                                Val(Me.TXT_NumberOfDecimalplacesHeight.Text), Me.TXT_DecimalSeparator.Text)
            If Not (oColl Is Nothing) AndAlso oColl.Count > 0 Then
                ' Each element must be an Object array in grid column order. Column 5 holds the
                ' export check flag read by CMD_Export_Click.
                For Each oPntData As Object() In oColl
                    Me.DGV_Points.Rows.Add(oPntData)
                Next
            Else
                Me.DGV_Points.Rows.Clear()
            End If
            ' The cache is updated even when the fetch returned nothing, so repeating the same
            ' selection does not query again.
            pLastAchsName = Me.COMB_CivilAchsen.Text()
            pLastQpLinienGruppeName = Me.COMB_QpLinGruppen.Text
            pLastLaengenschnittName = Me.COMB_LaengenSchnitte.Text
            pLastDecPlacesCoords = Me.TXT_NumberOfDecimalplacesCoords.Text
            pLastDecPlacesHeight = Me.TXT_NumberOfDecimalplacesHeight.Text
            pLastDecSeparator = Me.TXT_DecimalSeparator.Text
        End If


        ' This runs on every call, including when no fetch happened, so the export button always
        ' matches the visible rows.
        If Me.DGV_Points.RowCount > 0 Then
            Me.DGV_Points.Enabled = True
            Me.CMD_Export.Enabled = True
        Else
            Me.DGV_Points.Enabled = False
            Me.CMD_Export.Enabled = False
        End If

    End Function
    Private Sub COMB_CivilAchsen_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_CivilAchsen.SelectedIndexChanged
        '-----------------------------------------------------------------------------------------------------------
        Dim AchsName As String = COMB_CivilAchsen.Text
        ' Blank or whitespace-only text skips both lookups and leaves the dependent combos as they
        ' were.
        If AchsName.Trim.Length > 0 Then
            ' QP groups load first. Their selection event refills the grid only if
            ' COMB_LaengenSchnitte is enabled, and the Längenschnitte load then triggers another
            ' attempt.
            getAchsQPLinGruppen(AchsName)
            getAchsLaengenschnitte(AchsName)
        End If

    End Sub
    Private Sub COMB_LaengenSchnitte_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_LaengenSchnitte.SelectedIndexChanged
        '-----------------------------------------------------------------------------------------------------------
        If COMB_QpLinGruppen.Enabled = True Then fillDgvPoints()
    End Sub
    Private Sub COMB_QpLinGruppen_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_QpLinGruppen.SelectedIndexChanged
        '-----------------------------------------------------------------------------------------------------------
        If COMB_LaengenSchnitte.Enabled = True Then fillDgvPoints()
    End Sub

#Region "EventHandlers ohne Funktion"
    Private Sub TXT_HelpInfo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_HelpInfo.KeyPress
        ' Marking every key as handled keeps the help text from being edited by typing.
        e.Handled = True
    End Sub
#End Region
#Region "Einschränkungen Eingabewerte"
    Private Sub ReduceToInteger_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_NumberOfDecimalplacesCoords.KeyPress, TXT_NumberOfDecimalplacesHeight.KeyPress
        '-----------------------------------------------------------------------------------------------------------
        If ("0123456789" & ControlChars.Back).IndexOf(e.KeyChar) < 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
    Private Sub TXT_NumberOfDecimalplace_LostFocus(sender As Object, e As EventArgs) Handles TXT_NumberOfDecimalplacesHeight.LostFocus,
                TXT_NumberOfDecimalplacesCoords.LostFocus, TXT_DecimalSeparator.LostFocus
        ' Leaving any of the three boxes calls fillDgvPoints, and its cache comparison makes an
        ' unchanged value a no-op apart from the enable update.
        fillDgvPoints()
    End Sub
    Private Sub CMD_Export_Click(sender As Object, e As System.EventArgs) Handles CMD_Export.Click
        '-----------------------------------------------------------------------------------------------------------
        Dim bOk As Boolean = True

        '============================================================================================================
        ' Checks ausführen
        If bOk Then
            ' With an empty grid, the later checks and the dialog are skipped.
            bOk = Me.DGV_Points.RowCount > 0
            If Not bOk Then MsgBox("Keine Datenzeilen für Export vorhanden, Abbruch", vbOKOnly + vbApplicationModal)
        End If
        ' Es sind Daten zum Export überhaupt markiert
        If bOk Then
            bOk = False
            For Each oDataRow As DataGridViewRow In Me.DGV_Points.Rows
                ' CBool of an unset cell (Nothing) is False, so rows never ticked are ignored.
                If CBool(oDataRow.Cells(5).Value) = True Then
                    bOk = True
                    Exit For
                End If
            Next
            If Not bOk Then MsgBox("Keine markierten Datenzeilen (Zeilen mit eingeschaltetem Hakerl) für Export vorhanden, Abbruch", vbOKOnly + vbApplicationModal)
        End If
        '============================================================================================================
        ' Dateiauswahl
        Dim sFile As String = ""
        If bOk Then
            Dim dlg As New SaveFileDialog
            dlg.AddExtension = True
            dlg.CheckPathExists = True
            dlg.DefaultExt = "txt"
            dlg.Filter = "TXT-Dateien (*.txt)|*.txt"
            ' The previous successful export path is preselected.
            dlg.FileName = My.Settings.AsciiExportLastFileName
            dlg.OverwritePrompt = True
            dlg.Title = "AcQpIntPnts - Export"
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                sFile = dlg.FileName
                If My.Computer.FileSystem.FileExists(sFile) Then
                    Try
                        ' The dialog's overwrite prompt has already been confirmed, so the old
                        ' file is removed before writing.
                        My.Computer.FileSystem.DeleteFile(sFile)
                    Catch ex As Exception
                        ' Es konnte die bestehende Datei nicht gelöscht werden
                        MsgBox("Fehler beim Überschreiben der bestehenden Datei '" & sFile & "', Abbruch", MsgBoxStyle.Critical)
                    End Try
                End If
                ' Existence is checked again, so a failed deletion stops the export instead of
                ' writing over the file.
                bOk = Not My.Computer.FileSystem.FileExists(sFile)
            Else
                bOk = False
            End If
        End If

        '============================================================================================================
        ' in Exportdatei schreiben
        If bOk Then
            Dim sLine As String = ""
            ' Surrounding spaces are trimmed, and an empty result falls back to ";". For example,
            ' "  " becomes ";", and a tab alone would also become ";".
            Dim sFs As String = Me.TXT_AsciiExportFieldSep.Text.Trim
            If sFs.Length = 0 Then sFs = ";"
            For Each oDataRow As DataGridViewRow In Me.DGV_Points.Rows
                If CBool(oDataRow.Cells(5).Value) = True Then
                    ' Each checked row becomes one line of five values. For example, cells A, B,
                    ' C, D, E with ";" give "A;B;C;D;E" plus CRLF.
                    sLine &= oDataRow.Cells(0).Value.ToString & sFs
                    sLine &= oDataRow.Cells(1).Value.ToString & sFs
                    sLine &= oDataRow.Cells(2).Value.ToString & sFs
                    sLine &= oDataRow.Cells(3).Value.ToString & sFs
                    ' CStr turns an empty cell 4 into "", while cells 0 to 3 are read with
                    ' ToString.
                    sLine &= CStr(oDataRow.Cells(4).Value) & vbCrLf
                End If
            Next
            Try
                ' Encoding.Default is the system's ANSI code page on Windows (UTF-8 under Mono).
                My.Computer.FileSystem.WriteAllText(sFile, sLine, False, System.Text.Encoding.Default)
                ' The path is remembered only after a successful write, and it reaches disk at
                ' form close.
                My.Settings.AsciiExportLastFileName = sFile
            Catch ex As Exception
                MsgBox("Fehler beim Schreiben der Datei '" & sFile & "', Abbruch", MsgBoxStyle.Critical)
                bOk = False
            End Try
        End If

        '============================================================================================================
        ' Erfolgsmeldung
        If bOk Then
            ' The success message is sent only if every earlier stage kept bOk True.
            ISHAT_AcadFunctions.ISHAT_SendMessage("Datei exportiert (" & sFile & ")", True)
        End If
    End Sub
End Class
