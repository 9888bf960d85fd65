''' <summary>ISHCT_M3WithinPoly, run as the host does and driven through its dialog.</summary>
Public Class M3WithinPolyTests

    ' Volume surface "Menge" = Planum (plane z = 95 + x/10) minus Urgelaende (z = 100), i.e. (x - 50) / 10,
    ' with an old boundary that the command removes. On layer Grenzen: 30 lies in cut only
    ' (x 0..20, mean -4 over 200 m² → cut 800), 31 straddles x = 50 (x 40..50: cut 10·10·0.5 = 50,
    ' x 50..70: fill 20·10·1 = 200, net +150), 32 is open, 33 a circle. Layer Kreise holds a circle only.
    Private Const Drawing As String =
        "LAYER name=0" & vbLf &
        "LAYER name=Grenzen" & vbLf &
        "LAYER name=Kreise" & vbLf &
        "TINSURFACE handle=20 name=Urgelaende pts=0,0,100;100,0,100;100,50,100;0,50,100" & vbLf &
        "TINSURFACE handle=21 name=Planum pts=0,0,95;100,0,105;100,50,105;0,50,95" & vbLf &
        "TINVOLUMESURFACE handle=22 name=Menge base=20 comparison=21 bname=Alt bpts=0,0;60,0;60,50" & vbLf &
        "BLOCK name=KUBATUR base=0,0,0" & vbLf &
        "ATTDEF block=KUBATUR pos=0,2,0 text=? height=1 tag=ABTRAG" & vbLf &
        "ATTDEF block=KUBATUR pos=0,0,0 text=? height=1 tag=AUFTRAG" & vbLf &
        "ATTDEF block=KUBATUR pos=0,-2,0 text=? height=1 tag=NETTO" & vbLf &
        "LWPOLYLINE handle=30 layer=Grenzen pts=0,0;20,0;20,10;0,10 closed=1" & vbLf &
        "LWPOLYLINE handle=31 layer=Grenzen pts=40,20;70,20;70,30;40,30 closed=1" & vbLf &
        "LWPOLYLINE handle=32 layer=Grenzen pts=80,40;90,45" & vbLf &
        "CIRCLE handle=33 layer=Grenzen center=85,10 radius=3" & vbLf &
        "CIRCLE handle=34 layer=Kreise center=85,20 radius=3"

    ''' <summary>
    ''' Picks the volume surface, the boundary layer, the result block and a tag for each of cut,
    ''' fill and net with two decimals, then starts the job and closes the dialog.
    ''' </summary>
    Private Shared Sub Run(layer As String)
        TestHost.WhenShown(Of TORTERIO.F_AN_Civil_M3WithinPoly)(
            Sub(dlg)
                dlg.COMB_DgmNames.SelectedItem = "Menge"
                dlg.COMB_LayerNames.SelectedItem = layer
                dlg.COMB_BlockNames.SelectedItem = "KUBATUR"
                dlg.COMB_AttName_Abtrag.SelectedItem = "ABTRAG"
                dlg.COMB_AttName_Auftrag.SelectedItem = "AUFTRAG"
                dlg.COMB_AttName_Netto.SelectedItem = "NETTO"
                dlg.TXT_AttFill_DecPlaces.Text = "2"
                dlg.CMD_Start.PerformClick()
                dlg.Close()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_M3WithinPoly")
    End Sub

    ''' <summary>
    ''' Returns tag=text for each ATTRIB of one insert, in drawing order. The spaces round owner=
    ''' keep handle 3 from matching owner=30, but they require owner not to be the line's last
    ''' field.
    ''' </summary>
    Private Shared Function Attributes(dwg As String, insertHandle As String) As String()
        Return DrawingText.LinesOf(dwg, "ATTRIB").Where(Function(l) l.Contains(" owner=" & insertHandle & " ")).
            Select(Function(l) l.Split(" "c).Single(Function(f) f.StartsWith("tag=")).Substring(4) & "=" &
                               l.Split(" "c).Single(Function(f) f.StartsWith("text=")).Substring(5)).ToArray()
    End Function

    <Fact>
    Public Sub Start_InsertsOneVolumeBlockPerClosedPolyline_AndReportsTheOtherCurves()
        Dim out = TestHost.Open(Drawing)
        Run("Grenzen")
        Dim dwg = TestHost.Saved()
        Dim inserts = DrawingText.LinesOf(dwg, "INSERT")
        Assert.Equal(2, inserts.Length)
        ' Each block sits at the middle of its rectangle: (10,5) for 0..20 × 0..10 and (55,25) for
        ' 40..70 × 20..30.
        Assert.Contains(" block=KUBATUR pos=10,5,0", inserts(0))
        Assert.Contains(" block=KUBATUR pos=55,25,0", inserts(1))
        ' Takes the second field, handle=…, and cuts off its seven-character key, so INSERT lines
        ' must list the handle first.
        Dim handleOf = Function(l As String) l.Split(" "c)(1).Substring(7)
        ' Cut is written with a minus sign, fill with a plus sign and zero with none. The three
        ' values follow the ATTDEF order ABTRAG, AUFTRAG, NETTO.
        Assert.Equal({"ABTRAG=-800.00", "AUFTRAG=0.00", "NETTO=-800.00"}, Attributes(dwg, handleOf(inserts(0))))
        Assert.Equal({"ABTRAG=-50.00", "AUFTRAG=+200.00", "NETTO=+150.00"}, Attributes(dwg, handleOf(inserts(1))))
        Dim text = out.ToString()
        ' The open polyline 32 and the circle 33 are refused with different messages. Handles are
        ' printed as hexadecimal after &h.
        Assert.Contains("Objekt kann nicht als Grenze verwendet werden (Handle: &h32)", text)
        Assert.Contains("Objekt ist keine Polylinie (LW...) (Handle: &h33)", text)
        Assert.DoesNotContain("Unbekannter Fehler", text)
        ' The old boundary and the temporary ones are gone.
        Assert.DoesNotContain("bname=", DrawingText.LineOf(dwg, "22"))
    End Sub

    <Fact>
    Public Sub LayerWithoutClosedPolyline_InsertsNothing_AndLeavesTheSurfacesBoundary()
        Dim out = TestHost.Open(Drawing)
        Run("Kreise")
        Dim dwg = TestHost.Saved()
        ' With only a circle on Kreise there is no area to evaluate, so no block is inserted.
        ' Unlike in the first test, the surface keeps its old boundary Alt.
        Assert.Contains("Objekt ist keine Polylinie (LW...) (Handle: &h34)", out.ToString())
        Assert.Contains("Fehler bei der Auswertung der Flächen", out.ToString())
        Assert.Empty(DrawingText.LinesOf(dwg, "INSERT"))
        Assert.Contains("bname=Alt ", DrawingText.LineOf(dwg, "22"))
    End Sub
End Class
