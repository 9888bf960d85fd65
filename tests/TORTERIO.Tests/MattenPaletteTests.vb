Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports HostStandIn
Imports TORTERIO

''' <summary>
''' The Matten palette, started behind the licence check (the refusing licence stand-in keeps the
''' ISHCT_MattenDlg command itself refused).
''' </summary>
Public Class MattenPaletteTests

    ''' <summary>
    ''' The drawing holds two TIN surfaces and a grid surface between them. The surface list test
    ''' expects only the TIN names, with Gelaende first, which becomes the current one.
    ''' </summary>
    Private Const Drawing As String =
        "TINSURFACE handle=20 name=Gelaende pts=0,0,100;50,0,101;50,50,103;0,50,102" & vbLf &
        "GRIDSURFACE handle=21 name=Raster origin=0,0,0 dx=10 dy=10 columns=2 elevations=1;2;3;4" & vbLf &
        "TINSURFACE handle=22 name=Planum pts=0,0,90;50,0,90;0,50,91"

    ''' <summary>
    ''' This is the command class whose non-public static members the helpers below reach by
    ''' reflection.
    ''' </summary>
    Private Shared ReadOnly Commands As Type = GetType(TORTERIO_CivilTools_Load.CivilToolsCommands)

    ' Disposes a palette left open by an earlier test, so the next start builds it anew.
    Private Shared Sub ClosePalette()
        ' The field is not public, so it is read by reflection with GetValue(Nothing), as it is
        ' static. The check below covers the case where it holds Nothing.
        Dim palSet = CType(Commands.GetField("pMattenUCPalSet", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), IDisposable)
        If palSet IsNot Nothing Then palSet.Dispose()
    End Sub

    ' What ISHCT_MattenDlg runs once the licence check has passed.
    Private Shared Function OpenPalette() As UC_CT_Matten
        ClosePalette()
        ' The static initialiser is invoked without arguments, and the new Matten control is then
        ' read from the public pMattenUC field.
        Commands.GetMethod("ISHCT_Matten_UCInit", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Return TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC
    End Function

    Private Shared Function UCInitialized() As Boolean
        ' Invoke returns Object, hence the CBool. The method is called with the single argument
        ' True.
        Return CBool(Commands.GetMethod("pMattenUCInitialized", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {True}))
    End Function

    <Fact>
    Public Sub UCInit_OpensPaletteWithMattenAndSettingsTabs()
        TestHost.Open(Drawing)
        Dim uc = OpenPalette()
        ' The control sits on a tab page whose parent is the tab control, and the tabs must come
        ' in the order Matten, Settings.
        Dim tabs = CType(uc.Parent.Parent, TabControl)
        Assert.Equal(New String() {"Matten", "Settings"}, tabs.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
        Assert.True(uc.FindForm().Visible)
        ' Assert.Same checks identity: the Settings tab's grid edits the very object the Matten
        ' tab holds.
        Assert.Same(uc.globalSettings, TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenSettingsUC.PG_AppGlobal.SelectedObject)
        Assert.Same(uc.baseBlockSettingsCurrent, uc.PG_BaseBlock.SelectedObject)
        Assert.Equal("Standard", uc.baseBlockSettingsCurrent.Material.MatDisplayStr)
        Assert.True(UCInitialized())
    End Sub

    <Fact>
    Public Sub SurfaceList_HoldsTheDrawingsTinSurfaces()
        TestHost.Open(Drawing)
        Dim uc = OpenPalette()
        Assert.Equal(New String() {"Gelaende", "Planum"}, uc.COMB_Surfaces.Items.Cast(Of String).ToArray())
        Assert.Equal("Gelaende", uc.surfaceNameCurrent)
    End Sub

    <Fact>
    Public Sub MaterialByDisplayString_GivesItsLayerSuffix()
        TestHost.Open(Drawing)
        Dim uc = OpenPalette()
        Dim mat = TORTERIO_CivilTools_Matten_Material.getMatByDisplayStr("Jute")
        Dim db = HostSession.ActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            ' The layer is looked up within the open transaction. Its expected name is the result
            ' prefix plus B_ and the upper-case material name, JUTE for the display string Jute.
            Dim layer = CType(tr.GetObject(uc.globalSettings.getLayerID_MattenBlock(db, tr, mat), OpenMode.ForRead), LayerTableRecord)
            Assert.Equal(uc.globalSettings.LayerRollResultPrefix & "B_JUTE", layer.Name)
        End Using
    End Sub

    <Fact>
    Public Sub MattenCommand_BeforePaletteIsOpen_AnswersNotInitialized()
        ' The output is read only at the end, so it also holds what the initialisation check below
        ' prints.
        Dim out = TestHost.Open(Drawing)
        ' Palette state lives in static fields across tests, and closing it first makes this check
        ' independent of test order.
        ClosePalette()
        Assert.False(UCInitialized())
        Assert.Contains("UserInterface für Matten nicht gestartet/initialisiert", out.ToString())
    End Sub
End Class
