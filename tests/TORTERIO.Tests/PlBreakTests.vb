''' <summary>ISHCT_AcPlBreak, answered through the stand-in's editor as the host program does.</summary>
Public Class PlBreakTests

    Private Const Drawing As String =
        "REGAPP name=MAP_OD" & vbLf &
        "LWPOLYLINE handle=30 pts=0,0;10,0;10,10 xdata=""MAP_OD|1000:Leitung 7""" & vbLf &
        "POLYLINE3D handle=31 pts=0,20,1;20,20,3;20,40,5 xdata=""MAP_OD|1000:Kante 2"""

    <Fact>
    Public Sub Break3dPolyline_KeepsHandleAndXDataOnFirstPartAndCutsOutTheMiddle()
        ' The answers are read in order: the handle 31, a first and a second break point, then an
        ' empty line that ends the loop. The points are given against the polyline's direction (15
        ' before 5), yet part one still ends at 5 and part two starts at 15.
        Dim out = TestHost.Open(Drawing, "31", "15,20,2.5", "5,20,1.5", "")
        HostStandIn.Host.RunCommand("ISHCT_AcPlBreak")
        Dim dwg = TestHost.Saved()
        Dim parts = DrawingText.LinesOf(dwg, "POLYLINE3D")
        Assert.Equal(2, parts.Length)
        Assert.StartsWith("POLYLINE3D handle=31 ", parts(0))
        ' Worked z: 5,20 lies a quarter of the way along the first segment, from z=1 to z=3, so z
        ' = 1 + 0.25*2 = 1.5; likewise 15,20 gets 2.5.
        Assert.Contains("pts=0,20,1;5,20,1.5 ", parts(0))
        Assert.Contains("pts=15,20,2.5;20,20,3;20,40,5 ", parts(1))
        ' Both parts must carry the MAP_OD xdata, not only the part that keeps handle 31.
        Assert.All(parts, Sub(p) Assert.Contains("xdata=""MAP_OD|1000:Kante 2""", p))
        Assert.DoesNotContain("Unbekannter Fehler", out.ToString())
    End Sub

    <Fact>
    Public Sub PolylineInAPaperSpaceLayout_BothPartsStayInThatLayout()
        ' The BLOCK line gives the drawing a paper space layout. The answers pick 30, break
        ' between x=3 and x=6, then press Enter.
        TestHost.Open("BLOCK name=*Paper_Space base=0,0,0" & vbLf & "LWPOLYLINE handle=30 block=*Paper_Space pts=0,0;10,0", "30", "3,0", "6,0", "")
        HostStandIn.Host.RunCommand("ISHCT_AcPlBreak")
        Dim parts = DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE")
        Assert.Equal(2, parts.Length)
        Assert.StartsWith("LWPOLYLINE handle=30 block=*Paper_Space ", parts(0))
        ' EndsWith also checks that pts is the last field written on the line.
        Assert.EndsWith(" pts=0,0;3,0", parts(0))
        Assert.Contains("block=*Paper_Space ", parts(1))
        Assert.EndsWith(" pts=6,0;10,0", parts(1))
    End Sub

    <Fact>
    Public Sub PickAtAnEndIsIgnored_AndTheLoopGoesOnUntilEnter()
        ' 0,0 is the polyline's start point, so that pick is skipped. Only 10,5 follows before
        ' Enter, so both parts share 10,5 as their cut point.
        TestHost.Open(Drawing, "30", "0,0", "10,5", "")
        HostStandIn.Host.RunCommand("ISHCT_AcPlBreak")
        Dim parts = DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE")
        Assert.Equal(2, parts.Length)
        Assert.Contains("pts=0,0;10,0;10,5 ", parts(0))
        Assert.Contains("pts=10,5;10,10 ", parts(1))
    End Sub

    <Fact>
    Public Sub PointOffThePolyline_IsReportedAndNothingChanges()
        ' Only the handle and 5,1 are answered. 5,1 lies one unit off the first segment (y=0).
        Dim out = TestHost.Open(Drawing, "30", "5,1")
        HostStandIn.Host.RunCommand("ISHCT_AcPlBreak")
        Assert.Contains("Punkt nicht auf Polylinie", out.ToString())
        ' Exactly one LWPOLYLINE line proves the polyline was not split.
        Assert.Single(DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE"))
    End Sub
End Class
