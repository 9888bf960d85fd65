Imports System.Globalization

''' <summary>ISHCT_IntPntCreate: points at the plan crossings of two sets of curves, at surface height + ΔZ.</summary>
Public Class IntPntCreateTests

    ' Surface plane z = 100 + 0.1·x + 0.1·y over 0..100 × 0..100. First set: a line along y = 20 (on
    ' to x = 190) and a polyline along y = 60 at elevation 5. Second set: a line along x = 40, the
    ' right half of a circle round (70,40) with radius 25 (crossing both at x = 85), and a line along
    ' x = 150 that crosses the first line off the surface.
    Private Const Drawing As String =
        "LAYER handle=10 name=Punkte" & vbLf &
        "BLOCK handle=11 name=HP base=0,0,0" & vbLf &
        "ATTDEF handle=12 block=HP pos=0,0,0 text=0.00 height=0.5 tag=HOEHE" & vbLf &
        "TINSURFACE handle=20 name=Gelaende pts=0,0,100;100,0,110;100,100,120;0,100,110" & vbLf &
        "LINE handle=30 start=10,20,0 end=190,20,0" & vbLf &
        "LWPOLYLINE handle=31 pts=10,60;90,60 elev=5" & vbLf &
        "LINE handle=32 start=40,10,0 end=40,90,0" & vbLf &
        "ARC handle=33 center=70,40,0 radius=25 start=-1.5707963267949 end=1.5707963267949" & vbLf &
        "LINE handle=34 start=150,0,0 end=150,90,0"

    ' The crossings with their heights at ΔZ = -0.6.
    Private Shared ReadOnly Expected As Double(,) = {{40, 20, 105.4}, {85, 20, 109.9}, {40, 60, 109.4}, {85, 60, 113.9}}

    Private Shared Function Pos(line As String, key As String) As Double()
        Dim v = line.Split(" "c).First(Function(f) f.StartsWith(key & "=")).Substring(key.Length + 1)
        Return v.Split(","c).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
    End Function

    ' The objects' positions (sorted by y, then x) match the expected crossings and heights.
    Private Shared Sub AssertAtCrossings(lines As String(), key As String)
        Dim pts = lines.Select(Function(l) Pos(l, key)).OrderBy(Function(p) Math.Round(p(1))).ThenBy(Function(p) p(0)).ToArray()
        Assert.Equal(4, pts.Length)
        For i = 0 To 3
            For k = 0 To 2
                Assert.Equal(Expected(i, k), pts(i)(k), 3)
            Next
        Next
    End Sub

    Private Shared Sub Run(target As Integer, fill As Action(Of TORTERIO.F_Civil_IntPntCreate))
        TestHost.WhenShown(Of TORTERIO.F_Civil_IntPntCreate)(
            Sub(dlg)
                dlg.COMB_DgmNames.Text = "Gelaende"
                dlg.COMB_DestLayerNames.SelectedItem = "Punkte"
                dlg.COMB_DestObjectType.SelectedIndex = target
                dlg.TXT_DeltaHeight.Text = "-0.6"
                fill(dlg)
                dlg.CMD_Start.PerformClick()
                dlg.Close()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_IntPntCreate")
    End Sub

    <Fact>
    Public Sub Blocks_AtTheCrossings_WithSurfaceHeightPlusOffsetInTheAttribute()
        Dim out = TestHost.Open(Drawing, "30 31", "32 33")
        Run(0,
            Sub(dlg)
                dlg.COMB_DestBlockNames.SelectedItem = "HP"
                dlg.COMB_AttName_Hoehe.SelectedItem = "HOEHE"
                dlg.TXT_AttFill_DecPlaces.Text = "2"
            End Sub)
        Dim dwg = TestHost.Saved()
        Dim inserts = DrawingText.LinesOf(dwg, "INSERT")
        Assert.All(inserts, Sub(l) Assert.Contains(" layer=Punkte ", l))
        AssertAtCrossings(inserts, "pos")
        Dim heights = DrawingText.LinesOf(dwg, "ATTRIB").Select(Function(l) l.Split(" "c).First(Function(f) f.StartsWith("text=")))
        Assert.Equal(New String() {"text=105,40", "text=109,40", "text=109,90", "text=113,90"}, heights.OrderBy(Function(s) s).ToArray())
        Assert.Contains("Punkte erzeugt: 4 / fehlgeschlagen: 0", out.ToString())
    End Sub

    <Fact>
    Public Sub CivilPoints_AtTheCrossings_AndACrossingOffTheSurfaceFails()
        Dim out = TestHost.Open(Drawing, "30 31", "32 33 34")
        Run(1, Sub(dlg) dlg.TXT_CivilPointDescription.Text = " Kreuzung ")
        Dim points = DrawingText.LinesOf(TestHost.Saved(), "COGOPOINT")
        Assert.All(points, Sub(l) Assert.Contains(" layer=Punkte ", l))
        Assert.All(points, Sub(l) Assert.Contains(" desc=Kreuzung", l))
        AssertAtCrossings(points, "pos")
        Assert.Contains("Punkte erzeugt: 4 / fehlgeschlagen: 1", out.ToString())
    End Sub
End Class
