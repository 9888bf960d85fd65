''' <summary>
''' A form that lets the user choose a surface, a layer, a block and up to three block attributes,
''' then runs a volume evaluation through ISHCT_getVolume. Load fills the lists in a chain:
''' surfaces, then layers, then blocks, and if a step yields no list the start button is disabled
''' and turned red. Selecting a block refills the three attribute lists, each headed by a "do not
''' evaluate" entry that the start handler turns into an empty name. Text changes on the activity
''' label force the status bar to repaint while work runs.
''' </summary>
Public Class F_AN_Civil_M3WithinPoly

    Private Sub F_AN_Civil_M3WithinPoly_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        fillStatBar()

        ' Namensliste aller Geländemodellnamen aus aktueller Zeichnung holen
        Dim dgmNames As List(Of String) = ISHCT_CivilFunctions.ISHCT_getDgmNames(True)

        If dgmNames IsNot Nothing AndAlso dgmNames.Count > 0 Then
            COMB_DgmNames.Items.AddRange(dgmNames.ToArray)
            COMB_DgmNames.SelectedIndex = 0

            ' Layernamen
            Dim layerNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getLayerNames()
            If layerNames IsNot Nothing Then
                COMB_LayerNames.Items.AddRange(layerNames.ToArray)
                COMB_LayerNames.SelectedIndex = 0

                Dim blockNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockNames(True)
                If blockNames IsNot Nothing AndAlso blockNames.Count > 0 Then
                    COMB_BlockNames.Items.AddRange(blockNames.ToArray)
                    ' Setting the index fires COMB_BlockNames_SelectedIndexChanged, which fills
                    ' the three attribute lists before the user can press start.
                    COMB_BlockNames.SelectedIndex = 0
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Blocknamen auswertbar, Abbruch", True)
                    CMD_Start.ForeColor = Color.Red
                    CMD_Start.Enabled = False
                End If
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Layernamen auswertbar, Abbruch", True)
                CMD_Start.ForeColor = Color.Red
                CMD_Start.Enabled = False
            End If
        Else
            ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Mengen-DGMs in aktueller Zeichnung erkannt, Abbruch", True)
            CMD_Start.ForeColor = Color.Red
            CMD_Start.Enabled = False
        End If
        Return

    End Sub

    Private Sub fillStatBar()
        StatBar_ProductName.Text = My.Application.Info.ProductName
        StatBar_ModuleName.Text = Me.Text
        StatBar_Copyright.Text = My.Application.Info.Copyright
        StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub

    Private Sub CMD_Start_Click(sender As Object, e As EventArgs) Handles CMD_Start.Click

        Dim attribute_Abtrag As String = COMB_AttName_Abtrag.Text
        ' Any text beginning with a dash, the placeholder included, becomes an empty name, which
        ' tells the evaluation to skip this attribute.
        If attribute_Abtrag.StartsWith("-") Then
            attribute_Abtrag = ""
        End If
        Dim attribute_Auftrag As String = COMB_AttName_Auftrag.Text
        If attribute_Auftrag.StartsWith("-") Then
            attribute_Auftrag = ""
        End If
        Dim attribute_Netto As String = COMB_AttName_Netto.Text
        If attribute_Netto.StartsWith("-") Then
            attribute_Netto = ""
        End If

        ' Val reads the leading digits and yields 0 for empty text, so a blank box means 0 decimal
        ' places. A False result reports an evaluation error.
        If Not ISHCT_CivilFunctions.ISHCT_getVolume(COMB_DgmNames.Text, COMB_LayerNames.Text, Me.StatBar_Activity, COMB_BlockNames.Text, attribute_Abtrag, attribute_Auftrag, attribute_Netto, CInt(Val(TXT_AttFill_DecPlaces.Text))) Then
            ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei der Auswertung der Flächen", True)
        End If
    End Sub

    Private Sub StatBar_Activity_TextChanged(sender As Object, e As EventArgs) Handles StatBar_Activity.TextChanged
        ' Pumping messages before and after the refresh lets the new label text paint even while
        ' the evaluation, which receives this label, keeps the UI thread busy.
        Application.DoEvents()
        StatBar.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub TXT_AttFill_DecPlaces_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_AttFill_DecPlaces.KeyPress
        'Handler für alle Zeichen auf Zahlen beschränken
        If Not ("0123456789" & ControlChars.Back).Contains(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub COMB_BlockNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_BlockNames.SelectedIndexChanged

        ' Clearing first stops attributes of the previously chosen block from piling up.
        COMB_AttName_Abtrag.Items.Clear()
        COMB_AttName_Auftrag.Items.Clear()
        COMB_AttName_Netto.Items.Clear()

        COMB_AttName_Abtrag.Items.Add("--- nicht auswerten ---")
        COMB_AttName_Auftrag.Items.Add("--- nicht auswerten ---")
        COMB_AttName_Netto.Items.Add("--- nicht auswerten ---")

        Dim attributeList As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockDefAttributes(COMB_BlockNames.Text)
        COMB_AttName_Abtrag.Items.AddRange(attributeList.ToArray)
        COMB_AttName_Auftrag.Items.AddRange(attributeList.ToArray)
        COMB_AttName_Netto.Items.AddRange(attributeList.ToArray)
        ' Index 0 is the placeholder, so no attribute is evaluated until the user picks one.
        COMB_AttName_Abtrag.SelectedIndex = 0
        COMB_AttName_Auftrag.SelectedIndex = 0
        COMB_AttName_Netto.SelectedIndex = 0

    End Sub

End Class
