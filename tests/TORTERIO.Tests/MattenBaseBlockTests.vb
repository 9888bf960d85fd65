Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports HostStandIn
Imports TORTERIO

''' <summary>
''' The Matten base-block jobs, started behind the licence check with the palette open, on a drawing
''' with a TIN surface (z = 100 + x / 10), the base block definition DIR and a master base block 40
''' at 10,50,101.
''' </summary>
Public Class MattenBaseBlockTests

    ''' <summary>
    ''' These are the tags of the DIR block in ATTDEF order. The master's eleven values pair with
    ''' the first eleven by index, so the RESULT_ tags get no ATTRIB on the master.
    ''' </summary>
    Private Shared ReadOnly Tags As String() = {"OFFSETR", "OFFSETL", "TYPE", "MINLEN_FORWARD", "MAXLEN_FORWARD", "MINLEN_BACKWARDS", "MAXLEN_BACKWARDS",
        "EXTEND_ATBLOCK", "MATERIAL", "ROLL_ID", "ROLL_ID_GROUP", "RESULT_LENC", "RESULT_LENLL", "RESULT_LENLR", "RESULT_PNTSL", "RESULT_PNTSR", "RESULT_PNTEL", "RESULT_PNTER"}
    ''' <summary>
    ''' Result layers are this prefix plus PR or PL. With the master at y = 50 facing +x, OFFSETR 3
    ''' and OFFSETL 1 put RollOf40's right border at y = 47 and its left border at 51.
    ''' </summary>
    Private Const R As String = "__AL_AL_STAR_D$_____$$ROLLRESULT$"

    ' The roll of base block 40 as createBahn leaves it: result block 60 with a right and a left border.
    Private Shared ReadOnly RollOf40 As String() = {"LAYER name=" & R & "PR", "LAYER name=" & R & "PL",
        "BLOCK name=TORTERIO_MattenRes_40___50 base=0,0,0",
        "LWPOLYLINE block=TORTERIO_MattenRes_40___50 layer=" & R & "PR pts=10,47;30,47",
        "LWPOLYLINE block=TORTERIO_MattenRes_40___50 layer=" & R & "PL pts=10,51;30,51",
        "INSERT handle=60 block=TORTERIO_MattenRes_40___50 pos=0,0,0 xdata=TORTERIO_C3DMATTEN_RESULTBLOCK|1005:40"}

    ''' <summary>
    ''' The surface is the plane z = 100 + x/10, so master 40 at x = 10 lies on it at 101. The
    ''' REGAPPs register the three xdata application names the jobs use.
    ''' </summary>
    Private Shared Function Drawing(rot As String, ParamArray more As String()) As String
        Dim lines As New List(Of String) From {
            "TINSURFACE handle=20 name=Gelaende pts=0,0,100;100,0,110;100,100,110;0,100,100",
            "REGAPP name=TORTERIO_C3DMATTEN_BASEBLOCK", "REGAPP name=TORTERIO_C3DMATTEN_RESULTPOLY", "REGAPP name=TORTERIO_C3DMATTEN_RESULTBLOCK",
            "BLOCK handle=30 name=DIR base=0,0,0", "LINE block=DIR start=0,0,0 end=1,0,0"}
        lines.AddRange(Tags.Select(Function(t) "ATTDEF block=DIR pos=0,0,0 text="""" height=0.2 tag=" & t))
        lines.Add("INSERT handle=40 block=DIR pos=10,50,101 rot=" & rot)
        Dim values = {"3", "1", "KD ... KNICK AN DREIECKSKANTE", "2", "-1", "0", "-1", "2", "Jute", "M01", "G1"}
        lines.AddRange(values.Select(Function(v, i) "ATTRIB owner=40 pos=10,50,101 text=""" & v & """ height=0.2 tag=" & Tags(i)))
        lines.AddRange(more)
        Return String.Join(vbLf, lines)
    End Function

    ' What ISHCT_MattenDlg runs once the licence check has passed; the roll IDs go on from R07.
    Private Shared Function OpenPalette() As UC_CT_Matten
        ' The palette set sits in a static field, so one left by an earlier test is disposed. The
        ' private init method is then run by reflection to build a fresh palette, which pMattenUC
        ' then holds.
        Dim commands = GetType(TORTERIO_CivilTools_Load.CivilToolsCommands)
        Dim palSet = CType(commands.GetField("pMattenUCPalSet", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), IDisposable)
        If palSet IsNot Nothing Then palSet.Dispose()
        commands.GetMethod("ISHCT_Matten_UCInit", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Dim uc = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC
        ' Next value 7 in format R## gives R07, then R08 and so on.
        uc.TXT_IDCounter_NextValue.Text = "7"
        uc.TXT_IDCounter_Format.Text = "R##"
        Return uc
    End Function

    Private Shared Sub AssertPos(line As String, x As Double, y As Double, z As Double)
        Dim p = Field(line, "pos").Split(","c).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
        Assert.Equal(x, p(0), 6)
        Assert.Equal(y, p(1), 6)
        Assert.Equal(z, p(2), 6)
    End Sub

    Private Shared Function Rot(line As String) As Double
        Return If(Field(line, "rot") = "", 0, Double.Parse(Field(line, "rot"), CultureInfo.InvariantCulture))
    End Function

    ' The base blocks the job added, in handle order.
    Private Shared Function NewBaseBlocks(dwg As String) As String()
        Return DrawingText.LinesOf(dwg, "INSERT").Where(Function(l) Field(l, "block") = "DIR" AndAlso Field(l, "handle") <> "40").ToArray()
    End Function

    <Fact>
    Public Sub CreateBaseBlock_PlacesTheBlockWithThePalettesValuesAndTheNextRollID()
        ' The strings after the drawing answer the prompts in turn: point (30,60), then (30,70)
        ' straight above it, which gives the angle π/2.
        TestHost.Open(Drawing("0"), "30,60", "30,70")
        Dim uc = OpenPalette()
        uc.baseBlockSettingsCurrent.Material = TORTERIO_CivilTools_Matten_Material.getMatByDisplayStr("Kokos")
        ISHCT_Matten2.InsertBaseBlockManually(uc.baseBlockSettingsCurrent, Nothing)
        Dim dwg = TestHost.Saved()
        Dim blk = NewBaseBlocks(dwg).Single()
        ' The block is placed at z = 0, not at the surface height of 103 that the automatic copies
        ' get.
        AssertPos(blk, 30, 60, 0)
        Assert.Equal(Math.PI / 2, Rot(blk), 9)
        Assert.Equal("__AL_AL_STAR_D$_____$$STARTBLOCK", Field(blk, "layer"))
        Dim h = Field(blk, "handle")
        Assert.Equal("Kokos", Att(dwg, h, "MATERIAL"))
        ' TYPE and OFFSETR come from the palette's defaults, not from the master's KD and 3, and
        ' no xdata is written.
        Assert.Equal("GE ... GERADE IN BLOCKRICHTUNG", Att(dwg, h, "TYPE"))
        Assert.Equal("2", Att(dwg, h, "OFFSETR"))
        Assert.Equal("R07", Att(dwg, h, "ROLL_ID"))
        Assert.Equal("", Field(blk, "xdata"))
    End Sub

    <Fact>
    Public Sub Parallel_CopiesTheMasterToItsRightAndLeftAtSurfaceHeightWithNewRollIDs()
        ' The answers are master 40, then two copies to its right and one to its left, which are
        ' the counts the xdata records.
        TestHost.Open(Drawing("0"), "40", "2", "1")
        OpenPalette()
        ISHCT_Matten2.createAutoBaseBlocks(False, False)
        Dim dwg = TestHost.Saved()
        Dim blks = NewBaseBlocks(dwg)
        Assert.Equal(3, blks.Length)
        ' Facing +x, right is lower y: copies sit at 48.5 and 47 to the right and 51.5 to the
        ' left, 1.5 apart, at the master's x and height.
        AssertPos(blks(0), 10, 48.5, 101)
        AssertPos(blks(1), 10, 47, 101)
        AssertPos(blks(2), 10, 51.5, 101)
        ' Roll IDs go outward on the right first, then to the left.
        Assert.Equal({"R07", "R08", "R09"}, blks.Select(Function(b) Att(dwg, Field(b, "handle"), "ROLL_ID")).ToArray())
        For Each b In blks
            Assert.Equal(0.0, Rot(b))
            Assert.Equal("0.25,0.25,0.25", Field(b, "scale"))
            Assert.Equal("Jute", Att(dwg, Field(b, "handle"), "MATERIAL"))
            Assert.Equal("KD ... KNICK AN DREIECKSKANTE", Att(dwg, Field(b, "handle"), "TYPE"))
            ' The group codes are 1005 handle, 1071 32-bit integer, 1040 real and 1070 16-bit
            ' integer. They hold master 40, counts 2 and 1, 0.5, path handle 0 for no path, and 0.
            Assert.Equal("TORTERIO_C3DMATTEN_BASEBLOCK|1005:40|1071:2|1071:1|1040:0.5|1005:0|1070:0", Field(b, "xdata"))
        Next
    End Sub

    <Fact>
    Public Sub AlongCurveRotated_SpacesTheCopiesBothWaysAlongThePathAndTurnsThemWithIt()
        ' Path 50 runs 5 along +x from (7,50) to the bend at (12,50), then 4 along +y. The master
        ' at (10,50) lies on it.
        TestHost.Open(Drawing(CStr(Math.PI / 2), "LWPOLYLINE handle=50 pts=7,50;12,50;12,54"), "40", "50")
        OpenPalette()
        ISHCT_Matten2.createAutoBaseBlocks(True, True)
        Dim blks = NewBaseBlocks(TestHost.Saved())
        ' Copies go every 1.5 from the master, both ways, to the path's ends: 8.5 and 7 behind,
        ' 11.5 ahead, then 0.5 to the bend and 1 up to (12,51) (blks(3)), then 52.5 and 54.
        ' Heights follow the surface, for example 100 + 8.5/10 = 100.85.
        Assert.Equal(6, blks.Length)
        AssertPos(blks(0), 7, 50, 100.7)
        AssertPos(blks(1), 8.5, 50, 100.85)
        AssertPos(blks(2), 11.5, 50, 101.15)
        AssertPos(blks(4), 12, 52.5, 101.2)
        AssertPos(blks(5), 12, 54, 101.2)
        ' The angle is the master's π/2 plus the leg's direction: π/2 on the first leg and π/2 +
        ' π/2 = π on the second.
        Assert.Equal(Math.PI / 2, Rot(blks(2)), 9)
        Assert.Equal(Math.PI, Rot(blks(4)), 9)
        ' Here the counts are 0, the path handle is 50 and the last value is 1, whereas tests
        ' whose copies keep the master's angle record 0.
        Assert.Equal("TORTERIO_C3DMATTEN_BASEBLOCK|1005:40|1071:0|1071:0|1040:0.5|1005:50|1070:1", Field(blks(4), "xdata"))
    End Sub

    <Fact>
    Public Sub UpdateSlaveBlocks_AfterThePathMoved_ReplacesTheSlavesAlongItTurnedLikeTheMaster()
        Const Slave As String = " block=DIR pos={0},50,101 xdata=TORTERIO_C3DMATTEN_BASEBLOCK|1005:40|1071:0|1071:0|1040:0.5|1005:50|1070:0"
        ' Slaves 41 and 42 stand 1.5 and 3 beyond the master at x = 10, while path 50 now runs
        ' from (20,50) to (23,50).
        TestHost.Open(Drawing("0.5", "LWPOLYLINE handle=50 pts=20,50;23,50",
                              "INSERT handle=41" & String.Format(Slave, "11.5"), "INSERT handle=42" & String.Format(Slave, "13")), "40")
        OpenPalette()
        ISHCT_Matten2.UpdateSlaveBlocks()
        Dim dwg = TestHost.Saved()
        Assert.Equal({"41", "42"}, DrawingText.LinesOf(dwg, "ERASED").Select(Function(l) Field(l, "handle")).ToArray())
        Dim blks = NewBaseBlocks(dwg)
        Assert.Equal(2, blks.Length)
        ' The old slaves are erased and replaced 1.5 and 3 along the path from its start, at
        ' surface height 100 + 21.5/10 = 102.15. They keep the master's angle 0.5, not the path's
        ' 0.
        AssertPos(blks(0), 21.5, 50, 102.15)
        AssertPos(blks(1), 23, 50, 102.3)
        Assert.All(blks, Sub(b) Assert.Equal(0.5, Rot(b), 9))
        Assert.All(blks, Sub(b) Assert.EndsWith("|1005:50|1070:0", Field(b, "xdata")))
    End Sub

    <Fact>
    Public Sub UpdateSlaveBlocks_OfParallelSlaves_DistributesThemAgainByTheRecordedCounts()
        ' Slave 41 records one copy to the right, none to the left and no path, yet it stands far
        ' from that place.
        TestHost.Open(Drawing("0", "INSERT handle=41 block=DIR pos=30,30,103 xdata=TORTERIO_C3DMATTEN_BASEBLOCK|1005:40|1071:1|1071:0|1040:0.5|1005:0|1070:0"), "40")
        OpenPalette()
        ISHCT_Matten2.UpdateSlaveBlocks()
        Dim dwg = TestHost.Saved()
        Assert.NotNull(DrawingText.LinesOf(dwg, "ERASED").Single(Function(l) Field(l, "handle") = "41"))
        ' It is replaced at the first right-hand spot of the parallel test, 1.5 below the master.
        AssertPos(NewBaseBlocks(dwg).Single(), 10, 48.5, 101)
    End Sub

    <Fact>
    Public Sub DeleteBaseBlockResults_ErasesTheCentrelineAndResultBlockOfTheChosenBaseBlockOnly()
        TestHost.Open(Drawing("0", "INSERT handle=41 block=DIR pos=10,60,101",
                              "LWPOLYLINE handle=50 pts=10,50;30,50 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:40",
                              "LWPOLYLINE handle=51 pts=10,60;30,60 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:41"), "40")
        Dim uc = OpenPalette()
        ' The result blocks as createBahn makes them.
        Dim db = HostSession.ActiveDocument.Database
        Dim results As New List(Of String)
        Using tr = db.TransactionManager.StartTransaction()
            Dim modSp = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            ' Each pair is a base block and its centreline. Drawing handles are hexadecimal, so
            ' handle 40 is &H40.
            For Each pair In {({&H40L, &H50L}), ({&H41L, &H51L})}
                Dim item As New ISHCT_Matten2.myBaseBlockInfo(tr, db.GetObjectId(False, New Handle(pair(0)), 0))
                Dim centreline = tr.GetObject(db.GetObjectId(False, New Handle(pair(1)), 0), OpenMode.ForRead)
                ' The private block-building method is invoked by reflection to make one result
                ' block per centreline, and their handles are kept for the checks.
                Dim res = CType(GetType(ISHCT_Matten2).GetMethod("createBahnBlockDef", BindingFlags.NonPublic Or BindingFlags.Static).
                    Invoke(Nothing, New Object() {db, tr, modSp, item, centreline, uc.globalSettings}), BlockReference)
                results.Add(res.Handle.ToString())
            Next
            tr.Commit()
        End Using
        ISHCT_Matten2.deleteBaseBlockResults()
        Dim dwg = TestHost.Saved()
        ' Only block 40's centreline and result block go, while block 41's stay.
        Assert.Equal({"50"}, DrawingText.LinesOf(dwg, "ERASED").Select(Function(l) Field(l, "handle")).ToArray())
        Assert.Null(DrawingText.LineOf(dwg, results(0)))
        Assert.NotNull(DrawingText.LineOf(dwg, "40"))
        Assert.NotNull(DrawingText.LineOf(dwg, "51"))
        Assert.NotNull(DrawingText.LineOf(dwg, results(1)))
    End Sub

    <Fact>
    Public Sub CreateBaseBlockAsBreak_PlacesANewBaseBlockAtThePointOnTheRollErasesTheOldResultsAndRerollsTheOldBlock()
        ' The answers are (20,49), between the roll's borders at y = 47 and 51, then (20,40)
        ' straight below it, which points the new block at 3π/2.
        TestHost.Open(Drawing("0", RollOf40.Append("LWPOLYLINE handle=50 pts=10,50;30,50 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:40").ToArray()),
                      "20,49", "20,40")
        OpenPalette()
        ISHCT_Matten2.createBaseBlockAsBreak()
        Dim dwg = TestHost.Saved()
        ' The old base block is rolled out again, up to the new one.
        Assert.Contains(DrawingText.LinesOf(dwg, "LWPOLYLINE"), Function(l) l.Contains(" pts=10,50;22,50 xdata=TORTERIO_C3DMATTEN_RESULTPOLY|1005:40"))
        Assert.Equal({"50", "60"}, DrawingText.LinesOf(dwg, "ERASED").Select(Function(l) Field(l, "handle")).ToArray())
        Dim blk = NewBaseBlocks(dwg).Single()
        AssertPos(blk, 20, 49, 0)
        Assert.Equal(3 * Math.PI / 2, Rot(blk), 9)
        Assert.Equal("GE ... GERADE IN BLOCKRICHTUNG", Att(dwg, Field(blk, "handle"), "TYPE"))
        Assert.NotNull(DrawingText.LineOf(dwg, "40"))
    End Sub

    <Fact>
    Public Sub CreateBaseBlockAsBreak_OnARollWhoseBaseBlockIsErased_StopsWithAMessageAndChangesNothing()
        Dim out = TestHost.Open(Drawing("0", RollOf40),
                      "20,49", "20,40")
        OpenPalette()
        Dim db = HostSession.ActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            ' Result block 60 still names 40 in its xdata after the master is erased.
            tr.GetObject(db.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForWrite).Erase()
            tr.Commit()
        End Using
        ISHCT_Matten2.createBaseBlockAsBreak()
        Dim dwg = TestHost.Saved()
        ' Nothing is placed, and result block 60 stays.
        Assert.Empty(NewBaseBlocks(dwg))
        Assert.NotNull(DrawingText.LineOf(dwg, "60"))
        Assert.Contains("Fehler bei Rollenknick (Rolle lesen)", out.ToString())
    End Sub

    <Fact>
    Public Sub UpdateSlaveBlocks_WhenThePathIsGone_KeepsTheSlaves()
        Const Slave As String = " block=DIR pos={0},50,101 xdata=TORTERIO_C3DMATTEN_BASEBLOCK|1005:40|1071:0|1071:0|1040:0.5|1005:50|1070:0"
        ' No object has handle 50, so the path the slaves record is missing.
        Dim out = TestHost.Open(Drawing("0", "INSERT handle=41" & String.Format(Slave, "11.5"), "INSERT handle=42" & String.Format(Slave, "13")), "40")
        OpenPalette()
        ISHCT_Matten2.UpdateSlaveBlocks()
        Dim dwg = TestHost.Saved()
        Assert.Empty(DrawingText.LinesOf(dwg, "ERASED"))
        Assert.Equal({"41", "42"}, NewBaseBlocks(dwg).Select(Function(b) Field(b, "handle")).ToArray())
        Assert.Contains("Pfadlinie kann nicht gefunden werden", out.ToString())
    End Sub

    <Fact>
    Public Sub CreateBaseBlockAsBreak_WithAnRlDefaultType_PlacesAGeBlockAndKeepsTheDefault()
        TestHost.Open(Drawing("0", RollOf40),
                      "20,49", "20,40")
        OpenPalette()
        TORTERIO.My.MySettings.Default.Matten_BaseBlockDefaults_DirectionType = "RL ... entlang bestehender Rollenlinie"
        ISHCT_Matten2.createBaseBlockAsBreak()
        Dim dwg = TestHost.Saved()
        ' The break writes GE even under an RL default, and only the short code, unlike the full
        ' text in the other break test. The stored default stays as set.
        Assert.Equal("GE", Att(dwg, Field(NewBaseBlocks(dwg).Single(), "handle"), "TYPE"))
        Assert.Equal("RL ... entlang bestehender Rollenlinie", TORTERIO.My.MySettings.Default.Matten_BaseBlockDefaults_DirectionType)
    End Sub
End Class
