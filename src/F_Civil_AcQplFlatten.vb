' Lets the user choose a Civil 3D alignment, then a sample line group on it, and shows the sampled
' surfaces of that group. Control flows as a cascade: Load fills the alignment box, and each
' selection fills the next box through its SelectedIndexChanged handler. An empty result leaves a
' placeholder entry in the box and disables it. If no alignment can be listed, the form closes
' during Load.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.Land.DatabaseServices

Public Class F_Civil_AcQplFlatten

    'UI Events-------------------------------------------
    Private Sub F_Civil_AcQplFlatten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs first because the module name is read from Me.Text, independent of whether any data
        ' loads.
        Call fillStatBar()

        Dim loadingOK As Boolean = True

        If loadingOK Then
            ' A False here, from either an empty list or an exception, closes the form before the
            ' user sees it.
            If Not getAchsen() Then loadingOK = False
        End If

        If Not loadingOK Then Me.Close()

    End Sub
    Private Sub COMB_CivilAchsen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_CivilAchsen.SelectedIndexChanged
        Dim selAchse As String = Me.COMB_CivilAchsen.Text
        ' Clearing a combo box can fire this event with empty text; the trim check skips that
        ' case.
        If selAchse.Trim.Length > 0 Then
            Call getAchsQPLinGruppen(selAchse.Trim)
        End If
    End Sub
    Private Sub COMB_QpLinGruppen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_QpLinGruppen.SelectedIndexChanged
        Dim selQPgruppe As String = Me.COMB_QpLinGruppen.Text
        If selQPgruppe.Trim.Length > 0 Then
            ' The placeholder text also reaches this call, because it is non-empty.
            Call getDgmsFromQPlinGroup(COMB_CivilAchsen.Text.Trim, selQPgruppe.Trim)
        End If
    End Sub

    'Functions-------------------------------------------

    Private Function getAchsen() As Boolean
        Dim success As Boolean = False

        Try
            Dim AchsNames As Microsoft.VisualBasic.Collection = ISHCT_CivilFunctions.ISHCT_getAchsen_Names()
            If AchsNames IsNot Nothing AndAlso AchsNames.Count > 0 Then
                Me.COMB_CivilAchsen.Items.Clear()
                ' Each collection item is cast to String; a non-string item would throw and land
                ' in the Catch.
                For Each ac As String In AchsNames
                    Me.COMB_CivilAchsen.Items.Add(ac)
                Next
                ' Setting the index raises SelectedIndexChanged, which loads the groups of the
                ' first alignment, and that selection in turn loads its surfaces.
                Me.COMB_CivilAchsen.SelectedIndex = 0
                success = True
            Else
                Call ISHAT_AcadFunctions.ISHAT_SendMessage("keine Achsen in der aktuellen Zeichnung gefunden", True)
            End If
        Catch ex As Exception
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsen'" & vbCrLf & ex.Message, True)
        End Try

        Return success
    End Function
    Private Function getAchsQPLinGruppen(ByVal AchsName As String) As Boolean
        Dim success As Boolean = False

        ' Cleared before the Try, so a failed lookup never leaves the previous alignment's groups
        ' listed.
        Me.COMB_QpLinGruppen.Items.Clear()
        Try
            Dim QPLinGrpNames As Microsoft.VisualBasic.Collection = ISHCT_CivilFunctions.ISHCT_getQpLinGruppen_Names(AchsName)
            If QPLinGrpNames IsNot Nothing AndAlso QPLinGrpNames.Count > 0 Then
                For Each qpl As String In QPLinGrpNames
                    Me.COMB_QpLinGruppen.Items.Add(qpl)
                Next
            End If

            ' For example, an alignment with zero groups gets one placeholder entry, which is
            ' selected. That fires the DGM lookup, which finds no group, so both lists end up
            ' disabled.
            If Me.COMB_QpLinGruppen.Items.Count > 0 Then
                Me.COMB_QpLinGruppen.SelectedIndex = 0
                success = True
            Else
                Me.COMB_QpLinGruppen.Items.Add("<keine QP-Liniengruppen an Achse>")
                Me.COMB_QpLinGruppen.SelectedIndex = 0
                success = False
            End If

        Catch ex As Exception
            success = False
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQpLabelCreate.getAchsQPLinGruppen'" & vbCrLf & ex.Message, True)
        End Try
        ' Disabled both for the placeholder and after an exception.
        Me.COMB_QpLinGruppen.Enabled = success

        Return success
    End Function
    Private Function getDgmsFromQPlinGroup(ByVal AchsName As String, ByVal QPLinGrpName As String) As Boolean
        Dim success As Boolean = False

        ' Cleared outside the Try, as the group list is, so DGMs of the previous group never remain.
        Me.LST_Dgms.Items.Clear()
        Dim TrAct As Transaction = Nothing
        Try
            ' Objects are only read, so the transaction is disposed in Finally without a commit.
            TrAct = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc.TransactionManager.StartTransaction()
            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_CivilFunctions.ISHCT_getAchse(ISHCT_CivilFunctions.ISHCT_getCivilDoc(), TrAct, AchsName)
            ' The placeholder of an axis without groups names no group, so no DGM is listed for it.
            Dim QpLinGruppe As Autodesk.Civil.DatabaseServices.SampleLineGroup = ISHCT_CivilFunctions.ISHCT_getQpLinGruppe(TrAct, AchsObj, QPLinGrpName)
            If QpLinGruppe IsNot Nothing Then
                For Each Source As Autodesk.Civil.DatabaseServices.SectionSource In QpLinGruppe.GetSectionSources()
                    ' TryCast yields Nothing for sources that are not surfaces, so those are
                    ' skipped rather than throwing.
                    Dim Dgm As Autodesk.Civil.DatabaseServices.Surface = TryCast(TrAct.GetObject(Source.SourceId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                    ' Unsampled surfaces of the group are left out of the list.
                    If Source.IsSampled AndAlso Dgm IsNot Nothing Then Me.LST_Dgms.Items.Add(Dgm.Name)
                Next
            End If
            ' True only if at least one surface name was added.
            success = Me.LST_Dgms.Items.Count > 0
            If Not success Then Me.LST_Dgms.Items.Add("<keine DGMs in QP-Liniengruppe>")

        Catch ex As Exception
            success = False
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler in Funktion 'F_Civil_AcQplFlatten.getDgmsFromQPlinGroup'" & vbCrLf & ex.Message, True)
        Finally
            If TrAct IsNot Nothing Then TrAct.Dispose()
        End Try
        ' As with the group list, the placeholder stays visible but disabled.
        Me.LST_Dgms.Enabled = success

        Return success
    End Function


    'Statusbar-------------------------------------------
    Private Sub fillStatBar()
        StatBar_ProductName.Text = My.Application.Info.ProductName
        StatBar_ModuleName.Text = Me.Text
        StatBar_Copyright.Text = My.Application.Info.Copyright
        StatBar_ProductVersion.Text = "Vers.: " & My.Application.Info.Version.ToString(3)
    End Sub

End Class
