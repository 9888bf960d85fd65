Imports TORTERIO
Imports System.Text.RegularExpressions

''' <summary>ISHCT_AcLabelCreate, run from the host and driven through its dialog as a user would.</summary>
Public Class AcLabelCreateTests

    ' Alignment A1 from station 100: (0,0) → (60,0) → (60,40). Profile LS1: 99 at 100, 104 at 200.
    ' Surface Gelaende: the plane z = 100 + 0.1x + 0.05y. Label block HLABEL.
    Private Const Surface As String = "TINSURFACE handle=22 name=Gelaende pts=-10,-10,98.5;80,-10,107.5;80,60,111;-10,60,102"
    ''' <summary>
    ''' Each line holds one object: a keyword followed by key=value fields. The ATTDEFs default to
    ''' ?, and a label keeps that wherever the command writes no value.
    ''' </summary>
    Private Const Drawing As String =
        "ALIGNMENT handle=20 name=A1 start=100 pts=0,0;60,0;60,40" & vbLf &
        "PROFILE handle=21 name=LS1 alignment=20 stations=100;200 elevations=99;104" & vbLf &
        Surface & vbLf &
        "BLOCK handle=30 name=HLABEL base=0,0,0" & vbLf &
        "ATTDEF handle=31 block=HLABEL pos=1,0,0 text=? height=0.5 tag=H1" & vbLf &
        "ATTDEF handle=32 block=HLABEL pos=1,1,0 text=? height=0.5 tag=H2" & vbLf &
        "ATTDEF handle=33 block=HLABEL pos=1,2,0 text=? height=0.5 tag=DH" & vbLf &
        "ATTDEF handle=34 block=HLABEL pos=1,3,0 text=? height=0.5 tag=STA"

    ' Picks the alignment, DGM as height 1, profile as height 2, the block and its four attributes.
    Private Shared Sub ChooseSources(dlg As F_Civil_AcLabelCreate)
        ' Items are picked by their shown text, which is DGM: or LS: plus the object's name. Each
        ' attribute combo gets one of HLABEL's four tags.
        dlg.COMB_CivilAchsen.SelectedItem = "A1"
        dlg.COMB_HeightSource1.SelectedItem = "DGM: Gelaende"
        dlg.COMB_HeightSource2.SelectedItem = "LS: LS1"
        dlg.COMB_BlockNames.SelectedItem = "HLABEL"
        dlg.COMB_AttName_Hoehe1.SelectedItem = "H1"
        dlg.COMB_AttName_Hoehe2.SelectedItem = "H2"
        dlg.COMB_AttName_HoeheDiff.SelectedItem = "DH"
        dlg.COMB_AttName_Stationierung.SelectedItem = "STA"
    End Sub

    ' "pos rot | H1 H2 DH STA" of every label in the written-back drawing.
    Private Shared Function Labels(dwg As String) As String()
        ' Pairs each INSERT with the ATTRIBs whose owner equals its handle. Val reads the rotation
        ' with a decimal point whatever the culture, and rounding to four places makes −π/2 read
        ' −1.5708.
        Dim attribs = DrawingText.LinesOf(dwg, "ATTRIB")
        Return DrawingText.LinesOf(dwg, "INSERT").Select(
            Function(ins)
                Dim handle = Field(ins, "handle")
                Dim texts = attribs.Where(Function(a) Field(a, "owner") = handle).Select(Function(a) Field(a, "tag") & "=" & Field(a, "text"))
                Return Field(ins, "pos") & " " & Math.Round(Val(Field(ins, "rot")), 4) & " | " & String.Join(" ", texts)
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub LabelsAtPIs_ThenRerunAtIntervalFromStation_ErasesThemAndKeepsTheSettings()
        ' A1 is 60 + 40 = 100 long, so its PIs sit at stations 100, 160 and 200. At (60,0) the
        ' surface gives 100 + 6 = 106 and the profile 99 + 0.05·60 = 102, hence DH 4.
        Dim out = TestHost.Open(Drawing)
        TestHost.WhenShown(Of F_Civil_AcLabelCreate)(
            Sub(dlg)
                ChooseSources(dlg)
                dlg.CHK_LabelOnAlignmentPI.Checked = True
                dlg.CHK_LabelOnInterval.Checked = False
                dlg.CHK_DeletePreviousObjects.Checked = False
                dlg.CMD_Start.PerformClick()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcLabelCreate")
        ' Labels turn a quarter clockwise from their leg: −π/2 on the first leg along +x and 0 on
        ' the second along +y. The bend at (60,0) already takes the second leg's angle.
        Assert.Equal(New String() {
            "0,0,0 -1.5708 | H1=100,00 H2=99,00 DH=1,00 STA=0+100,00",
            "60,0,0 0 | H1=106,00 H2=102,00 DH=4,00 STA=0+160,00",
            "60,40,0 0 | H1=108,00 H2=104,00 DH=4,00 STA=0+200,00"}, Labels(TestHost.Saved()))
        ' Every label carries xdata under an application name made of the command and the
        ' alignment name.
        Assert.All(DrawingText.LinesOf(TestHost.Saved(), "INSERT"), Sub(l) Assert.Contains(" xdata=ISHCT_AcLabelCreate_A1|", l))

        ' The second run finds the choices of the first in the user's settings file.
        Global.TORTERIO.My.MySettings.Default.Reload()
        Dim restored As String = Nothing
        TestHost.WhenShown(Of F_Civil_AcLabelCreate)(
            Sub(dlg)
                restored = String.Join("/", dlg.COMB_HeightSource1.Text, dlg.COMB_HeightSource2.Text, dlg.COMB_BlockNames.Text,
                                       dlg.COMB_AttName_Hoehe1.Text, dlg.COMB_AttName_Stationierung.Text, dlg.CHK_LabelOnAlignmentPI.Checked)
                dlg.CHK_LabelOnAlignmentPI.Checked = False
                dlg.CHK_LabelOnInterval.Checked = True
                dlg.TXT_LabelIntervalDist.Text = "40"
                dlg.CHK_LabelOnIntervalUseStartDist.Checked = True
                ' 130 is read as a station, not as a distance from the start: labels fall at 130
                ' and 170, and 210 lies past the end station 200.
                dlg.TXT_LabelIntervalStart.Text = "130"
                dlg.CHK_DeletePreviousObjects.Checked = True
                dlg.CMD_Start.PerformClick()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcLabelCreate")
        Assert.Equal("DGM: Gelaende/LS: LS1/HLABEL/H1/STA/True", restored)
        ' Only the second run's two labels remain. Station 130 is (30,0): surface 103, profile 99
        ' + 1.5 = 100.5. Station 170 is (60,10): surface 106.5, profile 102.5.
        Assert.Equal(New String() {
            "30,0,0 -1.5708 | H1=103,00 H2=100,50 DH=2,50 STA=0+130,00",
            "60,10,0 0 | H1=106,50 H2=102,50 DH=4,00 STA=0+170,00"}, Labels(TestHost.Saved()))
        ' There is one success message per run.
        Assert.Equal(2, Regex.Matches(out.ToString(), "Erstellung der Labels erfolgreich abgeschlossen").Count)
    End Sub

    <Fact>
    Public Sub IntervalWithoutDistance_IsReportedAndNothingIsLabelled()
        Dim out = TestHost.Open(Drawing)
        TestHost.WhenShown(Of F_Civil_AcLabelCreate)(
            Sub(dlg)
                ChooseSources(dlg)
                dlg.CHK_LabelOnAlignmentPI.Checked = True
                dlg.CHK_LabelOnInterval.Checked = True
                dlg.TXT_LabelIntervalDist.Text = ""
                dlg.CMD_Start.PerformClick()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcLabelCreate")
        ' PI labelling is on too, yet no INSERT is written, so the missing distance stops the run
        ' before any label is placed.
        Assert.Contains("keine gültige Distanz für Intervall angegeben", out.ToString())
        Assert.Empty(DrawingText.LinesOf(TestHost.Saved(), "INSERT"))
    End Sub
    <Fact>
    Public Sub LabelOffTheSurface_KeepsHeight1AndDifferenceUnwrittenAndSaysSo()
        ' The same plane, in two triangles that end at x = 50, before the second and third PI.
        Dim out = TestHost.Open(Drawing.Replace(Surface, "TINSURFACE handle=22 name=Gelaende pts=-10,-10,98.5;50,-10,104.5;50,60,108;-10,60,102 tris=0,1,2;0,2,3"))
        TestHost.WhenShown(Of F_Civil_AcLabelCreate)(
            Sub(dlg)
                ChooseSources(dlg)
                dlg.CHK_LabelOnAlignmentPI.Checked = True
                dlg.CHK_LabelOnInterval.Checked = False
                dlg.CMD_Start.PerformClick()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcLabelCreate")
        ' Both triangles stop at x = 50 (104.5 = 100 + 5 − 0.5 at (50,−10)), so the PIs at x = 60
        ' get no surface height. H1 and DH keep ?, while H2 still comes from the profile.
        Assert.Equal(New String() {
            "0,0,0 -1.5708 | H1=100,00 H2=99,00 DH=1,00 STA=0+100,00",
            "60,0,0 0 | H1=? H2=102,00 DH=? STA=0+160,00",
            "60,40,0 0 | H1=? H2=104,00 DH=? STA=0+200,00"}, Labels(TestHost.Saved()))
        Assert.Contains("Keine definierte Höhe für DGM 'Gelaende' bei Punkt X/Y: 60", out.ToString())
    End Sub
End Class
