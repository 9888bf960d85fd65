Imports System.Text.RegularExpressions
Imports TORTERIO

''' <summary>ISHCT_AcPkLabelCreate (labels at corridor code points) and ISHCT_test (corridor points as COGO points).</summary>
Public Class PkLabelTests

    Private Shared ReadOnly Property Settings As TORTERIO.My.MySettings
        Get
            ' Tests read and write the shared default settings object directly, so values set in
            ' one test persist into the next unless reset.
            Return TORTERIO.My.MySettings.Default
        End Get
    End Property

    ' Alignment A1 along +X (left is +Y), profile rising 0.1 per metre from 100; corridor K1 on them,
    ' one region 0..40 every 20 m with code A 3 m left (+0.5) and code B 4 m right (-0.25).
    ' Group G1 has QP1 inside the region, G2 only QP2 outside it. Insert 60 is an earlier label.
    Private Const Drawing As String =
        "ALIGNMENT handle=20 name=A1 start=0 pts=0,0;100,0" & vbLf &
        "PROFILE handle=21 name=P1 alignment=20 stations=0;100 elevations=100;110" & vbLf &
        "SAMPLELINEGROUP handle=22 name=G1 alignment=20" & vbLf &
        "SAMPLELINE handle=23 name=QP1 group=22 station=15" & vbLf &
        "SAMPLELINEGROUP handle=24 name=G2 alignment=20" & vbLf &
        "SAMPLELINE handle=25 name=QP2 group=24 station=55" & vbLf &
        "CORRIDOR handle=30 name=K1 b0alignment=20 b0profile=21 b0r0start=0 b0r0end=40 b0r0interval=20 b0r0codes=A;B b0r0offsets=-3;4 b0r0elevations=0.5;-0.25" & vbLf &
        "BLOCK handle=40 name=LBL base=0,0,0" & vbLf &
        "ATTDEF handle=41 block=LBL pos=0,0,0 text=? height=0.5 tag=H" & vbLf &
        "ATTDEF handle=42 block=LBL pos=0,1,0 text=? height=0.5 tag=STA" & vbLf &
        "ATTDEF handle=43 block=LBL pos=0,2,0 text=? height=0.5 tag=D" & vbLf &
        "ATTDEF handle=44 block=LBL pos=0,3,0 text=? height=0.5 tag=LR" & vbLf &
        "ATTDEF handle=45 block=LBL pos=0,4,0 text=? height=0.5 tag=QP" & vbLf &
        "ATTDEF handle=46 block=LBL pos=0,5,0 text=? height=0.5 tag=CODE" & vbLf &
        "REGAPP handle=50 name=ISHCT_AcPkLabelCreate_A1" & vbLf &
        "INSERT handle=60 block=LBL pos=7,7,0 xdata=""ISHCT_AcPkLabelCreate_A1|1000:x"""

    ' Fills the dialog as a user does: group, codes A and B, every attribute, the options; then Start.
    Private Shared Sub FillAndStart(group As String, atIntervals As Boolean, atSections As Boolean)
        ' The handler is registered before the command runs and fills the dialog once it is shown.
        ' K1, the drawing's only corridor, must already be chosen.
        TestHost.WhenShown(Of F_Civil_AcPkLabelCreate)(
            Sub(dlg)
                dlg.COMB_QpLinGruppen.SelectedItem = group
                Assert.Equal("K1", dlg.COMB_CivilCorridors.Text)
                ' Checking every listed code labels both A and B.
                For i = 0 To dlg.CHKLST_LabelCodes.Items.Count - 1
                    dlg.CHKLST_LabelCodes.SetItemChecked(i, True)
                Next
                dlg.COMB_BlockNames.SelectedItem = "LBL"
                dlg.COMB_AttName_Hoehe.SelectedItem = "H"
                dlg.COMB_AttName_Stationierung.SelectedItem = "STA"
                dlg.COMB_AttName_DistToAlignment.SelectedItem = "D"
                dlg.COMB_AttName_SideToAlignment.SelectedItem = "LR"
                dlg.COMB_AttName_QPLineID.SelectedItem = "QP"
                dlg.COMB_AttName_PKCode.SelectedItem = "CODE"
                dlg.CHK_LabelOnInterval.Checked = atIntervals
                dlg.CHK_LabelOnSections.Checked = atSections
                ' Deleting previous objects removes earlier labels tagged for alignment A1, such
                ' as insert 60.
                dlg.CHK_DeletePreviousObjects.Checked = True
                dlg.CMD_Start.PerformClick()
            End Sub)
    End Sub

    ' The new labels in the order they were made: insert position and "TAG=text" of its attributes in tag order.
    Private Shared Function Labels(dwg As String) As String()
        ' Only inserts carrying the label XData of alignment A1 are kept, minus the earlier insert
        ' 60, in their saved order.
        Return DrawingText.LinesOf(dwg, "INSERT").Where(Function(l) l.Contains(" xdata=ISHCT_AcPkLabelCreate_A1|1000:") AndAlso Not l.Contains(" handle=60 ")).Select(
            Function(l)
                Dim h = Regex.Match(l, " handle=(\w+) ").Groups(1).Value
                ' Attributes are found by their owner handle and sorted by ordinal tag (CODE, D,
                ' H, LR, QP, STA). Quotes are trimmed so that empty text shows as "QP=".
                Dim atts = DrawingText.LinesOf(dwg, "ATTRIB").Where(Function(a) a.Contains(" owner=" & h & " ")).
                    Select(Function(a) Regex.Match(a, " tag=(\w+)").Groups(1).Value & "=" & Regex.Match(a, " text=(\S+) ").Groups(1).Value.Trim(""""c)).OrderBy(Function(s) s, StringComparer.Ordinal)
                Return Regex.Match(l, " pos=(\S+) ").Groups(1).Value & " " & String.Join(" ", atts)
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub AtIntervals_LabelsEveryCorridorStationForBothCodes()
        Dim out = TestHost.Open(Drawing)
        FillAndStart("G1", True, False)
        HostStandIn.Host.RunCommand("ISHCT_AcPkLabelCreate")
        Assert.Contains("Erstellung der Labels abgeschlossen", out.ToString())
        Dim dwg = TestHost.Saved()
        ' Height is profile plus code offset: at station 20, 100 + 2 = 102, so A gives 102.5 and B
        ' 101.75. A lies 3 to the left at y = +3 with D = -3,00; B lies 4 to the right at y = -4
        ' with D = 4,00. Labels come grouped by code.
        Assert.Equal(New String() {
            "0,3,100.5 CODE=A D=-3,00 H=100,50 LR=L QP= STA=0+000,00",
            "20,3,102.5 CODE=A D=-3,00 H=102,50 LR=L QP= STA=0+020,00",
            "40,3,104.5 CODE=A D=-3,00 H=104,50 LR=L QP= STA=0+040,00",
            "0,-4,99.75 CODE=B D=4,00 H=99,75 LR=R QP= STA=0+000,00",
            "20,-4,101.75 CODE=B D=4,00 H=101,75 LR=R QP= STA=0+020,00",
            "40,-4,103.75 CODE=B D=4,00 H=103,75 LR=R QP= STA=0+040,00"}, Labels(dwg))
        ' The earlier label is erased because deleting previous objects was checked.
        Assert.Contains("ERASED handle=60", dwg)
    End Sub

    <Fact>
    Public Sub AtSections_AddsTheSampleLineStationToTheCorridorAndLabelsOnlyThere()
        Dim out = TestHost.Open(Drawing)
        ' The cross-section dialog's options are set to known values, and the asserts below show
        ' that this command does not change them.
        Settings.AnRegelmaessigenAbstaenden_CHK = True
        Settings.AnSchnittpunktenMitBruchkanten_CHK = False
        FillAndStart("G1", False, True)
        HostStandIn.Host.RunCommand("ISHCT_AcPkLabelCreate")
        Assert.Contains("Erstellung der Labels abgeschlossen", out.ToString())
        Dim dwg = TestHost.Saved()
        Assert.Equal(New String() {
            "15,3,102 CODE=A D=-3,00 H=102,00 LR=L QP=QP1 STA=0+015,00",
            "15,-4,101.25 CODE=B D=4,00 H=101,25 LR=R QP=QP1 STA=0+015,00"}, Labels(dwg))
        ' QP1 at station 15 is added to region 0 as a station with its name. Heights: 101.5 + 0.5
        ' = 102 and 101.5 - 0.25 = 101.25.
        Assert.Contains(" b0r0stations=15 b0r0descs=QP1", DrawingText.LineOf(dwg, "30"))
        ' The dialog keeps its options under its own settings, not under the cross-section dialog's.
        Assert.False(Settings.LastSel_LabelOnCorrdorInterval)
        Assert.True(Settings.LastSel_LabelOnCorridorAtSection)
        Assert.True(Settings.AnRegelmaessigenAbstaenden_CHK)
        Assert.False(Settings.AnSchnittpunktenMitBruchkanten_CHK)
    End Sub

    <Fact>
    Public Sub AtSections_WithoutSampleLineInARegion_ChangesNothing()
        Dim out = TestHost.Open(Drawing)
        FillAndStart("G2", False, True)
        HostStandIn.Host.RunCommand("ISHCT_AcPkLabelCreate")
        ' QP2 at station 55 lies outside the region 0..40, so no station is added and the run
        ' reports an error.
        Assert.Contains("Fehler bei Erstellung der Labels aufgetreten", out.ToString())
        Dim dwg = TestHost.Saved()
        Assert.Empty(Labels(dwg))
        ' Although deleting previous objects was checked, insert 60 survives the failed run.
        Assert.NotNull(DrawingText.LineOf(dwg, "60"))
        Assert.DoesNotContain("b0r0stations", DrawingText.LineOf(dwg, "30"))
    End Sub

    <Fact>
    Public Sub Test_ExportsTheCorridorPointsAsCogoPointsInPointGroupPG1()
        ' The input "30" picks the corridor.
        TestHost.Open(Drawing, "30")
        HostStandIn.Host.RunCommand("ISHCT_test")
        Dim dwg = TestHost.Saved()
        Dim pts = DrawingText.LinesOf(dwg, "COGOPOINT")
        ' Points come station by station, A before B at each, unlike the labels, which are grouped
        ' by code.
        Assert.Equal(New String() {"pos=0,3,100.5 desc=A", "pos=0,-4,99.75 desc=B", "pos=20,3,102.5 desc=A", "pos=20,-4,101.75 desc=B", "pos=40,3,104.5 desc=A", "pos=40,-4,103.75 desc=B"},
                     pts.Select(Function(l) Regex.Match(l, "pos=.*").Value).ToArray())
        Dim ids = pts.Select(Function(l) Regex.Match(l, " handle=(\w+) ").Groups(1).Value)
        ' Point group PG1 lists the new points' handles in the order the points were made.
        Assert.EndsWith(" name=PG1 points=" & String.Join(";", ids), DrawingText.LinesOf(dwg, "POINTGROUP").Single())
    End Sub
End Class
