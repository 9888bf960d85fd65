''' <summary>ISHCT_Matten01 and ISHCT_Matten02, run behind the licence check (the commands themselves stay refused).</summary>
Public Class MattenDirTests

    ''' <summary>
    ''' Block DIR with eight empty attribute definitions. Both tests put it in front of their
    ''' drawing, so any DIR insert, whether the command makes it or the test writes it, can carry
    ''' these tags.
    ''' </summary>
    Private Const DirBlock As String =
        "BLOCK name=DIR base=0,0,0" & vbLf &
        "ATTDEF block=DIR tag=TYPE pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=MAXLEN pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=MAXENDLAYER pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=OFFSET1 pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=OFFSET2 pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=RESULT_LENC pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=RESULT_LENLL pos=0,0,0 text="""" height=1" & vbLf &
        "ATTDEF block=DIR tag=RESULT_LENLR pos=0,0,0 text="""" height=1" & vbLf

    ' The text of the one attribute with this tag.
    Private Shared Function AttOf(dwg As String, tag As String) As String
        ' Single throws unless exactly one ATTRIB line has the tag, so each drawing here may hold
        ' only one DIR insert. The tag is compared whole, so OFFSET1 never matches OFFSET2.
        Return DrawingText.Field(DrawingText.LinesOf(dwg, "ATTRIB").Single(Function(l) DrawingText.Field(l, "tag") = tag), "text")
    End Function

    <Fact>
    Public Sub Matten02_SetsDirBlockBetweenTwoEdgesAndAStopLine()
        TestHost.Open(DirBlock &
                      "LINE handle=40 start=0,0,0 end=0,20,0" & vbLf &
                      "LINE handle=41 start=4,20,0 end=4,0,0", "40@0,1,0", "41", "")
        ' The return string must be empty, so any text the command returns fails the test.
        Assert.Equal("", TORTERIO.ISHCT_Matten.ISHCT_SetBlock())
        Dim dwg = TestHost.Saved()
        Dim ins = DrawingText.LinesOf(dwg, "INSERT").Single()
        Assert.Contains("layer=_TORTERIO_01_VerlegeBlock ", ins)
        ' The insert is midway between the two lines at their common end y = 0: x = (0 + 4) / 2 =
        ' 2.
        Assert.Contains(" pos=2,0,0 ", ins)
        ' A rotation of π/2 points along +Y, up the edges. "R" with the invariant culture gives
        ' the exact round-trip text of the saved drawing.
        Assert.Contains(" rot=" & (Math.PI / 2).ToString("R", Globalization.CultureInfo.InvariantCulture), ins)
        Assert.Equal("GE", AttOf(dwg, "TYPE"))
        Assert.Equal("_TORTERIO_02_StopRoll", AttOf(dwg, "MAXENDLAYER"))
        ' Each offset is half the 4 wide gap. It is written with a comma and two decimals, unlike
        ' the point-separated coordinates.
        Assert.Equal("2,00", AttOf(dwg, "OFFSET1"))
        Assert.Equal("2,00", AttOf(dwg, "OFFSET2"))
        Dim stopLine = DrawingText.LinesOf(dwg, "LINE").Single(Function(l) l.Contains("layer=_TORTERIO_02_StopRoll"))
        ' The stop line joins the far ends of the two edges at y = 20.
        Assert.Contains("start=0,20,0 end=4,20,0", stopLine)
    End Sub

    <Fact>
    Public Sub Matten01_DrapesCentrelineOfMaxLenDownTheSlopeWithOutlineAndHatch()
        TestHost.Open(DirBlock &
                      "LAYER name=M1" & vbLf &
                      "TINSURFACE name=Hang pts=-10,0,101;0,0,100;10,0,99;20,0,98;30,0,97;40,0,96;50,0,95;60,0,94;70,0,93;80,0,92;90,0,91;100,0,90;-10,20,101;0,20,100;10,20,99;20,20,98;30,20,97;40,20,96;50,20,95;60,20,94;70,20,93;80,20,92;90,20,91;100,20,90" & vbLf &
                      "INSERT handle=50 layer=M1 block=DIR pos=1,10,0" & vbLf &
                      "ATTRIB owner=50 tag=TYPE pos=0,0,0 text=KD height=1" & vbLf &
                      "ATTRIB owner=50 tag=MAXLEN pos=0,0,0 text=29 height=1" & vbLf &
                      "ATTRIB owner=50 tag=MAXENDLAYER pos=0,0,0 text="""" height=1" & vbLf &
                      "ATTRIB owner=50 tag=OFFSET1 pos=0,0,0 text=2 height=1" & vbLf &
                      "ATTRIB owner=50 tag=OFFSET2 pos=0,0,0 text=2 height=1" & vbLf &
                      "ATTRIB owner=50 tag=RESULT_LENC pos=0,0,0 text="""" height=1" & vbLf &
                      "ATTRIB owner=50 tag=RESULT_LENLL pos=0,0,0 text="""" height=1" & vbLf &
                      "ATTRIB owner=50 tag=RESULT_LENLR pos=0,0,0 text="""" height=1", "")
        ' Hang falls 0.1 per unit of x (z = 100 - 0.1 x) and is level across y, since its rows at
        ' y 0 and y 20 hold the same heights.
        TORTERIO.ISHCT_Matten.ISHCT_MattenAchse()
        Dim dwg = TestHost.Saved()
        Dim centre = DrawingText.LinesOf(dwg, "POLYLINE3D").Single()
        Assert.Contains("layer=M1_C ", centre)
        ' Vertices are draped on the surface: x 1 gives 99.9 and x 5 gives 99.5.
        Assert.Contains(" pts=1,10,99.9;5,10,99.5;", centre)
        Assert.EndsWith(";30,10,97", centre)
        ' The plan run from x 1 to 30 is 29; draped on the 10 % slope it is 29 · √1.01 ≈ 29.145,
        ' written with a comma and three decimals.
        Assert.Equal("29,145", AttOf(dwg, "RESULT_LENC"))
        ' Both borders lie on the same slope, because z does not change with y, so they match the
        ' centre length.
        Assert.Equal("29,145 / 0,00%", AttOf(dwg, "RESULT_LENLL"))
        Assert.Equal("29,145 / 0,00%", AttOf(dwg, "RESULT_LENLR"))
        Dim outline = DrawingText.LinesOf(dwg, "LWPOLYLINE").Single()
        ' The centreline, outline and hatch all take the block's layer M1, with the suffixes _C,
        ' _CO and _CH.
        Assert.Contains("layer=M1_CO ", outline)
        Assert.Contains("closed=1", outline)
        Assert.Contains("layer=M1_CH ", DrawingText.LinesOf(dwg, "HATCH").Single())
    End Sub
End Class
