' Windows form that fills its combo boxes from the active drawing (axes, their QP line groups,
' DGMs, and blocks with attributes and their attribute names), remembers every choice in
' My.MySettings, and on Start passes all of them to ISHCT_CivilFunctions.ISHCT_getQpLabels.
' Control runs as a chain of events: Load fills the axis combo, and setting its first index fires
' the handler that loads the groups; the same happens from the block combo to the seven attribute
' combos. Polylines picked in the editor are kept in pPrevSelectedObjectIDs until Start hands them
' on. Calling initializeAsPolyLabelCreateDialog before the form loads switches it to
' polyline-vertex mode, where the group and DGM checks are relaxed.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class F_Civil_AcQpLabelCreate

    ''' <summary>
    ''' Prefix of the application name built in CMD_Start_Click; the axis name is appended, so each
    ''' axis gets its own name, e.g. axis "A1" gives "ISHCT_AcQpLabelCreate_A1".
    ''' </summary>
    Private Const EEDAppName_AcQpLabelCreate As String = "ISHCT_AcQpLabelCreate"
    Private pLastAchsName As String = ""
    Private pLastQpLinienGruppeName As String = ""
    ''' <summary>
    ''' Set only by initializeAsPolyLabelCreateDialog; when True, Load keeps the form open without
    ''' DGMs, and Start skips the QP line group and DGM checks.
    ''' </summary>
    Private pIsInitializedForPolyPoints As Boolean = False
    ''' <summary>
    ''' Holds the polylines from the last selection in CMD_SelectPolylines_Click and is passed to
    ''' ISHCT_getQpLabels on Start; it stays Nothing until a selection is made, and
    ''' UnHideSelectedEntities disposes it and sets it back to Nothing.
    ''' </summary>
    Private pPrevSelectedObjectIDs As ObjectIdCollection = Nothing

    ''' <summary>
    ''' Form-Load Event:
    ''' - Füllt GUI Komponenten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub F_Civil_AcQpLabelCreate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DGMVorhanden As Boolean = False

        '--- Statusleiste füllen
        Call fillStatBar()

        '--- stellt die bekannten Objekte in die Combos ein und gibt "true" zurück, wenn alle vorhanden sind...
        Dim Meldung As String = ""
        ' The checks are joined with AndAlso, so they stop at the first failure and Meldung names
        ' only that first cause; later combos are then left unfilled.
        Dim isOK As Boolean = True
        ' Setting the first axis fires COMB_CivilAchsen_SelectedIndexChanged, so the QP line group
        ' combo is already filled once this returns.
        If isOK AndAlso Me.getAchsen = False Then
            Meldung = "keine Achsen in aktueller DWG."
            isOK = False
        End If
        ' Selecting a block fires COMB_BlockNames_SelectedIndexChanged, which fills all attribute
        ' combos before the DGM check runs.
        If isOK AndAlso Me.getBlockNames = False Then
            Meldung = "keine Blöcke mit Attributen in aktueller DWG."
            isOK = False
        End If
        If isOK AndAlso Me.getDGMs = False Then
            Meldung = "keine DGM's in aktueller DWG."
            ' A drawing without DGMs is accepted only in polyline-vertex mode; in the normal
            ' dialog the form closes below.
            isOK = DGMVorhanden Or pIsInitializedForPolyPoints
        End If

        '--- Polylinien-Auswahl aktivieren, wenn das Kontrollkästchen "an Vertizes von 3D-Polylinien" gewählt ist 
        CMD_SelectPolylines.Enabled = CHK_LabelOnPolylineVertizes.Checked


        '--- bestehende Objekte vorher löschen?
        CHK_DeletePreviousObjects.Checked = My.MySettings.Default.LastSel_LabelDeleteAuto

        ' Close is called from inside Load, after the user has seen which data is missing.
        If isOK = False Then
            MsgBox("Daten nicht verfügbar: " & Meldung)
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Every selection handler already saves on each change; this final save catches values changed
    ''' through data bindings, such as the option check boxes.
    ''' </summary>
    Private Sub F_Civil_AcQpLabelCreate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '--- Formularinfos in die Settings schreiben
        Try
            ' A failed save is ignored so that it never blocks the form from closing.
            My.MySettings.Default.Save()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' initialisiert das Dialogfeld "Punktlabels an Polylinien erstezn"
    ''' </summary>
    Public Sub initializeAsPolyLabelCreateDialog()
        ' fillStatBar copies the form caption into the status bar during Load, so this title
        ' appears there only if this method runs before the form loads.
        Me.Text = "TORTERIO_CivilTools: PlLabelCreate"
        ' The options are set through the settings they are bound to: the bindings fill the check
        ' boxes from the settings when the form is shown, over values set on the boxes here.
        My.MySettings.Default.AnSchnittpunktenMitBruchkanten_CHK = False
        ' Only the polyline-vertex option stays on, so in this mode Start passes no sample-line
        ' options unless the user turns them back on.
        My.MySettings.Default.AnRegelmaessigenAbstaenden_CHK = False
        My.MySettings.Default.AnKnickpunkten_CHK = False
        My.MySettings.Default.AnVertizesVonPolylinen_CHK = True
        ' Load and CMD_Start_Click read this flag, so this method has to be called before the form
        ' is shown.
        pIsInitializedForPolyPoints = True
    End Sub

    ''' <summary>
    ''' Befüllung der Statusleiste
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillStatBar()

        With Me
            .StatBar_ProductName.Text = My.Application.Info.ProductName
            ' Reads the caption at Load time, so a caption set by
            ' initializeAsPolyLabelCreateDialog is shown here.
            .StatBar_ModuleName.Text = .Text
            .StatBar_Copyright.Text = My.Application.Info.Copyright
            ' ToString(3) keeps major, minor and build, e.g. "Vers.: 2.1.0", and drops the
            ' revision.
            .StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
        End With

    End Sub


    ''' <summary>
    ''' übergibt alle vorhandenen Achsen aus der Zeichnung in die Listbox. 
    ''' </summary>
    ''' <returns>True = min. 1 Achse in der Zeichnung vorhanden. False = keine Achse in der Zeichnung vorhanden.</returns>
    ''' <remarks></remarks>
    Private Function getAchsen() As Boolean

        ' Stays False on an empty result and on any exception, which makes Load close the form.
        Dim isOK As Boolean = False

        Try
            '--- findet alle gültigen AECC_Alignments (Achsen) in der Zeichnung
            Dim AchsenListe As Collection = ISHCT_CivilFunctions.ISHCT_getAchsen_Names()

            ' Both Nothing and an empty collection count as "no axes" and only produce the editor
            ' message.
            If Not AchsenListe Is Nothing AndAlso AchsenListe.Count > 0 Then

                '--- Alle AchsenNamen in das Auswahlfeld laden
                Me.COMB_CivilAchsen.Items.Clear()
                ' Items are added in the order ISHCT_getAchsen_Names returns them; the first one
                ' is preselected, not a remembered axis.
                For Each AchsName As String In AchsenListe
                    Me.COMB_CivilAchsen.Items.Add(AchsName)
                Next

                '--- erstes Element selektieren
                Me.COMB_CivilAchsen.SelectedIndex = 0

                ' Selecting index 0 above has already triggered the QP line group load for this
                ' axis.
                isOK = True
            Else
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("keine Achsen in der aktuellen Zeichnung gefunden", True)
            End If

        Catch ex As System.Exception

            ' The exception is reported in the editor and swallowed; the function then returns
            ' False.
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsen'" & vbCrLf & ex.Message, True)

        End Try

        Return isOK

    End Function
    ''' <summary>
    ''' übergibt alle DGM Namen der Zeichnung in die Listbox. 
    ''' </summary>
    ''' <returns>True = min. 1 DGM in der Zeichnung vorhanden. False = kein DGM in der Zeichnung vorhanden.</returns>
    ''' <remarks></remarks>
    Private Function getDGMs() As Boolean

        ' The result also decides below whether the combo can be used.
        Dim isOK As Boolean = False

        ' Cleared before the Try, so after an exception the combo is left empty rather than
        ' showing stale names.
        Me.COMB_CivilDGMs.Items.Clear()

        Try
            '--- findet alle gültigen DGM Objekte in der Zeichnung
            Dim DgmNames As System.Collections.Generic.List(Of String) = ISHCT_CivilFunctions.ISHCT_getDgmNames(False)

            ' With names found the combo is enabled and the first one is selected; otherwise a
            ' placeholder entry is shown in a disabled combo.
            If Not DgmNames Is Nothing AndAlso DgmNames.Count > 0 Then
                '--- die DGM's in die Liste übernehmen 
                For Each dgmName As String In DgmNames
                    Me.COMB_CivilDGMs.Items.Add(dgmName)
                Next

                '--- erstes Element selektieren
                Me.COMB_CivilDGMs.SelectedIndex = 0

                isOK = True
            Else
                ' The placeholder is a real item, so the combo Text is not empty afterwards.
                Me.COMB_CivilDGMs.Items.Add("<keine DGM's verfügbar>")
                Me.COMB_CivilDGMs.SelectedIndex = 0
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("keine DGMs in der aktuellen Zeichnung gefunden", True)
            End If

        Catch ex As System.Exception

            Call ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getDGMs'" & vbCrLf & ex.Message, True)

        End Try

        ' A disabled combo tells the user that the shown entry is only a placeholder.
        Me.COMB_CivilDGMs.Enabled = isOK

        Return isOK
    End Function

    ''' <summary>
    ''' übergibt alle zur Achse zugehörigen QP-Liniengruppen aus AeccDb.Alignment in die Listbox. 
    ''' </summary>
    ''' <returns>True = min. 1 QP-Linie in der Zeichnung vorhanden. False = keine QP-Linie in der Zeichnung vorhanden.</returns>
    ''' <remarks></remarks>
    Private Function getAchsQPLinGruppen(ByVal AchsName As String) As Boolean

        ' Runs again on every axis change, so the list always belongs to the axis currently
        ' selected.
        Dim isOK As Boolean = False

        '--- Alle QPLinGruppenNamen in das Auswahlfeld laden
        Me.COMB_QpLinGruppen.Items.Clear()

        Try
            ' The group names come from the axis given by name, as passed in from
            ' COMB_CivilAchsen.Text.
            Dim QPLinGruppen As Collection = ISHCT_CivilFunctions.ISHCT_getQpLinGruppen_Names(AchsName)

            If Not QPLinGruppen Is Nothing AndAlso QPLinGruppen.Count > 0 Then
                For Each lName As String In QPLinGruppen
                    Me.COMB_QpLinGruppen.Items.Add(lName)
                Next

            End If

            ' Checks the combo rather than the collection, so Nothing and an empty collection lead
            ' to the same placeholder branch.
            If Me.COMB_QpLinGruppen.Items.Count > 0 Then
                Me.COMB_QpLinGruppen.SelectedIndex = 0
                isOK = True
            Else
                ' CMD_Start_Click detects this placeholder through Enabled = False, because its
                ' Text is not empty.
                Me.COMB_QpLinGruppen.Items.Add("<keine QP-Liniengruppen an Achse>")
                Me.COMB_QpLinGruppen.SelectedIndex = 0
                isOK = False
            End If

        Catch ex As System.Exception
            ' On an exception the combo may be left empty; Enabled is still set to False below.
            isOK = False

            Call ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsQPLinGruppen'" & vbCrLf & ex.Message, True)
        End Try

        ' The enabled state stays in step with the return value on every path.
        Me.COMB_QpLinGruppen.Enabled = isOK

        Return isOK
    End Function

    ''' <summary>
    ''' übergibt alle vorhandenen Block-Namen aus der Zeichnung in die Listbox. 
    ''' </summary>
    ''' <returns>True = min. 1 Block in der Zeichnung vorhanden. False = kein Block in der Zeichnung vorhanden.</returns>
    ''' <remarks></remarks>
    Private Function getBlockNames() As Boolean

        ' The Items are not cleared first, so this relies on running once per form, from Load.
        Dim isOK As Boolean = False

        Try
            '--- findet alle Blöcke mit Attribut in der Zeichnung
            Dim symbolNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockNames(True)

            If Not symbolNames Is Nothing AndAlso symbolNames.Count > 0 Then

                '--- Alle BlockNamen in das Auswahlfeld laden
                Call Me.COMB_BlockNames.Items.AddRange(symbolNames.ToArray)
                ' Selects the remembered block if the drawing still contains it, e.g. a saved
                ' "LABEL" at list index 3 gives SelectedIndex 3; otherwise the first block is
                ' chosen.
                If Not symbolNames.IndexOf(My.MySettings.Default.LastSel_BlockName) < 0 Then
                    ' Either assignment fires COMB_BlockNames_SelectedIndexChanged, which fills
                    ' the attribute combos for this block.
                    Me.COMB_BlockNames.SelectedIndex = symbolNames.IndexOf(My.MySettings.Default.LastSel_BlockName)
                Else
                    Me.COMB_BlockNames.SelectedIndex = 0 'wählt das erste Element
                End If
                isOK = True
            Else
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("kein Blöcke in der Zeichnung definiert", True)
            End If

        Catch ex As System.Exception
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getBlockNames'" & vbCrLf & ex.Message, True)
        End Try

        Return isOK

    End Function

    ''' <summary>
    ''' Runs when Load selects the first axis and on every later user choice.
    ''' </summary>
    Private Sub COMB_CivilAchsen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_CivilAchsen.SelectedIndexChanged
        Dim AchsName As String = COMB_CivilAchsen.Text
        ' An empty or blank axis text is skipped, so the group combo keeps its last contents.
        If AchsName.Trim.Length > 0 Then
            Call getAchsQPLinGruppen(AchsName)
        End If
    End Sub

    Private Sub COMB_BlockNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_BlockNames.SelectedIndexChanged

        ' Saves right away, so the block chosen by getBlockNames during Load also becomes the
        ' remembered block.
        My.MySettings.Default.LastSel_BlockName = COMB_BlockNames.Text
        My.MySettings.Default.Save()

        '--- alle vorhandenen Attribute anzeigen
        COMB_AttName_Hoehe.Items.Clear()
        COMB_AttName_DistToAlignment.Items.Clear()
        COMB_AttName_SideToAlignment.Items.Clear()
        COMB_AttName_Stationierung.Items.Clear()
        COMB_AttName_PointNumber.Items.Clear()
        COMB_AttName_DistOnPoly.Items.Clear()
        COMB_AttName_BreakLineName.Items.Clear()

        ' The attribute names are read from the block definition named in the combo text.
        Dim attNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockDefAttributes(COMB_BlockNames.Text)

        If Not attNames Is Nothing AndAlso attNames.Count > 0 Then

            '--- ComboBoxen mit Attributenamen füllen und zuletzt benutzten anwählen, wenn vorhanden
            'Auswahl für Höheneinfügung
            COMB_AttName_Hoehe.Items.Add("<nicht beschriften>")
            COMB_AttName_Hoehe.Items.AddRange(attNames.ToArray)
            ' Restores the last used attribute if this block has it, e.g. attNames
            ' {"HOEHE","STATION"} with a saved "STATION" gives IndexOf 1 and SelectedIndex 2;
            ' otherwise the placeholder is selected.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttHoehe) < 0 Then
                ' Setting SelectedIndex fires COMB_AttName_Hoehe_SelectedIndexChanged, which
                ' stores the text just selected, including the placeholder, as the new last
                ' choice.
                COMB_AttName_Hoehe.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttHoehe) + 1
            Else
                COMB_AttName_Hoehe.SelectedIndex = 0 'wählt das erste Element
            End If
            'Auswahl für Stationierungseinfügung
            COMB_AttName_Stationierung.Items.Add("<nicht beschriften>")
            COMB_AttName_Stationierung.Items.AddRange(attNames.ToArray)
            ' Same lookup with the +1 offset as for the height attribute, using the saved
            ' stationing attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttStationierung) < 0 Then
                COMB_AttName_Stationierung.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttStationierung) + 1
            Else
                COMB_AttName_Stationierung.SelectedIndex = 0 'wählt das erste Element
            End If
            'Auswahl für Abstandseinfügung
            COMB_AttName_DistToAlignment.Items.Add("<nicht beschriften>")
            COMB_AttName_DistToAlignment.Items.AddRange(attNames.ToArray)
            ' Same lookup with the +1 offset, using the saved distance-to-axis attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttDistToAlignment) < 0 Then
                COMB_AttName_DistToAlignment.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttDistToAlignment) + 1
            Else
                COMB_AttName_DistToAlignment.SelectedIndex = 0 'wählt das erste Element
            End If
            'Auswahl für L/R Abstandseinfügung
            COMB_AttName_SideToAlignment.Items.Add("<nicht beschriften>")
            COMB_AttName_SideToAlignment.Items.AddRange(attNames.ToArray)
            ' Same lookup with the +1 offset, using the saved left/right side attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttSideToAlignment) < 0 Then
                COMB_AttName_SideToAlignment.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttSideToAlignment) + 1
            Else
                COMB_AttName_SideToAlignment.SelectedIndex = 0 'wählt das erste Element
            End If

            'Auswahl für PunktNummer
            COMB_AttName_PointNumber.Items.Add("<nicht beschriften>")
            COMB_AttName_PointNumber.Items.AddRange(attNames.ToArray)
            ' Same lookup with the +1 offset, using the saved point number attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttPointNumber) < 0 Then
                COMB_AttName_PointNumber.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttPointNumber) + 1
            Else
                COMB_AttName_PointNumber.SelectedIndex = 0 'wählt das erste Element
            End If

            'Auswahl für PolyDist
            COMB_AttName_DistOnPoly.Items.Add("<nicht beschriften>")
            COMB_AttName_DistOnPoly.Items.AddRange(attNames.ToArray)

            ' Same lookup with the +1 offset, using the saved distance-on-polyline attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttDistOnPoly) < 0 Then
                COMB_AttName_DistOnPoly.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttDistOnPoly) + 1
            Else
                COMB_AttName_DistOnPoly.SelectedIndex = 0 'wählt das erste Element
            End If

            '--- Bruchkantenname
            'Auswahl des Bruchkantennamens
            COMB_AttName_BreakLineName.Items.Add("<nicht beschriften>")
            COMB_AttName_BreakLineName.Items.AddRange(attNames.ToArray)
            ' Same lookup with the +1 offset, using the saved breakline name attribute.
            If Not attNames.IndexOf(My.MySettings.Default.LastSel_AttBreaklineName) < 0 Then
                COMB_AttName_BreakLineName.SelectedIndex = attNames.IndexOf(My.MySettings.Default.LastSel_AttBreaklineName) + 1
            Else
                COMB_AttName_BreakLineName.SelectedIndex = 0 'wählt das erste Element
            End If


        Else
            ' Without attributes every combo holds only this notice; its selection handler stores
            ' the notice text as the last choice, so a later block falls back to index 0.
            COMB_AttName_Hoehe.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Hoehe.SelectedIndex = 0

            COMB_AttName_Stationierung.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Stationierung.SelectedIndex = 0

            COMB_AttName_DistToAlignment.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_DistToAlignment.SelectedIndex = 0

            COMB_AttName_SideToAlignment.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_SideToAlignment.SelectedIndex = 0

            COMB_AttName_PointNumber.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_PointNumber.SelectedIndex = 0

            COMB_AttName_DistOnPoly.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_DistOnPoly.SelectedIndex = 0

            COMB_AttName_BreakLineName.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_BreakLineName.SelectedIndex = 0

        End If

    End Sub
    ''' <summary>
    ''' Each attribute handler saves at once, which is how a choice survives to the next block
    ''' switch and the next session.
    ''' </summary>
    Private Sub COMB_AttName_Hoehe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_AttName_Hoehe.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttHoehe = COMB_AttName_Hoehe.Text
        My.MySettings.Default.Save()
    End Sub
    Private Sub COMB_AttName_DistToAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_AttName_DistToAlignment.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttDistToAlignment = COMB_AttName_DistToAlignment.Text
        My.MySettings.Default.Save()
    End Sub
    Private Sub COMB_AttName_SideToAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_AttName_SideToAlignment.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttSideToAlignment = COMB_AttName_SideToAlignment.Text
        My.MySettings.Default.Save()
    End Sub
    Private Sub COMB_AttName_Stationierung_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_AttName_Stationierung.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttStationierung = COMB_AttName_Stationierung.Text
        My.MySettings.Default.Save()
    End Sub

    Private Sub COMB_AttName_PointNumber_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_AttName_PointNumber.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttPointNumber = COMB_AttName_PointNumber.Text
        My.MySettings.Default.Save()
    End Sub

    Private Sub COMB_AttName_DistOnPoly_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_AttName_DistOnPoly.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttDistOnPoly = COMB_AttName_DistOnPoly.Text
        My.MySettings.Default.Save()
    End Sub


    Private Sub COMB_AttName_BreakLineName_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles COMB_AttName_BreakLineName.SelectedIndexChanged
        My.MySettings.Default.LastSel_AttBreaklineName = COMB_AttName_BreakLineName.Text
        My.MySettings.Default.Save()
    End Sub


    ''' <summary>
    ''' The value is read again in Load on the next opening of the form.
    ''' </summary>
    Private Sub CHK_DeletePreviousObjects_CheckedChanged(sender As Object, e As System.EventArgs) Handles CHK_DeletePreviousObjects.CheckedChanged
        My.MySettings.Default.LastSel_LabelDeleteAuto = Me.CHK_DeletePreviousObjects.Checked
        My.MySettings.Default.Save()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and report only the first problem; labels are built only when
    ''' all checks pass.
    ''' </summary>
    Private Sub CMD_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_Start.Click

        '--- Aktuelle Daten sichern
        My.MySettings.Default.Save()

        '--- Prüfungen durchführen und abbrechen, wenn Angaben fehlen
        If Me.COMB_CivilAchsen.Text.Length = 0 Then
            ' Reached only when the axis combo Text is empty, i.e. nothing is selected or typed.
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("kein Achse angegeben", True)
        ElseIf pIsInitializedForPolyPoints = False AndAlso (Me.COMB_QpLinGruppen.Text.Length = 0 OrElse (Me.COMB_QpLinGruppen.Enabled = False AndAlso (Me.CHK_LabelOnInterval.Checked OrElse Me.CHK_LabelOnVertizes.Checked OrElse Me.CHK_LabelOnBreaklineIntersections.Checked))) Then
            ' A disabled combo shows only the placeholder; the group is read only for the labels at sample lines.
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("keine Querprofilliniengruppe angegeben", True)
        ElseIf pIsInitializedForPolyPoints = False AndAlso Me.COMB_CivilDGMs.Text.Length = 0 Then
            ' A placeholder entry in a disabled DGM combo has non-empty Text and so is not stopped
            ' here.
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("kein DGM angegeben", True)
        ElseIf Me.COMB_BlockNames.Text.Length = 0 Then
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("kein Blockname angegeben", True)
        ElseIf Me.CHK_LabelOnInterval.Checked = False AndAlso Me.CHK_LabelOnVertizes.Checked = False AndAlso Me.CHK_LabelOnBreaklineIntersections.Checked = False AndAlso Me.CHK_LabelOnPolylineVertizes.Checked = False Then
            Call ISHAT_AcadFunctions.ISHAT_SendMessage("keine Beschriftungsoption markiert (angehakt)", True)
        Else

            '--- Alle Werte zusammenstellen
            Dim AppName As String = EEDAppName_AcQpLabelCreate & "_" & COMB_CivilAchsen.Text

            '--- Objekte in AutoCAD generieren

            Dim AchsName As String = COMB_CivilAchsen.Text
            ' Placeholder texts such as "<keine QP-Liniengruppen an Achse>" are passed as they
            ' stand, in polyline mode too.
            Dim QPLinGroupName As String = COMB_QpLinGruppen.Text
            Dim DGMName As String = COMB_CivilDGMs.Text
            Dim BlockName As String = COMB_BlockNames.Text
            ' An attribute combo showing "<nicht beschriften>" passes that text on unchanged to
            ' ISHCT_getQpLabels.
            Dim AttNameHoehe As String = COMB_AttName_Hoehe.Text
            ' Val reads the leading number and gives 0 for an empty field, so "" means 0 decimals
            ' and "3" means 3.
            Dim AttHoeheDecPlaces As Integer = CInt(Val(TXT_AttHoeheDecPlaces.Text))

            Dim AttNameDist As String = COMB_AttName_DistToAlignment.Text
            Dim AttDistToAlignmentDecPlaces As Integer = CInt(Val(TXT_AttDistToAlignmentDecPlaces.Text))

            Dim AttNameSide As String = COMB_AttName_SideToAlignment.Text

            Dim AttNameStation As String = COMB_AttName_Stationierung.Text
            Dim AttStationierungDecPlaces As Integer = CInt(Val(TXT_AttStationierungDecPlaces.Text))

            Dim AttNamePoint As String = COMB_AttName_PointNumber.Text
            ' The point number format text is passed on as typed, without a check here.
            Dim PointNoFormat As String = TXT_PointNumberFormat.Text

            Dim AttNameDistOnPolyline As String = COMB_AttName_DistOnPoly.Text
            Dim AttNameBreakLineName As String = COMB_AttName_BreakLineName.Text
            ' Like the other decimal fields, an empty entry turns into 0 decimals.
            Dim AttDistOnPolyDecPlaces As Integer = CInt(Val(TXT_AttDistOnPolyDecPlaces.Text))

            Dim LabelOnInterval As Boolean = CHK_LabelOnInterval.Checked
            ' The KeyPress filter allows a comma as decimal sign, but Val only knows the point, so
            ' "12,5" is turned into "12.5" and read as 12.5; an empty field gives 0.
            Dim LabelOnIntervalOffsetDist As Double = Val(TXT_DistOffset.Text.Replace(",", "."))
            Dim LabelOnSpecialPoints As Boolean = CHK_LabelOnBreaklineIntersections.Checked
            Dim LabelOnVertizes As Boolean = CHK_LabelOnVertizes.Checked

            ' pPrevSelectedObjectIDs is still Nothing here if no polylines were selected since the
            ' form opened.
            Dim success As Boolean = ISHCT_CivilFunctions.ISHCT_getQpLabels(AchsName, QPLinGroupName,
                         DGMName, BlockName,
                         AttNameHoehe, AttHoeheDecPlaces,
                         AttNameDist, AttDistToAlignmentDecPlaces,
                         AttNameSide, AttNameStation, AttStationierungDecPlaces,
                         AttNamePoint, PointNoFormat, AttNameDistOnPolyline, AttNameBreakLineName, AttDistOnPolyDecPlaces, LabelOnInterval, LabelOnIntervalOffsetDist,
                         LabelOnSpecialPoints, LabelOnVertizes, CHK_LabelOnPolylineVertizes.Checked, pPrevSelectedObjectIDs, CHK_DeletePreviousObjects.Checked, AppName)


            '--- Statuscheck zurückgeben
            If success = False Then
                ' The result is only reported in the editor; the form stays open for another run.
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Erstellung der Labels aufgetreten", True)
            Else
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("Erstellung der Labels abgeschlossen", True)
            End If

        End If

    End Sub

    Private Sub TXT_HelpInfo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_HelpInfo.KeyPress
        ' Marking every key as handled stops typing, so the help text cannot be edited from the
        ' keyboard.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Eingaben in das Feld auf Integerzahlen reduzieren
    ''' </summary>
    Private Sub ReduceToInteger_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles TXT_AttHoeheDecPlaces.KeyPress, _
                    TXT_AttDistToAlignmentDecPlaces.KeyPress
        ' Only digits and backspace (&H8) get through, so these fields take only whole numbers
        ' without a sign.
        If ("0123456789" & Chr(&H8)).IndexOf(e.KeyChar) < 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Eingaben in das Feld auf Doubles reduzieren
    ''' </summary>
    Private Sub ReduceToDouble_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_DistOffset.KeyPress

        'nur Zahlen, Komma und Backspace freigeben
        If ("0123456789," & Chr(&H8)).IndexOf(e.KeyChar) < 0 Then
            ' Digits, one comma and backspace are allowed; every other key is thrown away.
            e.Handled = True
            'wenn Komma bereits vorhanden, dann keins mehr nachsetzen lassen
        ElseIf CStr(e.KeyChar) = "," AndAlso CType(sender, TextBox).Text.Contains(",") Then
            e.Handled = True
        End If
    End Sub


    '--- Polylinien-Objekte für Labeling in AutoCAD auswählen 
    Private Sub CHK_LabelOnPolylineVertizes_CheckedChanged(sender As Object, e As System.EventArgs) Handles CHK_LabelOnPolylineVertizes.CheckedChanged
        '--- Polylinien-Auswahl aktivieren, wenn das Kontrollkästchen "an Vertizes von 3D-Polylinien" gewählt ist 
        CMD_SelectPolylines.Enabled = CHK_LabelOnPolylineVertizes.Checked
    End Sub


    ''' <summary>
    ''' Replaces the stored polyline selection with a new one from the editor and highlights it in
    ''' the drawing.
    ''' </summary>
    Private Sub CMD_SelectPolylines_Click(sender As System.Object, e As System.EventArgs) Handles CMD_SelectPolylines.Click

        '--- Selektierte Entities zurücksetzen
        Me.L_EntitiesSelected.Text = ""

        ' Works on the document active when the button is clicked.
        Dim AcDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim AcEd As Autodesk.AutoCAD.EditorInput.Editor = AcDoc.Editor

        Dim docLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try

            Dim selOptions As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
            selOptions.MessageForAdding = "Polylinen wählen: "
            selOptions.MessageForRemoval = "Polylinen entfernen: "

            'Objekt-Typen der relevanten Eigenschaften abfragen und im Filter eintragen:

            Dim typeFilter() As Autodesk.AutoCAD.DatabaseServices.TypedValue = {New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "*polyline*"), New Autodesk.AutoCAD.DatabaseServices.TypedValue(410, "Model")}

            Dim selFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(typeFilter)

            '--- Objektwahl durchführen
            Dim promptResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = AcEd.GetSelection(selOptions, selFilter)

            ' On cancel or an empty selection the stored IDs are kept unchanged, even though the
            ' label now shows nothing.
            If promptResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK AndAlso promptResult.Value.Count > 0 Then

                '--- Datenbank sperren mit Transaktion
                docLock = AcDoc.LockDocument
                acTrans = AcDoc.TransactionManager.StartTransaction

                Me.L_EntitiesSelected.Text = promptResult.Value.Count.ToString & " Objekte gewählt"

                '--- vorherige Objekt-ID's löschen, wenn in der Collection vorhanden
                If pPrevSelectedObjectIDs Is Nothing Then pPrevSelectedObjectIDs = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                ' Cleared before adding, so each selection replaces the one before and does not
                ' add to it.
                If pPrevSelectedObjectIDs.Count > 0 Then pPrevSelectedObjectIDs.Clear()

                For Each selId As ObjectId In promptResult.Value.GetObjectIds
                    ' Invalid or erased IDs are skipped, so the stored count can be lower than the
                    ' count shown in the label.
                    If selId.IsValid = True AndAlso selId.IsErased = False Then
                        '--- selektierte Daten in die Collection schreiben und Objekte halten
                        pPrevSelectedObjectIDs.Add(selId)

                        '--- Objekte im grafischen Fenster highlighten
                        CType(acTrans.GetObject(selId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity).Highlight()
                    End If

                Next

            End If

            ' Brings the form back in front of the AutoCAD window after the user has picked in the
            ' drawing.
            Me.BringToFront()

        Catch ex As System.Exception
            Call ISHAT_AcadFunctions.ISHAT_SendMessage(AcEd, "Fehler bei Objektwahl der Polylinien aufgetreten (" & ex.Message & ")", True)
        Finally
            ' The transaction is never committed, which suits its read-only use; it is disposed
            ' before the lock is released.
            If Not acTrans Is Nothing Then
                acTrans.Dispose() : acTrans = Nothing
            End If
            If Not docLock Is Nothing Then
                docLock.Dispose() : docLock = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Takes the highlight off the stored polylines and then drops the stored selection.
    ''' </summary>
    Private Sub UnHideSelectedEntities()
        '--- Hervorhebung der zuvor gewählten Objekte aufheben
        If Not pPrevSelectedObjectIDs Is Nothing Then
            If pPrevSelectedObjectIDs.Count > 0 Then

                ' Uses the active document, so the IDs are assumed to belong to it.
                Dim AcDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim AcEd As Autodesk.AutoCAD.EditorInput.Editor = AcDoc.Editor

                Dim docLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
                Dim acTrans As Transaction = Nothing
                ' The same lock-and-transaction pattern as in CMD_SelectPolylines_Click, opening
                ' each entity only for reading.
                Try
                    '--- Datenbank sperren mit Transaktion
                    docLock = AcDoc.LockDocument
                    acTrans = AcDoc.TransactionManager.StartTransaction

                    For Each selId As ObjectId In pPrevSelectedObjectIDs
                        ' Entities erased since the selection are skipped rather than opened.
                        If selId.IsValid = True AndAlso selId.IsErased = False Then
                            '--- Objekte im grafischen Fenster unhighlighten
                            CType(acTrans.GetObject(selId, OpenMode.ForRead), Entity).Unhighlight()
                        End If
                    Next

                Catch ex As System.Exception
                    ' An error is reported in the editor; the collection is still disposed below.
                    Call ISHAT_AcadFunctions.ISHAT_SendMessage(AcEd, "Fehler bei unhide der selektierten Objekte aufgetreten (" & ex.Message & ")", True)
                Finally
                    If Not acTrans Is Nothing Then
                        acTrans.Dispose() : acTrans = Nothing
                    End If
                    If Not docLock Is Nothing Then
                        docLock.Dispose() : docLock = Nothing
                    End If
                End Try

            End If
            ' Runs whenever the collection exists, also when it is empty, so afterwards the field
            ' is always Nothing.
            pPrevSelectedObjectIDs.Dispose() : pPrevSelectedObjectIDs = Nothing
        End If
    End Sub


End Class
