Imports System.Text.RegularExpressions
Imports TORTERIO

''' <summary>ISHCT_AcQpLabelCreate and ISHCT_AcPlLabelCreate, run from the host and driven through their dialog.</summary>
Public Class QpLabelTests

    ' Alignment A1 heads east along y=0 from station 1000. The surface rises from y=-18 (100.2)
    ' over the breakline "Graben" at y=-5 to the crest y=0 (102), falls to the breakline "Mulde"
    ' at y=4 (101) and stays at 101 up to y=20.
    ' QP1 crosses at station 1020 from y=10 to y=-10, QP2 at 1080 from y=10 to y=-20 (off the
    ' surface below y=-18). 50 is an earlier label of this command, 51 one of another.
    Private Const Drawing As String =
        "REGAPP name=ISHCT_AcQpLabelCreate_A1" & vbLf &
        "REGAPP name=OTHER" & vbLf &
        "BLOCK handle=10 name=QPLABEL base=0,0,0" & vbLf &
        "ATTDEF block=QPLABEL pos=0,0,0 text=- height=0.5 tag=H" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-1,0 text=- height=0.5 tag=ABST" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-2,0 text=- height=0.5 tag=SEITE" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-3,0 text=- height=0.5 tag=STA" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-4,0 text=- height=0.5 tag=NR" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-5,0 text=- height=0.5 tag=PDIST" & vbLf &
        "ATTDEF block=QPLABEL pos=0,-6,0 text=- height=0.5 tag=BK" & vbLf &
        "ALIGNMENT handle=20 name=A1 start=1000 pts=0,0;100,0" & vbLf &
        "SAMPLELINEGROUP handle=21 name=QP alignment=20" & vbLf &
        "SAMPLELINE handle=22 name=QP1 group=21 station=1020" & vbLf &
        "SAMPLELINE handle=23 name=QP2 group=21 station=1080 pts=80,10;80,-20" & vbLf &
        "TINSURFACE handle=30 name=DGM pts=0,-18,100.2;100,-18,100.2;100,-5,101.5;0,-5,101.5;100,0,102;0,0,102;100,4,101;0,4,101;100,20,101;0,20,101 " &
        "tris=0,1,2;0,2,3;3,2,4;3,4,5;5,4,6;5,6,7;7,6,8;7,8,9" & vbLf &
        "BREAKLINES handle=31 surface=30 description=Mulde line=0,4,101;100,4,101" & vbLf &
        "BREAKLINES handle=32 surface=30 description=Graben line=0,-5,101.5;100,-5,101.5" & vbLf &
        "LWPOLYLINE handle=40 pts=10,2;30,2;30,12 elev=3" & vbLf &
        "POLYLINE3D handle=41 pts=40,-5,104;40,-9,107;52,-9,112" & vbLf &
        "INSERT handle=50 block=QPLABEL pos=1,1,0 xdata=ISHCT_AcQpLabelCreate_A1|1000:x" & vbLf &
        "INSERT handle=51 block=QPLABEL pos=2,2,0 xdata=OTHER|1000:x"

    ' The label blocks written by the command (not 50, 51), in the order made: position and attribute texts by tag.
    Private Shared Function LabelsOf(dwg As String) As List(Of Dictionary(Of String, String))
        ' Labels are matched to their ATTRIB lines through owner=handle. A tag with no ATTRIB is
        ' simply absent from the dictionary, and looking it up later throws.
        Dim res As New List(Of Dictionary(Of String, String))
        For Each ins In DrawingText.LinesOf(dwg, "INSERT").Where(Function(l) Field(l, "handle") <> "50" AndAlso Field(l, "handle") <> "51")
            Dim label As New Dictionary(Of String, String) From {{"pos", Field(ins, "pos")}}
            For Each attrib In DrawingText.LinesOf(dwg, "ATTRIB").Where(Function(a) Field(a, "owner") = Field(ins, "handle"))
                label(Field(attrib, "tag")) = Field(attrib, "text")
            Next
            res.Add(label)
        Next
        Return res
    End Function

    ' Picks the attributes to write and the options, then presses Start.
    Private Shared Sub Run(command As String, setUp As Action(Of F_Civil_AcQpLabelCreate), ParamArray attTags As String())
        TestHost.WhenShown(Of F_Civil_AcQpLabelCreate)(
            Sub(dlg)
                ' The combo boxes are in the same order as attTags: H, ABST, SEITE, STA, NR,
                ' PDIST, BK. Every call must therefore pass seven tags, and "" means "<nicht
                ' beschriften>".
                Dim combos = {dlg.COMB_AttName_Hoehe, dlg.COMB_AttName_DistToAlignment, dlg.COMB_AttName_SideToAlignment, dlg.COMB_AttName_Stationierung,
                              dlg.COMB_AttName_PointNumber, dlg.COMB_AttName_DistOnPoly, dlg.COMB_AttName_BreakLineName}
                For i = 0 To combos.Length - 1
                    combos(i).SelectedItem = If(attTags(i) = "", "<nicht beschriften>", attTags(i))
                Next
                ' The polyline command opens with only its own option ticked.
                If command = "ISHCT_AcQpLabelCreate" Then
                    dlg.CHK_LabelOnInterval.Checked = False
                    dlg.CHK_LabelOnVertizes.Checked = False
                    dlg.CHK_LabelOnBreaklineIntersections.Checked = False
                    dlg.CHK_LabelOnPolylineVertizes.Checked = False
                End If
                ' The delete option is cleared here, so earlier labels stay unless setUp ticks it
                ' again.
                dlg.CHK_DeletePreviousObjects.Checked = False
                setUp(dlg)
                dlg.CMD_Start.PerformClick()
            End Sub)
        ' WhenShown is registered before the command runs, because the command shows its dialog
        ' modally and only returns after Start has been pressed.
        HostStandIn.Host.RunCommand(command)
    End Sub

    <Fact>
    Public Sub QpLabelCreate_LabelsSampleLinesAtIntervalsAndBreaklines_AfterErasingEarlierLabels()
        Dim out = TestHost.Open(Drawing)
        Run("ISHCT_AcQpLabelCreate",
            Sub(dlg)
                dlg.CHK_LabelOnInterval.Checked = True
                ' An interval of 5 across QP1, from y=10 to y=-10, gives 10, 5, 0, -5 and -10. The
                ' breaklines add y=4 (Mulde), while y=-5 falls on Graben and is labelled only
                ' once.
                dlg.TXT_DistOffset.Text = "5"
                dlg.CHK_LabelOnBreaklineIntersections.Checked = True
                dlg.CHK_DeletePreviousObjects.Checked = True
            End Sub, "H", "ABST", "SEITE", "STA", "", "", "BK")
        Assert.Contains("Erstellung der Labels abgeschlossen", out.ToString())
        Dim dwg = TestHost.Saved()
        Dim labels = LabelsOf(dwg)
        Dim text = labels.Select(Function(l) String.Join(" ", l("pos"), l("H"), l("ABST"), l("SEITE"), l("STA"), l("BK"))).ToArray()
        ' SEITE is L for y>0, R for y<0 and "-" on the alignment, and ABST is |y|. Worked height
        ' at y=-10: 100.2 + (8/13)*1.3 = 101.00.
        Assert.Equal({"20,10,101 101,00 10,00 L 1020,00 -",
                      "20,5,101 101,00 5,00 L 1020,00 -",
                      "20,4,101 101,00 4,00 L 1020,00 Mulde",
                      "20,0,102 102,00 0,00 - 1020,00 -",
                      "20,-5,101.5 101,50 5,00 R 1020,00 Graben",
                      "20,-10,101 101,00 10,00 R 1020,00 -"}, text.Take(6).ToArray())
        ' QP2: y=10, 5, 4, 0, -5, -10, -15; y=-20 lies off the surface.
        Assert.Equal(13, labels.Count)
        ' Worked: y=-15 lies 3 of the 13 units above y=-18, so the height is 100.2 + (3/13)*1.3 =
        ' 100.50.
        Assert.Equal("80,-15,100.5 100,50 15,00 R 1080,00", String.Join(" ", labels(12)("pos"), labels(12)("H"), labels(12)("ABST"), labels(12)("SEITE"), labels(12)("STA")))
        ' 50 carries this command's REGAPP and is erased. 51 carries another application's xdata
        ' and must remain.
        Assert.Contains("ERASED handle=50", dwg)
        Assert.NotNull(DrawingText.LineOf(dwg, "51"))
    End Sub

    <Fact>
    Public Sub QpLabelCreate_NumbersTheLabelsBySectionAndLeavesNoAlignmentPolylineBehind()
        TestHost.Open(Drawing)
        Run("ISHCT_AcQpLabelCreate",
            Sub(dlg)
                dlg.CHK_LabelOnInterval.Checked = True
                ' An interval of 10 gives 3 points per sample line; QP2's y=-20 lies off the
                ' surface. NR is the two-digit section, counted from 00, followed by the
                ' three-digit label number.
                dlg.TXT_DistOffset.Text = "10"
            End Sub, "", "", "", "STA", "NR", "", "")
        Dim dwg = TestHost.Saved()
        Dim text = LabelsOf(dwg).Select(Function(l) l("STA") & " " & l("NR")).ToArray()
        Assert.Equal({"1020,00 00-001", "1020,00 00-002", "1020,00 00-003", "1080,00 01-001", "1080,00 01-002", "1080,00 01-003"}, text)
        ' Handle 40 is the only LWPOLYLINE in the source drawing, so the command must leave none
        ' of its own behind.
        Assert.Single(DrawingText.LinesOf(dwg, "LWPOLYLINE"))
    End Sub

    <Fact>
    Public Sub PlLabelCreate_LabelsEachVertexOfThePickedPolylines_WithNumberAndDistanceOnPolyline()
        ' The single answer line "40 41" picks both polylines in one selection.
        Dim out = TestHost.Open(Drawing, "40 41")
        Run("ISHCT_AcPlLabelCreate", Sub(dlg) dlg.CMD_SelectPolylines.PerformClick(), "", "", "", "", "NR", "PDIST", "")
        Assert.Contains("Erstellung der Labels abgeschlossen", out.ToString())
        Dim text = LabelsOf(TestHost.Saved()).Select(Function(l) String.Join(" ", l("pos"), l("NR"), l("PDIST"))).ToArray()
        ' Worked distances: polyline 40 has legs of 20 and 10, giving 0, 20 and 30. For 41 the 3D
        ' legs are (0,-4,3), length 5, and (12,0,5), length 13, giving 0, 5 and 18. NR counts
        ' polylines from 01 and vertices from 001.
        Assert.Equal({"10,2,3 -01-001 0,00", "30,2,3 -01-002 20,00", "30,12,3 -01-003 30,00",
                      "40,-5,104 -02-001 0,00", "40,-9,107 -02-002 5,00", "52,-9,112 -02-003 18,00"}, text)
    End Sub

    <Fact>
    Public Sub PlLabelCreate_PolylineDistanceDecimals_AreKeptApartFromTheAlignmentDistanceDecimals()
        ' Both decimals are set in one run; the next run opens with them as the user left them.
        Dim out = TestHost.Open(Drawing, "40", "40")
        Run("ISHCT_AcPlLabelCreate",
            Sub(dlg)
                ' Open, which resets the settings, is called only once here, so the second run
                ' starts from what this run stored.
                dlg.TXT_AttDistOnPolyDecPlaces.Text = "3"
                dlg.TXT_AttDistToAlignmentDecPlaces.Text = "1"
                dlg.CMD_SelectPolylines.PerformClick()
            End Sub, "", "", "", "", "", "PDIST", "")
        Run("ISHCT_AcPlLabelCreate", Sub(dlg) dlg.CMD_SelectPolylines.PerformClick(), "", "", "", "", "", "PDIST", "")
        Assert.Contains("Erstellung der Labels abgeschlossen", out.ToString())
        ' Skip(3) passes over the first run's labels. The second run must still give PDIST 3
        ' decimals, not the 1 set for the alignment distance.
        Assert.Equal({"0,000", "20,000", "30,000"}, LabelsOf(TestHost.Saved()).Skip(3).Select(Function(l) l("PDIST")).ToArray())
    End Sub

    <Fact>
    Public Sub NoPolylinePicked_NothingIsLabelled_AndTheEarlierLabelsStay()
        Dim out = TestHost.Open(Drawing)
        ' No polyline answer is given, so the selection is empty. Delete is ticked, yet label 50
        ' must survive.
        Run("ISHCT_AcPlLabelCreate", Sub(dlg) dlg.CHK_DeletePreviousObjects.Checked = True, "H", "", "", "", "NR", "", "")
        Assert.Contains("keine Polylinien gewählt", out.ToString())
        Assert.Contains("keine Beschriftungspunkte gefunden", out.ToString())
        Assert.Contains("Fehler bei Erstellung der Labels aufgetreten", out.ToString())
        Dim dwg = TestHost.Saved()
        Assert.NotNull(DrawingText.LineOf(dwg, "50"))
        Assert.Empty(LabelsOf(dwg))
    End Sub

    <Fact>
    Public Sub NoLabelOptionTicked_IsReportedAndNothingIsMadeOrErased()
        Dim out = TestHost.Open(Drawing)
        ' Run clears every label option and this setUp ticks none of them.
        Run("ISHCT_AcQpLabelCreate", Sub(dlg) dlg.CHK_DeletePreviousObjects.Checked = True, "H", "", "", "", "", "", "")
        Assert.Contains("keine Beschriftungsoption markiert (angehakt)", out.ToString())
        Dim dwg = TestHost.Saved()
        Assert.NotNull(DrawingText.LineOf(dwg, "50"))
        Assert.Empty(LabelsOf(dwg))
    End Sub
End Class
