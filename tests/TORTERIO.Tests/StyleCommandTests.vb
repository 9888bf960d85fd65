Imports System.Reflection
Imports System.Text.RegularExpressions
Imports TORTERIO

''' <summary>
''' ISHCT_PointStyleScaleSymbSize, ISHCT_AcQpFlatten and the ANTEST commands. The ANTEST commands
''' are refused by the licence stand-in, so their tests start behind the check.
''' </summary>
Public Class StyleCommandTests

    ''' <summary>
    ''' The command class is looked up by reflection to reach its non-public methods.
    ''' </summary>
    Private Shared ReadOnly Commands As Type = GetType(TORTERIO_CivilTools_Load.CivilToolsCommands)

    ' What an ANTEST command runs once the licence check has passed.
    Private Shared Sub RunBehindCheck(name As String)
        ' The method must be Shared, not public, and take no parameters. An exception it throws
        ' arrives wrapped in a TargetInvocationException.
        Commands.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    <Fact>
    Public Sub PointStyleScaleSymbSize_HalvesTheMarkerSizeOfEveryPointStyle()
        ' Worked: halving the sizes turns 2 into 1 and 0.5 into 0.25.
        TestHost.Open("POINTSTYLE handle=30 name=Standard size=2" & vbLf & "POINTSTYLE handle=31 name=Kreuz size=0.5")
        HostStandIn.Host.RunCommand("ISHCT_PointStyleScaleSymbSize")
        Dim dwg = TestHost.Saved()
        Assert.Contains(" size=1", DrawingText.LineOf(dwg, "30"))
        Assert.Contains(" size=0.25", DrawingText.LineOf(dwg, "31"))
    End Sub

    <Fact>
    Public Sub PointStyleScaleSymbSize_WithoutPointStyles_SaysSo()
        ' The drawing holds a LINE and no point style at all.
        Dim out = TestHost.Open("LINE handle=30 start=0,0 end=1,1")
        HostStandIn.Host.RunCommand("ISHCT_PointStyleScaleSymbSize")
        Assert.Contains("No Point Styles found", out.ToString())
    End Sub

    <Fact>
    Public Sub AcQpFlatten_ListsTheAlignmentsTheSampleLineGroupsOfTheChosenOneAndTheSurfacesTheGroupSamples()
        ' Tri starts with a space and ends with vbLf, so each TINSURFACE gets one valid triangle
        ' and its own line.
        Const Tri As String = " pts=0,0,0;10,0,0;0,10,0" & vbLf
        TestHost.Open(
            "ALIGNMENT handle=10 name=Achse1 start=0 pts=0,0;100,0" & vbLf &
            "ALIGNMENT handle=11 name=Achse2 start=0 pts=0,50;100,50" & vbLf &
            "TINSURFACE handle=14 name=Urgelände" & Tri & "TINSURFACE handle=15 name=Planum" & Tri & "TINSURFACE handle=16 name=Aushub" & Tri &
            "SAMPLELINEGROUP handle=12 name=QP-A alignment=10 sources=14;16" & vbLf &
            "SAMPLELINEGROUP handle=13 name=QP-B alignment=10 sources=15")
        ' The values are captured inside the dialog and asserted after RunCommand returns. The
        ' Enabled flags start True, so a value that was never captured fails the Assert.False
        ' checks.
        Dim alignments As String() = Nothing, groups1 As String() = Nothing, groups2 As String() = Nothing
        Dim dgmsA As String() = Nothing, dgmsB As String() = Nothing, dgms2 As String() = Nothing
        Dim enabled2 As Boolean = True, dgmsEnabled2 As Boolean = True
        TestHost.WhenShown(Of F_Civil_AcQplFlatten)(
            Sub(dlg)
                alignments = dlg.COMB_CivilAchsen.Items.Cast(Of String).ToArray()
                groups1 = dlg.COMB_QpLinGruppen.Items.Cast(Of String).ToArray()
                dgmsA = dlg.LST_Dgms.Items.Cast(Of String).ToArray()
                ' Selecting QP-B must refill the surface list from that group's sources.
                dlg.COMB_QpLinGruppen.SelectedIndex = 1
                dgmsB = dlg.LST_Dgms.Items.Cast(Of String).ToArray()
                ' Achse2 has no sample line group, so both lists fall back to a placeholder and
                ' are disabled.
                dlg.COMB_CivilAchsen.SelectedIndex = 1
                groups2 = dlg.COMB_QpLinGruppen.Items.Cast(Of String).ToArray()
                enabled2 = dlg.COMB_QpLinGruppen.Enabled
                dgms2 = dlg.LST_Dgms.Items.Cast(Of String).ToArray()
                dgmsEnabled2 = dlg.LST_Dgms.Enabled
                dlg.Close()
            End Sub)
        HostStandIn.Host.RunCommand("ISHCT_AcQpFlatten")
        Assert.Equal({"Achse1", "Achse2"}, alignments)
        Assert.Equal({"QP-A", "QP-B"}, groups1)
        ' The order follows the group's sources=14;16, not the order of the surfaces in the
        ' drawing.
        Assert.Equal({"Urgelände", "Aushub"}, dgmsA)
        Assert.Equal({"Planum"}, dgmsB)
        Assert.Equal({"<keine QP-Liniengruppen an Achse>"}, groups2)
        Assert.False(enabled2)
        Assert.Equal({"<keine DGMs in QP-Liniengruppe>"}, dgms2)
        Assert.False(dgmsEnabled2)
    End Sub

    <Fact>
    Public Sub GetTextPos_MovesThePickedCogoPointsLabelByMinusOneMinusOne()
        ' The answer "30" picks the point. Its label moves from 12,22 to 11,21, and z stays 5.
        Dim out = TestHost.Open("COGOPOINT handle=30 number=1 pos=10,20,5 label=12,22,5", "30")
        RunBehindCheck("runGetTextPos")
        Assert.Contains(" label=11,21,5", DrawingText.LineOf(TestHost.Saved(), "30"))
    End Sub

    ''' <summary>
    ''' 40 and 41 share the name Standard, 42 has no format tokens but already carries MAP_OD xdata,
    ''' and 43 is a point style.
    ''' </summary>
    Private Const Styles As String =
        "REGAPP name=MAP_OD" & vbLf &
        "LABELSTYLE handle=40 name=Standard text=""Z=<[Elevation(Um|P3|RN|AP|GC|UN|SN|OF|AP)]>"" text=""<[Raw Description(CP)]>"" text=""N=<[Northing(Uft|P2|RN|GC)]>""" & vbLf &
        "LABELSTYLE handle=41 name=Standard text=""<[Station Value(Uft|FS|P2|RN|AP|Sn)]>""" & vbLf &
        "LABELSTYLE handle=42 name=Nur-Text text=""Beschriftung ohne Kennung"" xdata=""MAP_OD|1000:frei""" & vbLf &
        "POINTSTYLE handle=43 name=Kreuz size=1"

    <Fact>
    Public Sub DecCharToComma_RewritesTheTokensOfEveryStyleText_AndMarksTheChangedStyles()
        Dim out = TestHost.Open(Styles)
        RunBehindCheck("runDecCharToComma")
        Dim dwg = TestHost.Saved()
        Dim changed = DrawingText.LineOf(dwg, "40")
        ' Inside the format tokens AP becomes AC and GC becomes GP. Changed texts are written back
        ' unquoted, while the token-free Raw Description text keeps its quotes.
        Assert.Contains(" text=Z=<[Elevation(Um|P3|RN|AC|GP|UN|SN|OF|AC)]> text=""<[Raw Description(CP)]>"" text=N=<[Northing(Uft|P2|RN|GP)]> ", changed)
        Assert.Contains(" xdata=", changed)
        Assert.Contains("text=""<[Station Value(Uft|FS|P2|RN|AC|Sn)]>""", DrawingText.LineOf(dwg, "41"))
        Dim untouched = DrawingText.LineOf(dwg, "42")
        ' 42 has no token, so its text keeps its quotes and only its existing xdata is written
        ' back.
        Assert.EndsWith(" text=""Beschriftung ohne Kennung"" xdata=MAP_OD|1000:frei", untouched)
        Assert.DoesNotContain(" xdata=", DrawingText.LineOf(dwg, "43"))
        Assert.Contains("Objects modified: 3", out.ToString())
    End Sub

    <Fact>
    Public Sub FindModifications_CountsTheMarkedStylesPerNameInATempFile()
        Dim out = TestHost.Open(Styles)
        RunBehindCheck("runDecCharToComma")
        RunBehindCheck("runDecCharToComma_FindModifications")
        ' Two styles are marked, 40 and 41. Both are named Standard, so the file holds a single
        ' line with the count 2.
        Assert.Contains("Modifications found: 2", out.ToString())
        ' The path of the result file is read from the output, and the file is deleted once it has
        ' been read.
        Dim resFile = Regex.Match(out.ToString(), "Result: (.*\.txt)").Groups(1).Value
        Assert.StartsWith(IO.Path.GetTempPath(), resFile)
        Dim lines = File.ReadAllLines(resFile).Where(Function(l) l <> "").ToArray()
        File.Delete(resFile)
        Assert.Single(lines)
        ' The count is right-aligned in 10 characters, and the name, object type and user name are
        ' separated by "|||".
        Assert.StartsWith("         2...Standard|||AECC_LABEL_STYLE|||" & Environment.UserName, lines(0))
    End Sub

    <Fact>
    Public Sub FindModifications_PassesOverAnAecObjectThatIsNoCivilObject()
        ' The AECOBJECT carries MAP_OD xdata but is no Civil object. The count stays 2, and the
        ' run must neither count it nor fail on it.
        Dim out = TestHost.Open("AECOBJECT handle=30 xdata=""MAP_OD|1000:frei""" & vbLf & Styles)
        RunBehindCheck("runDecCharToComma")
        RunBehindCheck("runDecCharToComma_FindModifications")
        Assert.Contains("Modifications found: 2", out.ToString())
        File.Delete(Regex.Match(out.ToString(), "Result: (.*\.txt)").Groups(1).Value)
    End Sub
End Class
