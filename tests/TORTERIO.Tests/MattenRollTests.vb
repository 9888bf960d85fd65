Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports TORTERIO

''' <summary>
''' Matten rolls on a TIN surface sloping 10 % in X and 5 % in Y: centrelines by base block, result
''' blocks, rebuild while a centreline is edited, curves draped on the surface. Run behind the
''' licence check (the palette opened as ISHCT_MattenDlg does after it).
''' </summary>
Public Class MattenRollTests

    ''' <summary>
    ''' This is the layer name prefix shared by the centreline, roll end and roll result layers the
    ''' tests expect.
    ''' </summary>
    Private Const P As String = "__AL_AL_STAR_D$_____$"

    ''' <summary>
    ''' There are eighteen tags, used in this order both for the DIR definitions and for each base
    ''' block's attributes.
    ''' </summary>
    Private Shared ReadOnly Tags As String() = {"OFFSETR", "OFFSETL", "TYPE", "MINLEN_FORWARD", "MAXLEN_FORWARD", "MINLEN_BACKWARDS", "MAXLEN_BACKWARDS", "EXTEND_ATBLOCK", "MATERIAL",
        "ROLL_ID", "ROLL_ID_GROUP", "RESULT_LENC", "RESULT_LENLL", "RESULT_LENLR", "RESULT_PNTSL", "RESULT_PNTSR", "RESULT_PNTEL", "RESULT_PNTER"}

    ''' <summary>
    ''' BaseBlock builds an insert of DIR plus one attribute per tag. A tag missing from the
    ''' dictionary gets empty text. MINLEN_FORWARD is fixed at 2, MAXLEN_BACKWARDS at -1 and
    ''' EXTEND_ATBLOCK at 2. Handles are hexadecimal text, so "30" is the object &amp;H30.
    ''' </summary>
    Private Shared Function BaseBlock(handle As String, pos As String, type As String, offR As String, offL As String, maxLen As String,
                                      Optional rot As String = "0", Optional minLenBack As String = "0") As String
        Dim values As New Dictionary(Of String, String) From {{"OFFSETR", offR}, {"OFFSETL", offL}, {"TYPE", type}, {"MINLEN_FORWARD", "2"}, {"MAXLEN_FORWARD", maxLen},
            {"MINLEN_BACKWARDS", minLenBack}, {"MAXLEN_BACKWARDS", "-1"}, {"EXTEND_ATBLOCK", "2"}}
        Dim s = "INSERT handle=" & handle & " block=DIR pos=" & pos & " rot=" & rot & vbLf
        For Each t In Tags
            ' The value is always written in quotes, so an empty value becomes text="".
            s &= "ATTRIB owner=" & handle & " tag=" & t & " pos=0,0,0 text=""" & If(values.ContainsKey(t), values(t), "") & """ height=1" & vbLf
        Next
        Return s
    End Function

    ' The DIR definition, the surface "Hang" (z = 100 - 0.1 x - 0.05 y over 0..100 x 0..40) and a GE
    ' base block 30 at (10,15) with OFFSETR 3, OFFSETL 1 and MAXLEN_FORWARD 40.
    Private Shared Function Drawing(more As String) As String
        Dim s = "BLOCK name=DIR base=0,0,0" & vbLf
        For Each t In Tags
            s &= "ATTDEF block=DIR tag=" & t & " pos=0,0,0 text="""" height=1" & vbLf
        Next
        Dim pts As New List(Of String)
        ' This makes a 11 × 5 grid of points, 10 apart, over 0..100 by 0..40. The invariant
        ' culture keeps the decimal point in heights such as 98.5 at (10,10).
        For y = 0 To 40 Step 10
            For x = 0 To 100 Step 10
                pts.Add(x & "," & y & "," & (100 - 0.1 * x - 0.05 * y).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
        Next
        ' The surface and base block 30 come first and the test's extra objects are appended after
        ' them.
        Return s & "TINSURFACE handle=20 name=Hang pts=" & String.Join(";", pts) & vbLf & BaseBlock("30", "10,15,0", "GE", "3", "1", "40") & more
    End Function

    ''' <summary>
    ''' Polyline 90 runs 32 along +X from block 30's insert point. Its XData under the registered
    ''' app holds handle 30 (group code 1005), which ties it to that base block as its centreline.
    ''' </summary>
    Private Const CentrelineOf30 As String = "REGAPP name=TORTERIO_C3DMATTEN_RESULTPOLY" & vbLf & "LAYER name=" & P & "$CENTER2D$" & vbLf &
        "LWPOLYLINE handle=90 layer=" & P & "$CENTER2D$ pts=10,15;26,15;42,15 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:30" & vbLf

    Private Shared Sub OpenPalette()
        Dim commands = GetType(TORTERIO_CivilTools_Load.CivilToolsCommands)
        Dim palSet = CType(commands.GetField("pMattenUCPalSet", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), IDisposable)
        If palSet IsNot Nothing Then palSet.Dispose()
        commands.GetMethod("ISHCT_Matten_UCInit", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    Private Shared Function Id(handle As Long) As ObjectId
        ' The lookup is made without creating an entry for an unknown handle.
        Return HostSession.ActiveDocument.Database.GetObjectId(False, New Handle(handle), 0)
    End Function

    Private Shared Function AttOf(dwg As String, owner As String, tag As String) As String
        ' The match is on the line's end, so it relies on the saved drawing writing the tag field
        ' last. The whole line is returned so that tests can check both text= and pos=.
        Return DrawingText.LinesOf(dwg, "ATTRIB").Single(Function(l) l.Contains(" owner=" & owner & " ") AndAlso l.EndsWith(" tag=" & tag))
    End Function

    <Fact>
    Public Sub CreatePolysByBlock_GeStopsAtABaseBlockInItsMat_KdAtTheRollEnd_AndBackwardsToTheBorder()
        ' The strings after the drawing select blocks 30, 50 and 62; block 60 is only an obstacle
        ' and gets no roll. The line on the ROLLENDE layer at x = 60 ends roll 50.
        TestHost.Open(Drawing(BaseBlock("50", "10,33,0", "KD", "2", "2", "-1") & BaseBlock("60", "40,13,0", "GE", "2", "2", "-1") &
                              BaseBlock("62", "73,26,0", "KD", "2", "2", "-1", (1.5 * Math.PI).ToString("R", Globalization.CultureInfo.InvariantCulture), "2") &
                              "LAYER name=" & P & "$ROLLENDE$" & vbLf & "LINE layer=" & P & "$ROLLENDE$ start=60,0,0 end=60,40,0" & vbLf), "30 50 62")
        OpenPalette()
        ISHCT_Matten2.createPolysByBlock(Nothing)
        Dim lines = DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE")
        ' Base block 60 lies 2 to the right of roll 30, inside its 3 wide right part: the roll ends
        ' there plus EXTEND_ATBLOCK, before its 3D length of 40.
        Assert.Contains(" layer=" & P & "$CENTER2D$ pts=10,15;42,15 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:30", lines(0))
        ' KD roll 50 has no length limit (-1) and stops at the roll end line, x = 60.
        Assert.Contains(" layer=" & P & "$CENTER2D$ pts=10,33;60,33 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:50", lines(1))
        ' Block 62 points south; rolled backwards too, its roll crosses the whole surface.
        Assert.Contains(" layer=" & P & "$CENTER2D$ pts=73,40;73,26;73,0 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:62", lines(2))
        ' The asserts read the polylines by position, so they expect them saved in the order 30,
        ' 50, 62.
        Assert.Equal(3, lines.Length)
    End Sub

    <Fact>
    Public Sub CreatePolysByBlock_RlFollowsTheBorderOfAnotherRollsResultBlock()
        ' Block 70 stands at y = 15 - 3 / √(1 + 0.05²) ≈ 12.003743: that is 3 measured along the 5
        ' % cross slope, turned into plan.
        TestHost.Open(Drawing(CentrelineOf30 & BaseBlock("70", "20,12.003743,0", "RL", "2", "2", "-1")), "70")
        OpenPalette()
        Dim ed = HostSession.ActiveDocument.Editor
        ed.SetImpliedSelection({Id(&H30)})
        ' Roll 30's result block, and with it its borders, must exist before roll 70 can follow
        ' that border.
        ISHCT_Matten2.createBahnenByBlock(Nothing, Nothing)
        ed.SetImpliedSelection({})
        ' With the implied selection cleared, block 70 comes from the input given to Open.
        ISHCT_Matten2.createPolysByBlock(Nothing)
        ' Block 70 stands on the right border of roll 30 (3 off its centreline across the 5 % slope).
        Assert.Matches("layer=__AL_AL_STAR_D\$_____\$\$CENTER2D\$ pts=10,12\.003742\d*;20,12\.003742\d*;41\.99999\d*,12\.003742\d* xdata=TORTERIO_C3DMATTEN_RESULTPOLY\|1005:70$",
                       DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE").Last())
    End Sub

    <Fact>
    Public Sub CreateBahnenByBlock_DrapesCentreAndBordersOnTheSurface_ShiftsAttributesOnce()
        ' Block 40 is a PL block whose roll is the given polyline 41. Block 50 has no centreline,
        ' which gives the message checked at the end.
        Dim out = TestHost.Open(Drawing(CentrelineOf30 & BaseBlock("40", "10,25,0", "PL", "1", "1", "-1") & "LWPOLYLINE handle=41 pts=10,25;30,25" & vbLf &
                                        BaseBlock("50", "10,33,0", "KD", "2", "2", "-1")))
        OpenPalette()
        For run = 1 To 2
            HostSession.ActiveDocument.Editor.SetImpliedSelection({Id(&H30), Id(&H40), Id(&H50)})
            ' The selection is set anew for each run, and the second run must leave the same two
            ' result blocks and the same attribute positions.
            ISHCT_Matten2.createBahnenByBlock(Nothing, Nothing)
        Next
        Dim dwg = TestHost.Saved()
        Dim inserts = DrawingText.LinesOf(dwg, "INSERT").Where(Function(l) l.Contains("block=TORTERIO_MattenRes_")).ToArray()
        ' Result block names join the base block handle and its centreline handle: 30 with 90, and
        ' 40 with 41.
        Assert.Equal(2, inserts.Length)
        Assert.Contains("layer=" & P & "$ROLLRESULT$B_STANDARD block=TORTERIO_MattenRes_30___90 pos=10,15,0 xdata=TORTERIO_C3DMATTEN_RESULTBLOCK|1005:30", inserts(0))
        Assert.Contains("block=TORTERIO_MattenRes_40___41 pos=10,25,0 xdata=TORTERIO_C3DMATTEN_RESULTBLOCK|1005:40", inserts(1))
        ' 32 along a 10 % slope; the borders 3 right and 1 left measured on the 5 % cross slope.
        Assert.Contains("text=32,16 ", AttOf(dwg, "30", "RESULT_LENC"))
        ' The borders are parallel to the centre on a plane, so all three lengths are equal.
        Assert.Contains("text=32,16 ", AttOf(dwg, "30", "RESULT_LENLR"))
        Assert.Contains("text=32,16 ", AttOf(dwg, "30", "RESULT_LENLL"))
        ' The start of the right border: y = 15 - 2.996 = 12.004 and z = 100 - 1 - 0.05 · 12.004 ≈
        ' 98.400.
        Assert.Contains("text=10,000;12,004;98,400 ", AttOf(dwg, "30", "RESULT_PNTSR"))
        ' The end of the left border: y = 15 + 0.999 and z = 100 - 4.2 - 0.05 · 15.999 ≈ 95.000.
        Assert.Contains("text=42,000;15,999;95,000 ", AttOf(dwg, "30", "RESULT_PNTEL"))
        ' Polyline 41 is 20 in plan along the 10 % slope: 20 · √1.01 ≈ 20.10.
        Assert.Contains("text=20,10 ", AttOf(dwg, "40", "RESULT_LENC"))
        ' OFFSETR 3 and OFFSETL 1: the attributes stand 1 right of the block, after both runs.
        Assert.Contains(" pos=10,14,0 ", AttOf(dwg, "30", "TYPE"))
        ' Block 40 has equal offsets, so its attributes keep the position they were written with.
        Assert.Contains(" pos=0,0,0 ", AttOf(dwg, "40", "TYPE"))
        Assert.Contains("Keine Roll-Polylinie zu Basisblock gefunden.", out.ToString())
    End Sub

    <Fact>
    Public Sub ModifyPolysByBlock_RebuildsTheRollAfterAVertexMove_WithStrainColours()
        TestHost.Open(Drawing(CentrelineOf30))
        OpenPalette()
        Dim ed = HostSession.ActiveDocument.Editor
        ed.SetImpliedSelection({Id(&H30)})
        ISHCT_Matten2.modifyPolysByBlock()
        ' Once block 30 is selected, the command swaps the selection to its centreline 90, ready
        ' for editing.
        Assert.Equal({Id(&H90)}, ed.SelectImplied().Value.GetObjectIds())
        Using tr = HostSession.ActiveDocument.Database.TransactionManager.StartTransaction()
            ' Moving the end from (42,15) to (42,19) bends the roll at (26,15).
            CType(tr.GetObject(Id(&H90), OpenMode.ForWrite), Polyline).EndPoint = New Point3d(42, 19, 0)
            tr.Commit()
        End Using
        ' The rebuild is checked only after the edit has been committed and the selection cleared.
        ed.SetImpliedSelection({})
        Dim dwg = TestHost.Saved()
        Assert.Contains("block=TORTERIO_MattenRes_30___90 ", DrawingText.LinesOf(dwg, "INSERT").Last())
        ' The segments, draped, are √(16² + 1.6²) ≈ 16.080 and √(272 + 1.8²) ≈ 16.590, adding up
        ' to ≈ 32.67.
        Assert.Contains("text=32,67 ", AttOf(dwg, "30", "RESULT_LENC"))
        ' The strips at the bend are strained 8 % or more.
        Dim faces = DrawingText.LinesOf(dwg, "3DFACE")
        Assert.NotEmpty(faces)
        Assert.All(faces, Sub(f) Assert.Contains("block=TORTERIO_MattenRes_30___90 layer=" & P & "$ROLLRESULT$F4_STANDARD color=250,0,0 ", f))
    End Sub

    <Fact>
    Public Sub CreatePolysByBlock_KdTurnedAHairUnderAFullTurn_RollsAlongX()
        ' A rotation just under 2π points along +X, as the exits at angle 0 do.
        TestHost.Open(Drawing(BaseBlock("50", "10,19.9,0", "KD", "1", "1", "-1", "6.283185307179585")), "50")
        OpenPalette()
        ISHCT_Matten2.createPolysByBlock(Nothing)
        ' No length limit (-1), so the roll runs from x 10 to the surface border at x 100 at a
        ' constant y.
        Assert.Contains(" pts=10,19.9;100,19.9 ", DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE").Single())
    End Sub

    <Fact>
    Public Sub ProjectCurveToSurface_DrapesCurvesAndArcsOnTheirLayer_ReportsOneOffTheSurface()
        Dim out = TestHost.Open(Drawing("LAYER name=Weg color=3" & vbLf & "LWPOLYLINE handle=40 layer=Weg pts=10,10;50,10" & vbLf &
                                        "LINE handle=41 layer=Weg start=200,0,0 end=300,0,0" & vbLf &
                                        "ARC handle=42 layer=Weg center=40,25,0 radius=10 start=0 end=3.14159265358979"), "40 41 42")
        ' Here the three selected curves are draped onto the surface named Hang, without any
        ' palette.
        ISHCT_Matten2.projectCurveToSurface("Hang")
        Dim draped = DrawingText.LinesOf(TestHost.Saved(), "POLYLINE3D")
        Assert.Equal(2, draped.Length)
        Assert.StartsWith("POLYLINE3D handle=", draped(0))
        ' (10,10) lies at 100 - 1 - 0.5 = 98.5 and (50,10) at 100 - 5 - 0.5 = 94.5.
        Assert.Contains(" layer=Weg pts=10,10,98.5;", draped(0))
        Assert.EndsWith(";50,10,94.5", draped(0))
        Assert.Contains("Error: Objekte kann nicht projiziert werden (Handle: '41')", out.ToString())
        ' The arc's polyline runs from its start (50,25) over its top to its end (30,25).
        Assert.Contains(" layer=Weg pts=", draped(1))
        Dim pts = DrawingText.Field(draped(1), "pts").Split(";"c).Select(Function(v) v.Split(","c).Select(Function(c) Double.Parse(c, Globalization.CultureInfo.InvariantCulture)).ToArray()).
            Select(Function(c) New Point3d(c(0), c(1), c(2))).ToArray()
        ' (50,25) lies at 100 - 5 - 1.25 = 93.75, and (30,25) at 100 - 3 - 1.25 = 95.75.
        Assert.InRange(pts(0).DistanceTo(New Point3d(50, 25, 93.75)), 0, 0.000001)
        Assert.InRange(pts.Last().DistanceTo(New Point3d(30, 25, 95.75)), 0, 0.000001)
        ' The top of the arc, (40,35), lies at 100 - 4 - 1.75 = 94.25. A looser tolerance is used,
        ' since a vertex only has to come near it.
        Assert.Contains(pts, Function(q) q.DistanceTo(New Point3d(40, 35, 94.25)) < 0.01)
        Assert.All(pts, Sub(q)
                            Assert.InRange(New Point3d(q.X, q.Y, 0).DistanceTo(New Point3d(40, 25, 0)), 9.999, 10.001)
                            Assert.Equal(100 - 0.1 * q.X - 0.05 * q.Y, q.Z, 3)
                        End Sub)
    End Sub

    <Fact>
    Public Sub CreatePolysByBlock_PlTakesThePolylineStartingAtTheBlockAsItsCentreline()
        TestHost.Open(Drawing(BaseBlock("40", "10,25,0", "PL", "1", "1", "-1") & "LWPOLYLINE handle=41 pts=10,25;30,25" & vbLf), "40")
        OpenPalette()
        ISHCT_Matten2.createPolysByBlock(Nothing)
        ' The user's polyline is the roll's centreline (on its layer, without XData); no new one is made.
        Assert.Equal({"LWPOLYLINE handle=41 layer=" & P & "$CENTER2D$ pts=10,25;30,25"}, DrawingText.LinesOf(TestHost.Saved(), "LWPOLYLINE"))
    End Sub
End Class
