' Provides a form that inserts a chosen block along a Civil 3D alignment and fills its attributes
' with heights from surfaces or profiles, their difference and the station. On load the alignment
' and block combo boxes are filled. Selecting an alignment rebuilds both height-source lists, and
' selecting a block rebuilds the four attribute lists. Most user choices are written to
' My.Settings as soon as they change, so the next session restores them. Start validates the input
' and calls doLabel. doLabel runs under one document lock and one transaction: it may first erase
' blocks tagged by an earlier run for the same alignment, then places blocks through createLabel
' at parameter steps and/or at fixed distance intervals. createLabel inserts each block, fills its
' attributes and tags it with EED so a later run can find it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class F_Civil_AcLabelCreate

    ''' <summary>
    ''' Prefix of the EED application name. doLabel appends "_" and the alignment name, so blocks
    ''' are tagged per alignment and the erase step only removes blocks created for the currently
    ''' selected alignment.
    ''' </summary>
    Const EEDAppName_AcLabelCreate = "ISHCT_AcLabelCreate"

    ''' <summary>
    ''' Each init step runs only while IsInit is still True, so a failed step skips the later ones.
    ''' The checkbox states are restored only after both lists were filled; setting Checked fires
    ''' the CheckedChanged handlers, which write the same values back to the settings.
    ''' </summary>
    Private Sub F_Civil_AcLabelCreate_Load(sender As Object, e As EventArgs) Handles Me.Load
        fillStatBar()

        Dim IsInit As Boolean = True
        ' getAchsen sets SelectedIndex on the alignment combo, which fires
        ' COMB_CivilAchsen_SelectedIndexChanged and thereby fills both height-source lists before
        ' the block list is built.
        If IsInit Then IsInit = getAchsen()
        ' getBlockNames sets SelectedIndex on the block combo, which fires
        ' COMB_BlockNames_SelectedIndexChanged and fills the four attribute lists.
        If IsInit Then If getBlockNames() = False Then IsInit = False
        If IsInit Then
            CHK_LabelOnAlignmentPI.Checked = My.Settings.LastSel_LabelOnAlignmentPI
            CHK_LabelOnInterval.Checked = My.Settings.LastSel_LabelOnAlignmentInterval
            CHK_DeletePreviousObjects.Checked = My.Settings.LastSel_LabelDeleteAuto
            CHK_LabelOnIntervalUseStartDist.Checked = My.Settings.LastSel_IntervalStartUse
        End If


        If IsInit = False Then
            MsgBox("Fehler bei Initialisierung (nähere Info's in Befehlszeile)", MsgBoxStyle.ApplicationModal)
            Me.Close()
        End If
    End Sub
    Private Sub fillStatBar()
        StatBar_ProductName.Text = My.Application.Info.ProductName
        StatBar_ModuleName.Text = Me.Text
        StatBar_Copyright.Text = My.Application.Info.Copyright
        StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub
    ''' <summary>
    ''' Returns True only when at least one alignment name came back. The first alignment is
    ''' preselected rather than a saved one. Any exception is reported and yields False, which makes
    ''' the form close on load.
    ''' </summary>
    Private Function getAchsen() As Boolean
        Dim IsValid As Boolean = False

        Try
            Dim AchsNames As Collection = ISHCT_CivilFunctions.ISHCT_getAchsen_Names
            If AchsNames IsNot Nothing AndAlso AchsNames.Count > 0 Then
                COMB_CivilAchsen.Items.Clear()
                For Each AchsName As String In AchsNames
                    COMB_CivilAchsen.Items.Add(AchsName)
                Next
                ' Items.Clear leaves SelectedIndex at -1, so setting 0 here raises
                ' SelectedIndexChanged and triggers the height-source rebuild.
                COMB_CivilAchsen.SelectedIndex = 0
                IsValid = True
            Else
                ISHAT_SendMessage("keine Achsen in der aktuellen Zeichnung gefunden", True)
            End If

        Catch ex As Exception
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcIntPnts.getAchsen'" & vbCrLf & ex.Message, True)
        End Try

        Return IsValid
    End Function
    ''' <summary>
    ''' Restores the last used block if its name is still in the drawing, otherwise selects the
    ''' first one. Returns False when no block names are found or an exception occurs.
    ''' </summary>
    Private Function getBlockNames() As Boolean
        Dim IsValid As Boolean = False

        Try
            Dim BlockNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockNames(True)
            If BlockNames IsNot Nothing AndAlso BlockNames.Count > 0 Then
                COMB_BlockNames.Items.AddRange(BlockNames.ToArray)
                ' IndexOf on List(Of String) is an exact, case-sensitive match, so a saved name
                ' differing only in case is not restored.
                If BlockNames.IndexOf(My.Settings.LastSel_BlockName) >= 0 Then
                    COMB_BlockNames.SelectedIndex = BlockNames.IndexOf(My.Settings.LastSel_BlockName)
                Else
                    COMB_BlockNames.SelectedIndex = 0
                End If
                IsValid = True
            Else
                ISHAT_SendMessage("kein Blöcke in der Zeichnung definiert", True)
            End If

        Catch ex As Exception
            ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcLabelCreate.getBlockNames'" & vbCrLf & ex.Message, True)
        End Try

        Return IsValid
    End Function

    ''' <summary>
    ''' Both height-source combos get identical entries: surfaces prefixed "DGM: " first, then the
    ''' selected alignment's profiles prefixed "LS: ". The fillAtt_ functions use that prefix to
    ''' choose the lookup. If several entries match a saved choice, the last match wins; if none
    ''' matches, index 0 is used.
    ''' </summary>
    Private Sub COMB_CivilAchsen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_CivilAchsen.SelectedIndexChanged
        'weitere comboboxen nach neu generieren
        COMB_HeightSource1.Items.Clear()
        COMB_HeightSource2.Items.Clear()
        Dim LastSelIndex_Hoehe1 As Integer = 0
        Dim LastSelIndex_Hoehe2 As Integer = 0

        Dim DgmNames As List(Of String) = getDgmNames()
        If DgmNames IsNot Nothing AndAlso DgmNames.Count > 0 Then
            For Each DgmName As String In DgmNames
                Dim DgmDispName As String = "DGM: " & DgmName
                COMB_HeightSource1.Items.Add(DgmDispName)
                COMB_HeightSource2.Items.Add(DgmDispName)

                ' The saved value is compared including its prefix and ignoring case, so "dgm: x"
                ' matches "DGM: X", but "DGM: X" does not match a profile shown as "LS: X".
                If DgmDispName.ToUpper = My.Settings.LastSel_DataSourceHoehe1.ToUpper Then
                    LastSelIndex_Hoehe1 = COMB_HeightSource1.Items.Count - 1
                End If
                If DgmDispName.ToUpper = My.Settings.LastSel_DataSourceHoehe2.ToUpper Then
                    LastSelIndex_Hoehe2 = COMB_HeightSource2.Items.Count - 1
                End If
            Next
        End If

        ' Profiles belong to an alignment, which is why both lists are rebuilt whenever the
        ' alignment selection changes.
        Dim LsNames As List(Of String) = getLsNames(COMB_CivilAchsen.Text)
        If LsNames IsNot Nothing AndAlso LsNames.Count > 0 Then
            For Each LsName As String In LsNames
                Dim LsDispName As String = "LS: " & LsName
                COMB_HeightSource1.Items.Add(LsDispName)
                COMB_HeightSource2.Items.Add(LsDispName)

                If LsDispName.ToUpper = My.Settings.LastSel_DataSourceHoehe1.ToUpper Then
                    LastSelIndex_Hoehe1 = COMB_HeightSource1.Items.Count - 1
                End If
                If LsDispName.ToUpper = My.Settings.LastSel_DataSourceHoehe2.ToUpper Then
                    LastSelIndex_Hoehe2 = COMB_HeightSource2.Items.Count - 1
                End If
            Next
        End If
        ' The placeholder keeps SelectedIndex 0 valid on an empty list; fillAtt_ functions compare
        ' against exactly this text to skip the height.
        If COMB_HeightSource1.Items.Count = 0 Then COMB_HeightSource1.Items.Add("keine DGMs und keine Längsschnitte gefunden")
        If COMB_HeightSource2.Items.Count = 0 Then COMB_HeightSource2.Items.Add("keine DGMs und keine Längsschnitte gefunden")

        ' Assigning SelectedIndex raises the height-source handlers, which save the newly selected
        ' text to the settings.
        COMB_HeightSource1.SelectedIndex = LastSelIndex_Hoehe1
        COMB_HeightSource2.SelectedIndex = LastSelIndex_Hoehe2
    End Sub

    ''' <summary>
    ''' Saves the block choice and rebuilds the four attribute lists from the block definition.
    ''' Index 0 of each list is the entry "&lt;nicht beschriften&gt;", which the fillAtt_ functions
    ''' treat as "leave this attribute out".
    ''' </summary>
    Private Sub COMB_BlockNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_BlockNames.SelectedIndexChanged
        My.Settings.LastSel_BlockName = COMB_BlockNames.Text
        My.Settings.Save()

        'Attribute der Blockdefinition auslesen
        COMB_AttName_Hoehe1.Items.Clear()
        COMB_AttName_Hoehe2.Items.Clear()
        COMB_AttName_HoeheDiff.Items.Clear()
        COMB_AttName_Stationierung.Items.Clear()
        Dim BlockAttNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockDefAttributes(COMB_BlockNames.Text)
        If BlockAttNames IsNot Nothing AndAlso BlockAttNames.Count > 0 Then
            COMB_AttName_Hoehe1.Items.Add("<nicht beschriften>")
            COMB_AttName_Hoehe1.Items.AddRange(BlockAttNames.ToArray)
            ' Because "<nicht beschriften>" occupies index 0, the position in BlockAttNames is
            ' shifted by one: a saved attribute at position 2 of BlockAttNames is selected as
            ' index 3.
            If BlockAttNames.IndexOf(My.Settings.LastSel_AttHoehe1) >= 0 Then
                COMB_AttName_Hoehe1.SelectedIndex = BlockAttNames.IndexOf(My.Settings.LastSel_AttHoehe1) + 1
            Else
                COMB_AttName_Hoehe1.SelectedIndex = 0
            End If

            COMB_AttName_Hoehe2.Items.Add("<nicht beschriften>")
            COMB_AttName_Hoehe2.Items.AddRange(BlockAttNames.ToArray)
            If BlockAttNames.IndexOf(My.Settings.LastSel_AttHoehe2) >= 0 Then
                COMB_AttName_Hoehe2.SelectedIndex = BlockAttNames.IndexOf(My.Settings.LastSel_AttHoehe2) + 1
            Else
                COMB_AttName_Hoehe2.SelectedIndex = 0
            End If

            COMB_AttName_HoeheDiff.Items.Add("<nicht beschriften>")
            COMB_AttName_HoeheDiff.Items.AddRange(BlockAttNames.ToArray)
            If BlockAttNames.IndexOf(My.Settings.LastSel_AttHoeheDiff) >= 0 Then
                COMB_AttName_HoeheDiff.SelectedIndex = BlockAttNames.IndexOf(My.Settings.LastSel_AttHoeheDiff) + 1
            Else
                COMB_AttName_HoeheDiff.SelectedIndex = 0
            End If

            COMB_AttName_Stationierung.Items.Add("<nicht beschriften>")
            COMB_AttName_Stationierung.Items.AddRange(BlockAttNames.ToArray)
            If BlockAttNames.IndexOf(My.Settings.LastSel_AttStationierung) >= 0 Then
                COMB_AttName_Stationierung.SelectedIndex = BlockAttNames.IndexOf(My.Settings.LastSel_AttStationierung) + 1
            Else
                COMB_AttName_Stationierung.SelectedIndex = 0
            End If

        Else
            COMB_AttName_Hoehe1.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Hoehe1.SelectedIndex = 0

            COMB_AttName_Hoehe2.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Hoehe2.SelectedIndex = 0

            COMB_AttName_Stationierung.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_Stationierung.SelectedIndex = 0

            COMB_AttName_HoeheDiff.Items.Add("<keine Attribute in dieser Blockdefinition verfügbar>")
            COMB_AttName_HoeheDiff.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Stores the displayed text rather than the index, so the choice can be found again by name
    ''' after the lists are rebuilt for another block.
    ''' </summary>
    Private Sub COMB_AttName_Hoehe1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Hoehe1.SelectedIndexChanged
        My.Settings.LastSel_AttHoehe1 = COMB_AttName_Hoehe1.Text
        My.Settings.Save()
    End Sub
    Private Sub COMB_AttName_Hoehe2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Hoehe2.SelectedIndexChanged
        My.Settings.LastSel_AttHoehe2 = COMB_AttName_Hoehe2.Text
        My.Settings.Save()
    End Sub

    Private Sub COMB_AttName_HoeheDiff_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_HoeheDiff.SelectedIndexChanged
        My.Settings.LastSel_AttHoeheDiff = COMB_AttName_HoeheDiff.Text
        My.Settings.Save()
    End Sub

    Private Sub COMB_AttName_Stationierung_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Stationierung.SelectedIndexChanged
        My.Settings.LastSel_AttStationierung = COMB_AttName_Stationierung.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The stored text includes the "DGM: " or "LS: " prefix, matching the comparison in
    ''' COMB_CivilAchsen_SelectedIndexChanged.
    ''' </summary>
    Private Sub COMB_HeightSource1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_HeightSource1.SelectedIndexChanged
        My.Settings.LastSel_DataSourceHoehe1 = COMB_HeightSource1.Text
        My.Settings.Save()
    End Sub
    Private Sub COMB_HeightSource2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_HeightSource2.SelectedIndexChanged
        My.Settings.LastSel_DataSourceHoehe2 = COMB_HeightSource2.Text
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Decimal-place fields accept only digits and backspace; their text is later read with Val and
    ''' used as the number of zeros in the format string.
    ''' </summary>
    Private Sub ReduceToInteger_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_AttStationierungDecPlaces.KeyPress, TXT_AttHoehe1DecPlaces.KeyPress, TXT_AttHoehe2DecPlaces.KeyPress, TXT_AttHoeheDiffDecPlaces.KeyPress
        If ("0123456789" & ControlChars.Back).IndexOf(e.KeyChar) < 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Accepts digits, backspace and at most one comma. The comma is the decimal separator typed by
    ''' the user; callers replace it with "." before Val, because Val only reads a period, e.g.
    ''' "12,5" becomes 12.5.
    ''' </summary>
    Private Sub ReduceToDouble_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_LabelIntervalDist.KeyPress, TXT_LabelIntervalStart.KeyPress
        If ("0123456789," & ControlChars.Back).IndexOf(e.KeyChar) < 0 Then
            e.Handled = True
        ElseIf e.KeyChar = "," AndAlso DirectCast(sender, TextBox).Text.Contains(",") Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Checkbox states are saved immediately, like the combo selections.
    ''' </summary>
    Private Sub CHK_LabelOnInterval_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LabelOnInterval.CheckedChanged
        My.Settings.LastSel_LabelOnAlignmentInterval = CHK_LabelOnInterval.Checked
        My.Settings.Save()
    End Sub
    Private Sub CHK_LabelOnAlignmentPI_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LabelOnAlignmentPI.CheckedChanged
        My.Settings.LastSel_LabelOnAlignmentPI = CHK_LabelOnAlignmentPI.Checked
        My.Settings.Save()
    End Sub
    Private Sub CHK_LabelOnIntervalUseStartDist_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LabelOnIntervalUseStartDist.CheckedChanged
        My.Settings.LastSel_IntervalStartUse = CHK_LabelOnIntervalUseStartDist.Checked
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Surface names come back unprefixed; the "DGM: " prefix is added only for display.
    ''' </summary>
    Private Function getDgmNames() As List(Of String)
        Return ISHCT_CivilFunctions.ISHCT_getDgmNames(False)
    End Function
    ''' <summary>
    ''' Profile names are requested for the alignment name passed in, i.e. the alignment currently
    ''' selected.
    ''' </summary>
    Private Function getLsNames(ByVal AlignmentName As String) As List(Of String)
        Return ISHCT_CivilFunctions.ISHCT_getLaengenschnitte_Names(AlignmentName)
    End Function

    ''' <summary>
    ''' Settings are saved before validation. The checks run in order and only the first failure is
    ''' reported. The interval distance is checked only when interval labeling is on; non-numeric
    ''' text gives Val = 0 and is rejected. The second height source and the attribute choices are
    ''' not required here.
    ''' </summary>
    Private Sub CMD_Start_Click(sender As Object, e As EventArgs) Handles CMD_Start.Click
        My.Settings.Save()
        If COMB_CivilAchsen.Text.Length = 0 Then
            ISHAT_SendMessage("kein Achse angegeben", True)
        ElseIf COMB_HeightSource1.Text.Trim.Length = 0 Then
            ISHAT_SendMessage("kein Quelle für Höhe 1 angegeben", True)
        ElseIf COMB_BlockNames.Text.Length = 0 Then
            ISHAT_SendMessage("kein Blockname angegeben", True)
        ElseIf CHK_LabelOnInterval.Checked AndAlso Val(TXT_LabelIntervalDist.Text.Replace(",", ".")) <= 0 Then
            ISHAT_SendMessage("keine gültige Distanz für Intervall angegeben", True)
        Else
            If doLabel() = False Then
                ISHAT_SendMessage("Fehler bei Erstellung der Labels aufgetreten", True)
            Else
                ISHAT_SendMessage("Erstellung der Labels erfolgreich abgeschlossen", True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' All erasing and inserting happens in one transaction under one document lock. Errors for a
    ''' single label are caught inside the loops, reported, and only set isValid to False, so the
    ''' remaining labels are still created. An exception elsewhere goes to the outer Catch, and the
    ''' transaction is disposed in Finally without Commit, so none of the changes, erasures
    ''' included, are kept.
    ''' </summary>
    Private Function doLabel() As Boolean
        Dim isValid As Boolean = False
        Dim docAct As Document = Nothing
        Dim docLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            isValid = True
            docAct = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The lock is held until Finally, so every database change below runs while the
            ' document is locked.
            docLock = docAct.LockDocument
            TrAct = docAct.TransactionManager.StartTransaction

            Dim CivilDocument As CivilDocument = ISHCT_CivilFunctions.ISHCT_getCivilDoc()
            Dim AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_CivilFunctions.ISHCT_getAchse(CivilDocument, TrAct, COMB_CivilAchsen.Text)

            'Vorhandene Labels löschen ?
            Dim EEDAppName As String = EEDAppName_AcLabelCreate & "_" & AlignmentObj.Name
            If CHK_DeletePreviousObjects.Checked Then
                Dim edSel As Editor = docAct.Editor
                ' Only objects carrying the EED name of this alignment are found; each is checked
                ' for validity and erased status before being opened for write and erased.
                Dim LabelObjectIds() As ObjectId = ISHAT_AcadFunctions.selectByEED(edSel, EEDAppName)
                If LabelObjectIds IsNot Nothing AndAlso LabelObjectIds.Length > 0 Then
                    For Each ObjectID As ObjectId In LabelObjectIds
                        If ObjectID.IsValid AndAlso ObjectID.IsErased = False Then
                            TrAct.GetObject(ObjectID, OpenMode.ForWrite).Erase()
                        End If
                    Next
                End If
            End If

            ' The loop steps the alignment parameter by 1 from StartParam up to EndParam. For
            ' example, 0 to 3 labels parameters 0, 1, 2 and 3, while 0 to 3.5 stops at 3.
            If CHK_LabelOnAlignmentPI.Checked Then
                'Bei Achshauptpunkten beschriften
                Dim StartParam As Double = AlignmentObj.StartParam
                Dim EndParam As Double = AlignmentObj.EndParam
                For Param As Double = StartParam To EndParam
                    Try
                        createLabel(TrAct, AlignmentObj, Param, EEDAppName)
                    Catch ex As Exception
                        ' The message reports the distance along the base curve at that parameter,
                        ' not the parameter itself.
                        ISHAT_SendMessage("Error label @Param: " & AlignmentObj.BaseCurve.GetDistanceAtParameter(Param).ToString, True)
                        isValid = False
                    End Try
                Next
            End If
            ' Dist is the distance along the base curve where labeling starts; it stays 0, the
            ' curve start, unless the start-distance option is checked.
            If CHK_LabelOnInterval.Checked Then
                'Nach Intervall beschriften
                Dim StartDist As Double = Val(TXT_LabelIntervalStart.Text.Trim.Replace(",", "."))
                Dim Dist As Double = 0
                ' The entered start value is treated as a station: PointLocation turns it into a
                ' point on the centerline with offset 0, and GetDistAtPoint turns that point back
                ' into a curve distance. The two differ when the alignment does not start at
                ' station 0, e.g. a start station of 100 and an entry of 150 give a distance of
                ' 50.
                If CHK_LabelOnIntervalUseStartDist.Checked Then
                    Dim PntX As Double
                    Dim PntY As Double
                    AlignmentObj.PointLocation(StartDist, 0, PntX, PntY)
                    Dist = AlignmentObj.GetDistAtPoint(AlignmentObj.GetClosestPointTo(New Point3d(PntX, PntY, 0), False))
                End If

                ' CMD_Start_Click already rejects values of 0 or below, so the Else branch only
                ' matters if doLabel is reached another way.
                Dim Intervalwidth As Double = Val(TXT_LabelIntervalDist.Text.Trim.Replace(",", "."))
                If Intervalwidth > 0 Then
                    ' The end bound, the total curve length, is evaluated once. With a
                    ' floating-point step the last value is included only if it does not exceed
                    ' the length, e.g. length 100, start 0 and width 30 give 0, 30, 60 and 90.
                    For LabelDist As Double = Dist To AlignmentObj.BaseCurve.GetDistanceAtParameter(AlignmentObj.BaseCurve.EndParam) Step Intervalwidth
                        Try
                            Dim LabelParam As Double = AlignmentObj.BaseCurve.GetParameterAtDistance(LabelDist)
                            createLabel(TrAct, AlignmentObj, LabelParam, EEDAppName)
                        Catch ex As Exception
                            ISHAT_SendMessage("Error label @Dist: " & LabelDist.ToString, True)
                            isValid = False
                        End Try
                    Next
                Else
                    MsgBox("Error: invalid interval value", MsgBoxStyle.ApplicationModal)
                End If
            End If
            ' Commit keeps the erasures and all inserted blocks together.
            TrAct.Commit()
            'handle hat Probleme wenn man eine transaktion commited (überschreibt man die transaction-Variable)
            TrAct.Dispose()
            TrAct = Nothing

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.ApplicationModal)
            isValid = False
        Finally
            ' After a successful commit TrAct is already Nothing. Otherwise, disposing the
            ' uncommitted transaction here aborts it. The document lock is released in every case.
            If TrAct IsNot Nothing Then TrAct.Dispose() : TrAct = Nothing
            If docLock IsNot Nothing Then docLock.Dispose() : docLock = Nothing
        End Try

        Return isValid
    End Function



    ''' <summary>
    ''' Inserts one block at the given base-curve parameter and fills its attributes. Exceptions are
    ''' not caught here; they reach the per-label Catch in doLabel. The return value is always True.
    ''' </summary>
    Private Function createLabel(ByRef TrAct As Transaction, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment, ByVal Param As Double, ByVal EEDAppName As String) As Boolean
        Dim isValid As Boolean = True

        'Höhen auslesen und schreiben
        Dim OrtSpace As BlockTableRecord = ISHAT_getModelSpace(AlignmentObj.Database, TrAct, OpenMode.ForWrite)
        Dim BlockDefObj As BlockTableRecord = ISHAT_getBlockDef(TrAct, AlignmentObj.Database, COMB_BlockNames.Text)
        Dim InsPnt As Point3d = AlignmentObj.BaseCurve.GetPointAtParameter(Param)
        Dim InsScale As Scale3d = New Scale3d(1, 1, 1)
        ' The tangent direction is measured as an angle in the XY plane and reduced by 90°, so the
        ' block's X axis points to the right of the direction of travel; e.g. a tangent heading
        ' north (90°) gives rotation 0.
        Dim InsRotation As Double = AlignmentObj.GetFirstDerivative(InsPnt).AngleOnPlane(New Autodesk.AutoCAD.Geometry.Plane) - (Math.PI / 2)
        Dim BlRef As BlockReference = ISHAT_insertBlockRef(TrAct, OrtSpace, BlockDefObj, InsPnt, InsScale, InsRotation)

        ' Each fill function reads its own settings. fillAtt_HoeheDiff computes both heights again
        ' instead of using these return values, so the difference is written even when the height
        ' 1 or height 2 attribute is set to "<nicht beschriften>".
        fillAtt_Hoehe1(TrAct, BlRef, AlignmentObj)
        fillAtt_Hoehe2(TrAct, BlRef, AlignmentObj)
        fillAtt_HoeheDiff(TrAct, BlRef, AlignmentObj)
        fillAtt_Stationierung(TrAct, BlRef, AlignmentObj)

        ' The EED tag is what selectByEED in doLabel searches for when erasing labels from a
        ' previous run.
        ISHAT_AcadFunctions.markObjWithEED(TrAct, BlRef, EEDAppName)

        Return isValid
    End Function

    ''' <summary>
    ''' Double.MinValue serves as the "no height" marker in all fillAtt_ and getZ_ functions.
    ''' Nothing is written when the source is the placeholder or the attribute is "&lt;nicht
    ''' beschriften&gt;", or when the lookup yields no height.
    ''' </summary>
    Private Function fillAtt_Hoehe1(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment) As Double
        Dim Hoehe1 As Double = Double.MinValue
        Dim isValid As Boolean = COMB_HeightSource1.Text.Trim.Length > 0 AndAlso COMB_HeightSource1.Text <> "keine DGMs und keine Längsschnitte gefunden"
        If isValid Then isValid = COMB_AttName_Hoehe1.Text.Trim.Length > 0 AndAlso COMB_AttName_Hoehe1.Text <> "<nicht beschriften>"
        If isValid Then
            Dim SourceName As String = COMB_HeightSource1.Text
            Dim SourceHeight As Double = Double.MinValue

            If SourceName.StartsWith("DGM:") Then
                ' Replace and Trim strip the display prefix and its space, e.g. "DGM: X" becomes
                ' "X".
                Dim DgmName As String = SourceName.Replace("DGM:", "").Trim
                SourceHeight = getZ_fromDGM(DgmName, BlRef.Position)
            ElseIf SourceName.StartsWith("LS:") Then
                Dim LsName As String = SourceName.Replace("LS:", "").Trim
                SourceHeight = getZ_fromLS(TrAct, AlignmentObj, LsName, BlRef.Position)
            End If

            If SourceHeight > Double.MinValue Then
                ' The decimal-place field sets the number of zeros after the point, e.g. "3"
                ' builds "0.000", turning 123.4567 into "123.457".
                Dim SourceHeightStr As String = Format(SourceHeight, "0." & StrDup(CInt(Val(TXT_AttHoehe1DecPlaces.Text)), "0"))
                ISHAT_setBlockAttValue(TrAct, BlRef, COMB_AttName_Hoehe1.Text, SourceHeightStr, True, My.Settings.DecSeparator)
                Hoehe1 = SourceHeight
            End If
        End If

        Return Hoehe1
    End Function
    ''' <summary>
    ''' Same flow as fillAtt_Hoehe1, using the second height source, its attribute and its
    ''' decimal-place field.
    ''' </summary>
    Private Function fillAtt_Hoehe2(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment) As Double
        Dim Hoehe2 As Double = Double.MinValue
        Dim isValid As Boolean = COMB_HeightSource2.Text.Trim.Length > 0 AndAlso COMB_HeightSource2.Text <> "keine DGMs und keine Längsschnitte gefunden"
        If isValid Then isValid = COMB_AttName_Hoehe2.Text.Trim.Length > 0 AndAlso COMB_AttName_Hoehe2.Text <> "<nicht beschriften>"
        If isValid Then
            Dim SourceName As String = COMB_HeightSource2.Text
            Dim SourceHeight As Double = Double.MinValue

            If SourceName.StartsWith("DGM:") Then
                Dim DgmName As String = SourceName.Replace("DGM:", "").Trim
                SourceHeight = getZ_fromDGM(DgmName, BlRef.Position)
            ElseIf SourceName.StartsWith("LS:") Then
                Dim LsName As String = SourceName.Replace("LS:", "").Trim
                SourceHeight = getZ_fromLS(TrAct, AlignmentObj, LsName, BlRef.Position)
            End If

            If SourceHeight > Double.MinValue Then
                Dim SourceHeightStr As String = Format(SourceHeight, "0." & StrDup(CInt(Val(TXT_AttHoehe2DecPlaces.Text)), "0"))
                ISHAT_setBlockAttValue(TrAct, BlRef, COMB_AttName_Hoehe2.Text, SourceHeightStr, True, My.Settings.DecSeparator)
                Hoehe2 = SourceHeight
            End If
        End If

        Return Hoehe2
    End Function
    ''' <summary>
    ''' Writes height 1 minus height 2. Both sources and the difference attribute must be selected,
    ''' and both lookups must return a height; if either fails, nothing is written and
    ''' Double.MinValue is returned.
    ''' </summary>
    Private Function fillAtt_HoeheDiff(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment) As Double
        Dim HoeheDiff As Double = Double.MinValue
        Dim isValid As Boolean = COMB_HeightSource1.Text.Trim.Length > 0 AndAlso COMB_HeightSource1.Text <> "keine DGMs und keine Längsschnitte gefunden"
        If isValid Then isValid = COMB_HeightSource2.Text.Trim.Length > 0 AndAlso COMB_HeightSource2.Text <> "keine DGMs und keine Längsschnitte gefunden"
        If isValid Then isValid = COMB_AttName_HoeheDiff.Text.Trim.Length > 0 AndAlso COMB_AttName_HoeheDiff.Text <> "<nicht beschriften>"
        Dim Hoehe1 As Double = Double.MinValue
        Dim Hoehe2 As Double = Double.MinValue

        If isValid Then
            Dim SourceName As String = COMB_HeightSource1.Text
            Dim SourceHeight As Double = Double.MinValue

            If SourceName.StartsWith("DGM:") Then
                Dim DgmName As String = SourceName.Replace("DGM:", "").Trim
                SourceHeight = getZ_fromDGM(DgmName, BlRef.Position)
            ElseIf SourceName.StartsWith("LS:") Then
                Dim LsName As String = SourceName.Replace("LS:", "").Trim
                SourceHeight = getZ_fromLS(TrAct, AlignmentObj, LsName, BlRef.Position)
            End If

            If SourceHeight > Double.MinValue Then
                Hoehe1 = SourceHeight
            Else
                isValid = False
            End If
        End If

        If isValid Then
            Dim SourceName As String = COMB_HeightSource2.Text
            Dim SourceHeight As Double = Double.MinValue

            If SourceName.StartsWith("DGM:") Then
                Dim DgmName As String = SourceName.Replace("DGM:", "").Trim
                SourceHeight = getZ_fromDGM(DgmName, BlRef.Position)
            ElseIf SourceName.StartsWith("LS:") Then
                Dim LsName As String = SourceName.Replace("LS:", "").Trim
                SourceHeight = getZ_fromLS(TrAct, AlignmentObj, LsName, BlRef.Position)
            End If

            If SourceHeight > Double.MinValue Then
                Hoehe2 = SourceHeight
            Else
                isValid = False
            End If
        End If

        If isValid Then
            ' Example with 2 decimal places: 105.20 - 103.70 is written as "1.50"; a negative
            ' result keeps its minus sign.
            Dim HoeheDiffStr As String = Format(Hoehe1 - Hoehe2, "0." & StrDup(CInt(Val(TXT_AttHoeheDiffDecPlaces.Text)), "0"))
            ISHAT_setBlockAttValue(TrAct, BlRef, COMB_AttName_HoeheDiff.Text, HoeheDiffStr, True, My.Settings.DecSeparator)
            HoeheDiff = Hoehe1 - Hoehe2
        End If

        Return HoeheDiff
    End Function
    ''' <summary>
    ''' Writes the station at the block's insertion point as a formatted station string; no numeric
    ''' height lookup is involved.
    ''' </summary>
    Private Function fillAtt_Stationierung(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment) As Double
        Dim STA As Double = Double.MinValue
        Dim isValid As Boolean = COMB_AttName_Stationierung.Text.Trim.Length > 0 AndAlso COMB_AttName_Stationierung.Text <> "<nicht beschriften>"
        If isValid Then
            Dim STAStr As String = getSTA_fromAlignment2(AlignmentObj, BlRef.Position)
            ISHAT_setBlockAttValue(TrAct, BlRef, COMB_AttName_Stationierung.Text, STAStr, True, My.Settings.DecSeparator)
        End If

        Return STA
    End Function
    ''' <summary>
    ''' If the first surface lookup returns Nothing, it is repeated with the second argument set to
    ''' True. A failing height lookup is reported with X/Y rounded to two decimals and leaves
    ''' Double.MinValue, so the caller writes no attribute.
    ''' </summary>
    Private Function getZ_fromDGM(ByVal DgmName As String, ByVal Pnt As Point3d) As Double
        Dim HoeheFromDgm As Double = Double.MinValue
        Dim Dgm As Autodesk.Civil.DatabaseServices.Surface = ISHCT_CivilFunctions.ISHCT_getDgm(DgmName, False, Nothing)
        If Dgm Is Nothing Then Dgm = ISHCT_CivilFunctions.ISHCT_getDgm(DgmName, True, Nothing)

        Try
            HoeheFromDgm = ISHCT_CivilFunctions.ISHCT_getDgmZ(Dgm, Pnt, True)
        Catch ex As Exception
            ISHAT_SendMessage("Keine definierte Höhe für DGM '" & DgmName & "' bei Punkt X/Y: " & Format(Pnt.X, "0.00") & "/" & Format(Pnt.Y, "0.00"), True)
        End Try

        Return HoeheFromDgm
    End Function
    ''' <summary>
    ''' Heights from a profile are read by station: the point is projected onto the alignment to get
    ''' its station, then the profile elevation at that station is taken. If ElevationAt throws, the
    ''' point is reported and Double.MinValue is returned.
    ''' </summary>
    Private Function getZ_fromLS(ByRef TrAct As Transaction, ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment, ByVal LsName As String, ByVal Pnt As Point3d) As Double
        Dim HoeheFromLS As Double = Double.MinValue
        Dim Profile As Profile = ISHCT_CivilFunctions.ISHCT_getLaengenschnitt(TrAct, AlignmentObj, LsName)
        Dim STA As Double = getSTA_fromAlignment(AlignmentObj, Pnt)

        Try
            HoeheFromLS = Profile.ElevationAt(STA)
        Catch ex As Exception
            ISHAT_SendMessage("Keine definierte Höhe für LS '" & LsName & "' bei Punkt X/Y: " & Format(Pnt.X, "0.00") & "/" & Format(Pnt.Y, "0.00"), True)
        End Try

        Return HoeheFromLS
    End Function
    ''' <summary>
    ''' StationOffset returns both station and offset; only the station is used. A failure is
    ''' written only to the debug output and yields Double.MinValue.
    ''' </summary>
    Private Function getSTA_fromAlignment(ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment, ByVal Pnt As Point3d) As Double
        Dim STA As Double = Double.MinValue

        Try
            Dim STAval As Double
            Dim Distance As Double
            AlignmentObj.StationOffset(Pnt.X, Pnt.Y, STAval, Distance)

            STA = STAval
        Catch ex As Exception
            Debug.Print("Error evalualting StationValue from Alignment" & vbCrLf & ex.Message)
        End Try

        Return STA
    End Function
    ''' <summary>
    ''' Station equations on the alignment are applied when the numeric station is converted to its
    ''' display string.
    ''' </summary>
    Private Function getSTA_fromAlignment2(ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment, ByVal Pnt As Point3d) As String
        Return AlignmentObj.GetStationStringWithEquations(getSTA_fromAlignment(AlignmentObj, Pnt))
    End Function

    ''' <summary>
    ''' Saves the erase-before-labeling option so it is restored on the next load.
    ''' </summary>
    Private Sub CHK_DeletePreviousObjects_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_DeletePreviousObjects.CheckedChanged
        My.Settings.LastSel_LabelDeleteAuto = CHK_DeletePreviousObjects.Checked
        My.Settings.Save()
    End Sub

End Class
