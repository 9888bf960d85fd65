' Finds the 2D crossing points between two user-selected sets of curves, raises each point to the
' elevation of a chosen surface plus an offset, and places either a block reference or a Civil
' point there on a chosen layer. The Load handler fills the combo boxes with surface, layer and
' block names and restores earlier choices from shared fields, which the change handlers keep
' current so that settings survive closing and reopening the form. CMD_Start_Click checks the
' inputs, prompts for both selections, gathers distinct crossing points, then opens one document
' lock and one transaction on the first point and commits once after the loop. A failure on a
' single point is counted and the loop goes on.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Imports AeccDbMgd = Autodesk.Civil.DatabaseServices


Public Class F_Civil_IntPntCreate
    ''' <summary>
    ''' Shared fields keep the last choices across form instances for the process lifetime; each is
    ''' written by a change handler or by CMD_Start_Click and read back in Load.
    ''' </summary>
    Private Shared pLastObjectType As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastDgmName As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastLayerName As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastBlockName As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastBlockAttName As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastPointDescription As String = "" 'instanzunabhängig sollen die Einstellungen bleiben
    Private Shared pLastDeltaZ As Double = 0 'instanzunabhängig sollen die Einstellungen bleiben


    ''' <summary>
    ''' Load runs in stages gated by bolContinue: surfaces must exist and layer names must be
    ''' readable, while an empty block list does not stop it; a failed gate disables Start and
    ''' colors it red.
    ''' </summary>
    Private Sub F_Civil_IntPntCreate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call fillStatBar()
        ' The decimal comma is replaced so the text matches the KeyPress filter and what Val
        ' parses, e.g. 0.5 shown as "0,5" under a German culture becomes "0.5".
        Me.TXT_DeltaHeight.Text = pLastDeltaZ.ToString.Replace(",", ".")
        Me.TXT_CivilPointDescription.Text = pLastPointDescription

        Dim bolContinue As Boolean = True

        If bolContinue = True Then
            bolContinue = False

            Dim lstDgmNames As List(Of String) = ISHCT_CivilFunctions.ISHCT_getDgmNames(False)

            If lstDgmNames IsNot Nothing AndAlso lstDgmNames.Count > 0 Then
                Me.COMB_DgmNames.Items.AddRange(lstDgmNames.ToArray)
                ' The stored surface is selected only if it still exists in this drawing,
                ' otherwise the first entry.
                If pLastDgmName <> "" AndAlso lstDgmNames.Contains(pLastDgmName) Then
                    Me.COMB_DgmNames.SelectedIndex = lstDgmNames.IndexOf(pLastDgmName)
                Else
                    Me.COMB_DgmNames.SelectedIndex = 0
                End If
                bolContinue = True
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Keine DGMs in aktueller Zeichnung erkannt, Abbruch", True)
            End If
        End If

        If bolContinue = True Then
            bolContinue = False

            Dim lstLayerNames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getLayerNames
            If lstLayerNames IsNot Nothing Then
                Me.COMB_DestLayerNames.Items.AddRange(lstLayerNames.ToArray)
                If pLastDgmName <> "" AndAlso lstLayerNames.Contains(pLastLayerName) Then
                    Me.COMB_DestLayerNames.SelectedIndex = lstLayerNames.IndexOf(pLastLayerName)
                Else
                    Me.COMB_DestLayerNames.SelectedIndex = 0
                End If
                bolContinue = True
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Layernamen auswertbar, Abbruch", True)
            End If

        End If
        If bolContinue = True Then
            bolContinue = False
            'Blocknamen ermitteln

            Dim lstBlocknames As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockNames(True)
            ' An empty block list still lets the form continue, so Civil point output stays usable
            ' without blocks.
            If lstBlocknames IsNot Nothing AndAlso lstBlocknames.Count > 0 Then
                Me.COMB_DestBlockNames.Items.AddRange(lstBlocknames.ToArray)
                If pLastBlockName <> "" AndAlso lstBlocknames.Contains(pLastBlockName) Then
                    Me.COMB_DestBlockNames.SelectedIndex = lstBlocknames.IndexOf(pLastBlockName)
                Else
                    Me.COMB_DestBlockNames.SelectedIndex = 0
                End If
                bolContinue = True
            Else
                bolContinue = True
            End If

        End If

        If bolContinue = True Then
            ' After uppercasing, the pattern matches any text containing BL, one character, then
            ' CK (e.g. "BLOCK"); index 0 is block output, otherwise index 1, which is also chosen
            ' on the first opening when the stored type is empty. Setting the index raises the
            ' change handler that enables the matching panel.
            If pLastObjectType.ToUpper Like "*BL?CK*" Then
                Me.COMB_DestObjectType.SelectedIndex = 0
            Else
                Me.COMB_DestObjectType.SelectedIndex = 1
            End If
        End If

        If bolContinue <> True Then
            Me.CMD_Start.ForeColor = Color.Red
            Me.CMD_Start.Enabled = False
        End If

    End Sub


    Private Sub fillStatBar()
        Me.StatBar_ProductName.Text = My.Application.Info.ProductName
        Me.StatBar_ModuleName.Text = Me.Text
        Me.StatBar_Copyright.Text = My.Application.Info.Copyright
        Me.StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub

    ''' <summary>
    ''' Enables only the panel of the chosen output kind and remembers the choice; text matching
    ''' neither pattern leaves both panels as they were.
    ''' </summary>
    Private Sub COMB_DestObjectType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_DestObjectType.SelectedIndexChanged
        If Me.COMB_DestObjectType.Text.ToUpper Like "*BL?CK*" Then
            Me.PAN_DestOutput_AsBlock.Enabled = True
            Me.PAN_DestOutput_AsCivilPnt.Enabled = False
        ElseIf Me.COMB_DestObjectType.Text.ToUpper Like "*CIVIL*PUNKT*" Then
            Me.PAN_DestOutput_AsBlock.Enabled = False
            Me.PAN_DestOutput_AsCivilPnt.Enabled = True
        End If

        pLastObjectType = Me.COMB_DestObjectType.Text

    End Sub


    ''' <summary>
    ''' Validates inputs, collects crossing points, then creates one object per point; every early
    ''' stop is signalled only through bolContinue, so later stages run only if all earlier ones
    ''' passed.
    ''' </summary>
    Private Sub CMD_Start_Click(sender As Object, e As EventArgs) Handles CMD_Start.Click
        Dim bolContinue As Boolean = True
        Dim doc As Document = Acad.DocumentManager.MdiActiveDocument
        Dim docLock As DocumentLock = Nothing
        Dim oTrans As Transaction = Nothing
        Dim oMS As BlockTableRecord = Nothing
        Dim destLayer As LayerTableRecord = Nothing
        Dim destBlockDef As BlockTableRecord = Nothing

        Dim oObjIDs_Dir1 As ObjectIdCollection = Nothing
        Dim oObjIDs_Dir2 As ObjectIdCollection = Nothing

        Dim oIntPnts As New Point3dCollection

        Try
            If bolContinue = True Then
                If Me.COMB_DgmNames.Text.Trim.Length = 0 Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine DGM-Name angegeben, Abbruch", True)
                    bolContinue = False
                ElseIf Me.COMB_DestLayerNames.Text.Trim.Length = 0 Then
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Layername angegeben, Abbruch", True)
                    bolContinue = False
                End If
            End If


            If bolContinue = True Then
                If Me.COMB_DestObjectType.Text.ToUpper Like "*BL?CK*" Then
                    If Me.COMB_DestBlockNames.Text.Trim.Length = 0 Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Blockname angegeben, Abbruch", True)
                        bolContinue = False
                    End If
                ElseIf Me.COMB_DestObjectType.Text.ToUpper Like "*CIVIL*" Then
                End If
            End If

            If bolContinue = True Then
                ' The two prompts run one after the other; cancelling or selecting nothing in
                ' either ends the command before any drawing change.
                Dim oSelSet_Dir1 As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectCurves(doc.Editor, "*", True, "Linienzüge in erster Richtung wählen: ", False)
                If oSelSet_Dir1 IsNot Nothing AndAlso oSelSet_Dir1.Count > 0 Then
                    oObjIDs_Dir1 = New ObjectIdCollection(oSelSet_Dir1.GetObjectIds)
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine (gültigen) Elemente selektiert, Abbruch", True)
                    bolContinue = False
                End If
            End If

            If bolContinue = True Then
                Dim oSelSet_Dir2 As SelectionSet = ISHAT_AcadFunctions.ISHAT_selectCurves(doc.Editor, "*", True, "Linienzüge in zweiter Richtung (kreuzend zu vorher) wählen: ", False)
                If oSelSet_Dir2 IsNot Nothing AndAlso oSelSet_Dir2.Count > 0 Then
                    oObjIDs_Dir2 = New ObjectIdCollection(oSelSet_Dir2.GetObjectIds)
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Keine (gültigen) Elemente selektiert, Abbruch", True)
                    bolContinue = False
                End If
            End If

            If bolContinue Then
                'Schnittpunkte ermitteln erster Richtung mit zweiter Richtung
                For ii As Integer = 0 To oObjIDs_Dir1.Count - 1
                    For jj As Integer = 0 To oObjIDs_Dir2.Count - 1
                        Dim tmpIntPnts As Point3dCollection = ISHAT_AcadFunctions.ISHAT_getIntersectionPnts2D(oObjIDs_Dir1(ii), oObjIDs_Dir2(jj))

                        If tmpIntPnts IsNot Nothing Then
                            For Each tmpIntPnt As Point3d In tmpIntPnts
                                ' Points already collected, as judged by Point3d equality, are
                                ' skipped so a location found by several curve pairs yields one
                                ' object.
                                If oIntPnts.Contains(tmpIntPnt) = False Then
                                    oIntPnts.Add(tmpIntPnt)
                                End If
                            Next
                        End If
                    Next
                Next

                ' No crossings ends the command without a message and without locking the
                ' document.
                If oIntPnts.Count = 0 Then
                    bolContinue = False
                End If
            End If

            If bolContinue = True Then
                Dim oDgm As AeccDbMgd.Surface = ISHCT_CivilFunctions.ISHCT_getDgm(Me.COMB_DgmNames.Text, False, Nothing)
                Dim iCreatedObj As Integer = 0
                Dim iFailedObj As Integer = 0

                ' Val reads the leading number, so "1.5" gives 1.5 and non-numeric text gives 0;
                ' the value is kept for the next opening.
                pLastDeltaZ = Val(Me.TXT_DeltaHeight.Text.Replace(",", "."))

                Try
                    For Each oPnt As Point3d In oIntPnts
                        Try
                            ' Lock, transaction, model space and layer are obtained once on the
                            ' first pass and reused for all points, so everything is written in
                            ' one transaction.
                            If docLock Is Nothing Then docLock = doc.LockDocument
                            If oTrans Is Nothing Then oTrans = doc.TransactionManager.StartTransaction()

                            If oMS Is Nothing Then oMS = ISHAT_AcadFunctions.ISHAT_getModelSpace(doc.Database, oTrans, OpenMode.ForWrite)
                            If destLayer Is Nothing Then destLayer = ISHAT_AcadFunctions.ISHAT_createLayer(oTrans, doc.Database, Me.COMB_DestLayerNames.Text, OpenMode.ForRead, 7, -1, 0, "", True, True, 0)

                            ' The intersection's own Z is discarded; e.g. a surface elevation of
                            ' 102.35 with an offset of 0.5 gives Z = 102.85.
                            Dim dblDgmZ As Double = ISHCT_CivilFunctions.ISHCT_getDgmZ(oDgm, oPnt, True) + pLastDeltaZ
                            Dim new3dPnt As New Point3d(oPnt.X, oPnt.Y, dblDgmZ)

                            If Me.COMB_DestObjectType.Text.ToUpper Like "*BL?CK*" Then
                                If destBlockDef Is Nothing Then
                                    ' The block definition is looked up once and reused for every
                                    ' insertion.
                                    destBlockDef = ISHAT_AcadFunctions.ISHAT_getBlockDef(oTrans, doc.Database, Me.COMB_DestBlockNames.Text)
                                End If

                                Dim oBlkRef As BlockReference = ISHAT_AcadFunctions.ISHAT_insertBlockRef(oTrans, oMS, destBlockDef, new3dPnt, New Scale3d(1, 1, 1), 0)

                                ' The reference must be open for write before its layer is
                                ' changed.
                                If oBlkRef.IsWriteEnabled = False Then oBlkRef.UpgradeOpen()
                                oBlkRef.LayerId = destLayer.ObjectId
                                ' The placeholder item starting with "---" means no attribute is
                                ' filled.
                                If Me.COMB_AttName_Hoehe.Text.Trim.Length > 0 AndAlso Me.COMB_AttName_Hoehe.Text.StartsWith("---") = False Then
                                    ' The format string gets one "0" per requested decimal place,
                                    ' so 2 places gives "0.00" and 102.854 is written as "102.85".
                                    ISHAT_AcadFunctions.ISHAT_setBlockAttValue(oTrans, oBlkRef, Me.COMB_AttName_Hoehe.Text, Format(dblDgmZ, "0." & StrDup(CInt(Val(Me.TXT_AttFill_DecPlaces.Text)), "0")), True, My.Settings.DecSeparator)
                                End If

                            ElseIf Me.COMB_DestObjectType.Text.ToUpper Like "*CIVIL*PUNKT*" Then
                                ISHCT_CivilFunctions.ISHCT_createPoint(oTrans, new3dPnt, Me.TXT_CivilPointDescription.Text, destLayer.ObjectId)
                            End If
                            iCreatedObj += 1
                        Catch ex As Exception
                            ' A failing point is only counted; objects already added stay in the
                            ' transaction and are still committed.
                            iFailedObj += 1
                        End Try
                    Next

                    ' The single commit stores all created objects at once; an exception before
                    ' this line leaves the transaction uncommitted.
                    oTrans.Commit()

                Catch ex As Exception
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler aufgetreten:" & vbCrLf & ex.Message, True)
                    bolContinue = False

                Finally
                    ' Disposing a transaction that was not committed aborts it, so after an outer
                    ' failure no objects from this run remain.
                    If oTrans IsNot Nothing Then
                        oTrans.Dispose()
                        oTrans = Nothing
                    End If

                    If docLock IsNot Nothing Then
                        docLock.Dispose()
                        docLock = Nothing
                    End If

                    ' The created/failed counts are reported in every case, including after an
                    ' outer failure.
                    ISHAT_AcadFunctions.ISHAT_SendMessage("Punkte erzeugt: " & iCreatedObj.ToString & " / fehlgeschlagen: " & iFailedObj.ToString, True)
                End Try

            End If

        Catch ex As Exception
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler aufgetreten:" & vbCrLf & ex.Message, True)
        Finally
            ' The collected points are released whether the command finished or stopped early.
            If oIntPnts IsNot Nothing Then
                oIntPnts.Dispose()
                oIntPnts = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Pumping messages before and after the refresh lets new status text repaint while long work
    ''' keeps the UI thread busy.
    ''' </summary>
    Private Sub StatBar_Activity_TextChanged(sender As Object, e As EventArgs) Handles StatBar_Activity.TextChanged
        System.Windows.Forms.Application.DoEvents()
        Me.StatBar.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub TXT_AttFill_DecPlaces_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_AttFill_DecPlaces.KeyPress
        ' Only digits and backspace (Chr(8)) are accepted as keystrokes for the decimal places.
        If ("0123456789" & Chr(8)) _
            .Contains(e.KeyChar) = False Then e.Handled = True
    End Sub

    Private Sub TXT_AttFill_Double_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TXT_DeltaHeight.KeyPress
        ' Digits, point, minus and backspace pass this first filter; the checks below can still
        ' reject a key.
        If ("0123456789.-" & Chr(8)) _
            .Contains(e.KeyChar) = False Then e.Handled = True

        ' Dezimaltrennzeichen darf sich nicht wiederholen
        Dim tmpTextbox As TextBox = sender
        ' A minus is accepted only with the caret at position 0 and only if the text has none yet.
        Dim tmpText As String = tmpTextbox.Text

        ' A second decimal point is rejected, so "1.5" cannot become "1.5.".
        If e.KeyChar = _
            "." AndAlso _
            tmpText.Contains(".") Then e.Handled = True

        ' Minus-Zeichen kann nur am Beginn eingetragen werden
        If _
            e.KeyChar = "-" AndAlso _
            (tmpTextbox.SelectionStart <> 0 OrElse tmpText.Contains("-")) Then e.Handled = True


    End Sub


    ''' <summary>
    ''' Rebuilds the attribute list for the chosen block with a placeholder at index 0, which shifts
    ''' list positions by one: with attributes [HOEHE, NR] and "NR" remembered, list index 1 becomes
    ''' combo index 2.
    ''' </summary>
    Private Sub COMB_DestBlockNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_DestBlockNames.SelectedIndexChanged
        Me.COMB_AttName_Hoehe.Items.Clear()
        Me.COMB_AttName_Hoehe.Items.Add("--- nicht auswerten ---")

        Dim tmpAttArray As List(Of String) = ISHAT_AcadFunctions.ISHAT_getBlockDefAttributes(Me.COMB_DestBlockNames.Text)
        Me.COMB_AttName_Hoehe.Items.AddRange(tmpAttArray.ToArray)

        If pLastBlockAttName <> "" AndAlso tmpAttArray.Contains(pLastBlockAttName) Then
            Me.COMB_AttName_Hoehe.SelectedIndex = tmpAttArray.IndexOf(pLastBlockAttName) + 1
        Else
            Me.COMB_AttName_Hoehe.SelectedIndex = 0
        End If

        pLastBlockName = COMB_DestBlockNames.Text
    End Sub


    ''' <summary>
    ''' The surface, layer, attribute and description handlers below only store the current value in
    ''' the shared fields read by Load.
    ''' </summary>
    Private Sub COMB_DgmNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_DgmNames.SelectedIndexChanged
        pLastDgmName = Me.COMB_DgmNames.Text
    End Sub

    Private Sub COMB_DestLayerNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_DestLayerNames.SelectedIndexChanged
        pLastLayerName = Me.COMB_DestLayerNames.Text
    End Sub

    Private Sub COMB_AttName_Hoehe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_AttName_Hoehe.SelectedIndexChanged
        pLastBlockAttName = Me.COMB_AttName_Hoehe.Text
    End Sub

    Private Sub TXT_CivilPointDescription_TextChanged(sender As Object, e As EventArgs) Handles TXT_CivilPointDescription.TextChanged
        pLastPointDescription = Me.TXT_CivilPointDescription.Text
    End Sub
End Class
