Imports System.Windows.Forms
Imports TORTERIO

''' <summary>ISHCT_AcQpIntPos: the grid of alignment / sample-line crossing points and its export.</summary>
Public Class QpIntPosTests

    ''' <summary>
    ''' Achse1 starts at station 1000 and bends at 100,0, which is station 1100. LS1 rises linearly
    ''' from 200 to 220 between stations 1000 and 1200. The sample lines are listed out of station
    ''' order, yet the grid must show QP1, QP2, QP3. Achse2 has a group but no profile.
    ''' </summary>
    Private Const Drawing As String =
        "ALIGNMENT handle=40 name=Achse1 start=1000 pts=0,0;100,0;100,100" & vbLf &
        "PROFILE handle=41 name=LS1 alignment=40 stations=1000;1200 elevations=200;220" & vbLf &
        "SAMPLELINEGROUP handle=42 name=QP alignment=40" & vbLf &
        "SAMPLELINE handle=44 name=QP3 group=42 station=1150" & vbLf &
        "SAMPLELINE handle=43 name=QP1 group=42 station=1025.5" & vbLf &
        "SAMPLELINE handle=45 name=QP2 group=42 station=1100" & vbLf &
        "ALIGNMENT handle=50 name=Achse2 start=0 pts=0,50;80,110" & vbLf &
        "SAMPLELINEGROUP handle=51 name=QP-A2 alignment=50" & vbLf &
        "SAMPLELINE handle=52 name=A2-1 group=51 station=50"

    ''' <summary>
    ''' Each data row is joined cell by cell with single spaces, and the grid's new-row placeholder
    ''' is skipped. CStr of an empty cell gives "", which leaves a double space in the row text.
    ''' </summary>
    Private Shared Function Rows(dlg As F_Civil_AcQpIntPnts) As String()
        Return dlg.DGV_Points.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(
            Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    ' Clicks Export and answers the save dialog that follows with the file name, as a user would.
    Private Shared Sub ExportTo(dlg As F_Civil_AcQpIntPnts, file As String)
        ' PerformClick on Export only returns once the modal save dialog closes. The dialog is
        ' therefore found and answered from timer ticks that run inside its message loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim saveDlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "AcQpIntPnts - Export")
                If saveDlg Is Nothing Then Return
                ' The timer is disposed before the dialog is filled in, so no later tick answers
                ' it a second time.
                timer.Dispose()
                ' The single editable (DropDown) combo box is taken as the file name field. Single
                ' throws if there is not exactly one.
                saveDlg.Controls.OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                CType(saveDlg.AcceptButton, Button).PerformClick()
            End Sub
        ' The timer is started before the click, because the click blocks until the save dialog is
        ' closed.
        timer.Start()
        dlg.CMD_Export.PerformClick()
    End Sub

    ' Types into a text box and leaves it, so its LostFocus refreshes the grid.
    Private Shared Sub TypeInto(box As TextBox, text As String, nextBox As Control)
        box.Focus()
        box.Text = text
        nextBox.Focus()
    End Sub

    <Fact>
    Public Sub Grid_ListsEverySampleLine_AndExportWritesTheTickedRows()
        ' Each run gets a fresh file name in the temp folder, so runs cannot collide.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Dim out = TestHost.Open(Drawing)
        Dim grid As String() = Nothing
        TestHost.WhenShown(Of F_Civil_AcQpIntPnts)(
            Sub(dlg)
                ' Coordinates get 2 decimals and heights 3, which produces values such as 25.50
                ' and 202.550 below.
                TypeInto(dlg.TXT_NumberOfDecimalplacesCoords, "2", dlg.TXT_NumberOfDecimalplacesHeight)
                TypeInto(dlg.TXT_NumberOfDecimalplacesHeight, "3", dlg.TXT_DecimalSeparator)
                TypeInto(dlg.TXT_DecimalSeparator, ".", dlg.TXT_AsciiExportFieldSep)
                ' This field is set directly, without leaving the box. The comma-separated file
                ' shows that the export reads it anyway.
                dlg.TXT_AsciiExportFieldSep.Text = ","
                grid = Rows(dlg)
                ' The grid is captured first. Unticking cell 5 of the QP2 row then keeps that row
                ' out of the export.
                dlg.DGV_Points.Rows(1).Cells(5).Value = False
                ExportTo(dlg, file)
                dlg.Close()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcQpIntPos")
        ' Worked: QP1 at 1025.5 is 25.5 along the first leg, giving 25.50,0.00, and its height is
        ' 200 + 25.5*20/200 = 202.550. QP3 at 1150 is 50 past the bend, giving 100.00,50.00 and
        ' height 215.000.
        Assert.Equal(New String() {
            "QP1 1025.50 25.50 0.00 202.550 True",
            "QP2 1100.00 100.00 0.00 210.000 True",
            "QP3 1150.00 100.00 50.00 215.000 True"}, grid)
        ' Only ticked rows are written, using the comma separator, without the tick column.
        Assert.Equal(New String() {"QP1,1025.50,25.50,0.00,202.550", "QP3,1150.00,100.00,50.00,215.000"}, IO.File.ReadAllLines(file))
        Assert.Contains("Datei exportiert (" & file & ")", out.ToString())
    End Sub

    <Fact>
    Public Sub AlignmentWithoutProfile_RowsHaveNoHeight_AndStillExport()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        TestHost.Open(Drawing)
        Dim grid As String() = Nothing, profiles As String = Nothing
        TestHost.WhenShown(Of F_Civil_AcQpIntPnts)(
            Sub(dlg)
                ' Choosing Achse2 reloads the profile combo box and the grid for that alignment.
                dlg.COMB_CivilAchsen.SelectedItem = "Achse2"
                grid = Rows(dlg)
                profiles = dlg.COMB_LaengenSchnitte.Text & " " & dlg.COMB_LaengenSchnitte.Enabled
                ExportTo(dlg, file)
                dlg.Close()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcQpIntPos")
        Assert.Equal("<keine Längenschnitte an Achse> False", profiles)
        ' Open resets the settings, so the defaults apply: 4 decimals and a comma. Station 50 on
        ' the 100-long leg from 0,50 to 80,110 gives 0,50 + 0.5*(80,60) = 40,80. The missing
        ' height leaves the double space.
        Assert.Equal(New String() {"A2-1 50,0000 40,0000 80,0000  True"}, grid)
        ' With default settings the fields are separated by ";", and the empty height still
        ' produces a trailing separator.
        Assert.Equal(New String() {"A2-1;50,0000;40,0000;80,0000;"}, IO.File.ReadAllLines(file))
    End Sub
End Class
