<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Civil_AcLabelCreate
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Civil_AcLabelCreate))
        Me.StatBar = New System.Windows.Forms.StatusStrip()
        Me.StatBar_ProductName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_ModuleName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_Activity = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_ProductVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_Copyright = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TTMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.COMB_CivilAchsen = New System.Windows.Forms.ComboBox()
        Me.COMB_HeightSource1 = New System.Windows.Forms.ComboBox()
        Me.COMB_HeightSource2 = New System.Windows.Forms.ComboBox()
        Me.TXT_AttStationierungDecPlaces = New System.Windows.Forms.TextBox()
        Me.COMB_AttName_Stationierung = New System.Windows.Forms.ComboBox()
        Me.TXT_AttHoehe1DecPlaces = New System.Windows.Forms.TextBox()
        Me.COMB_AttName_Hoehe1 = New System.Windows.Forms.ComboBox()
        Me.COMB_BlockNames = New System.Windows.Forms.ComboBox()
        Me.TXT_AttHoehe2DecPlaces = New System.Windows.Forms.TextBox()
        Me.COMB_AttName_Hoehe2 = New System.Windows.Forms.ComboBox()
        Me.TXT_AttHoeheDiffDecPlaces = New System.Windows.Forms.TextBox()
        Me.COMB_AttName_HoeheDiff = New System.Windows.Forms.ComboBox()
        Me.CHK_LabelOnInterval = New System.Windows.Forms.CheckBox()
        Me.CHK_LabelOnAlignmentPI = New System.Windows.Forms.CheckBox()
        Me.CHK_DeletePreviousObjects = New System.Windows.Forms.CheckBox()
        Me.TXT_LabelIntervalStart = New System.Windows.Forms.TextBox()
        Me.TXT_LabelIntervalDist = New System.Windows.Forms.TextBox()
        Me.CHK_LabelOnIntervalUseStartDist = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TXT_HelpInfo = New System.Windows.Forms.TextBox()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.CMD_Start = New System.Windows.Forms.Button()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StatBar.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatBar
        '
        Me.StatBar.AllowMerge = False
        Me.StatBar.Enabled = False
        Me.StatBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatBar_ProductName, Me.StatBar_ModuleName, Me.StatBar_Activity, Me.StatBar_ProductVersion, Me.StatBar_Copyright})
        Me.StatBar.Location = New System.Drawing.Point(0, 409)
        Me.StatBar.Name = "StatBar"
        Me.StatBar.Size = New System.Drawing.Size(838, 22)
        Me.StatBar.TabIndex = 10
        '
        'StatBar_ProductName
        '
        Me.StatBar_ProductName.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatBar_ProductName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatBar_ProductName.Name = "StatBar_ProductName"
        Me.StatBar_ProductName.Size = New System.Drawing.Size(4, 17)
        '
        'StatBar_ModuleName
        '
        Me.StatBar_ModuleName.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatBar_ModuleName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatBar_ModuleName.Name = "StatBar_ModuleName"
        Me.StatBar_ModuleName.Size = New System.Drawing.Size(4, 17)
        '
        'StatBar_Activity
        '
        Me.StatBar_Activity.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatBar_Activity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatBar_Activity.Name = "StatBar_Activity"
        Me.StatBar_Activity.Size = New System.Drawing.Size(811, 17)
        Me.StatBar_Activity.Spring = True
        '
        'StatBar_ProductVersion
        '
        Me.StatBar_ProductVersion.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatBar_ProductVersion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatBar_ProductVersion.Name = "StatBar_ProductVersion"
        Me.StatBar_ProductVersion.Size = New System.Drawing.Size(4, 17)
        '
        'StatBar_Copyright
        '
        Me.StatBar_Copyright.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatBar_Copyright.Name = "StatBar_Copyright"
        Me.StatBar_Copyright.Size = New System.Drawing.Size(0, 17)
        '
        'TTMain
        '
        '
        'COMB_CivilAchsen
        '
        Me.COMB_CivilAchsen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_CivilAchsen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_CivilAchsen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_CivilAchsen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_CivilAchsen.FormattingEnabled = True
        Me.COMB_CivilAchsen.IntegralHeight = False
        Me.COMB_CivilAchsen.ItemHeight = 13
        Me.COMB_CivilAchsen.Items.AddRange(New Object() {"allgemein", "Symbole", "Signatur", "Bemassung", "Geländemodell", "Profile/Schnitte", "Verkehr", "Verkehr - Datenbankinterface"})
        Me.COMB_CivilAchsen.Location = New System.Drawing.Point(0, 0)
        Me.COMB_CivilAchsen.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_CivilAchsen.Name = "COMB_CivilAchsen"
        Me.COMB_CivilAchsen.Size = New System.Drawing.Size(780, 21)
        Me.COMB_CivilAchsen.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_CivilAchsen, "Liste der in der aktuellen Zeichnung vorhandenen Achsen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Die gewünschte auswähle" &
        "n, damit darunter die zuge-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "hörigen Querprofilliniengruppen angezeigt werden.")
        '
        'COMB_HeightSource1
        '
        Me.COMB_HeightSource1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_HeightSource1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_HeightSource1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_HeightSource1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_HeightSource1.FormattingEnabled = True
        Me.COMB_HeightSource1.IntegralHeight = False
        Me.COMB_HeightSource1.ItemHeight = 13
        Me.COMB_HeightSource1.Items.AddRange(New Object() {"allgemein", "Symbole", "Signatur", "Bemassung", "Geländemodell", "Profile/Schnitte", "Verkehr", "Verkehr - Datenbankinterface"})
        Me.COMB_HeightSource1.Location = New System.Drawing.Point(0, 0)
        Me.COMB_HeightSource1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_HeightSource1.Name = "COMB_HeightSource1"
        Me.COMB_HeightSource1.Size = New System.Drawing.Size(780, 21)
        Me.COMB_HeightSource1.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_HeightSource1, "Liste der vorhandenen DGM's und Längsschnitte für Höhe 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das gewünschte Eleme" &
        "nt für Höhen-Info 1 auswählen.")
        '
        'COMB_HeightSource2
        '
        Me.COMB_HeightSource2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_HeightSource2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_HeightSource2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_HeightSource2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_HeightSource2.FormattingEnabled = True
        Me.COMB_HeightSource2.IntegralHeight = False
        Me.COMB_HeightSource2.ItemHeight = 13
        Me.COMB_HeightSource2.Items.AddRange(New Object() {"allgemein", "Symbole", "Signatur", "Bemassung", "Geländemodell", "Profile/Schnitte", "Verkehr", "Verkehr - Datenbankinterface"})
        Me.COMB_HeightSource2.Location = New System.Drawing.Point(0, 0)
        Me.COMB_HeightSource2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_HeightSource2.Name = "COMB_HeightSource2"
        Me.COMB_HeightSource2.Size = New System.Drawing.Size(780, 21)
        Me.COMB_HeightSource2.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_HeightSource2, "Liste der vorhandenen DGM's und Längsschnitte für Höhe 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das gewünschte Eleme" &
        "nt für Höhen-Info 1 auswählen.")
        '
        'TXT_AttStationierungDecPlaces
        '
        Me.TXT_AttStationierungDecPlaces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_AttStationierungDecPlaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AttStationierungDecPlaces.Location = New System.Drawing.Point(800, 107)
        Me.TXT_AttStationierungDecPlaces.Name = "TXT_AttStationierungDecPlaces"
        Me.TXT_AttStationierungDecPlaces.Size = New System.Drawing.Size(29, 20)
        Me.TXT_AttStationierungDecPlaces.TabIndex = 37
        Me.TXT_AttStationierungDecPlaces.Text = "2"
        Me.TXT_AttStationierungDecPlaces.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_AttStationierungDecPlaces, "Anzahl der Dezimalstellen - Höhenangabe")
        '
        'COMB_AttName_Stationierung
        '
        Me.COMB_AttName_Stationierung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AttName_Stationierung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AttName_Stationierung.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AttName_Stationierung.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AttName_Stationierung.FormattingEnabled = True
        Me.COMB_AttName_Stationierung.IntegralHeight = False
        Me.COMB_AttName_Stationierung.ItemHeight = 13
        Me.COMB_AttName_Stationierung.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AttName_Stationierung.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AttName_Stationierung.Name = "COMB_AttName_Stationierung"
        Me.COMB_AttName_Stationierung.Size = New System.Drawing.Size(572, 21)
        Me.COMB_AttName_Stationierung.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_AttName_Stationierung, "Attribut innerhalb des Blocks auswählen, in welchem der " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wert für den Abstand zu" &
        "r Achse eingetragen werden soll.")
        '
        'TXT_AttHoehe1DecPlaces
        '
        Me.TXT_AttHoehe1DecPlaces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_AttHoehe1DecPlaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AttHoehe1DecPlaces.Location = New System.Drawing.Point(800, 41)
        Me.TXT_AttHoehe1DecPlaces.Name = "TXT_AttHoehe1DecPlaces"
        Me.TXT_AttHoehe1DecPlaces.Size = New System.Drawing.Size(29, 20)
        Me.TXT_AttHoehe1DecPlaces.TabIndex = 30
        Me.TXT_AttHoehe1DecPlaces.Text = "2"
        Me.TXT_AttHoehe1DecPlaces.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_AttHoehe1DecPlaces, "Anzahl der Dezimalstellen - Höhenangabe 1")
        '
        'COMB_AttName_Hoehe1
        '
        Me.COMB_AttName_Hoehe1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AttName_Hoehe1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AttName_Hoehe1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AttName_Hoehe1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AttName_Hoehe1.FormattingEnabled = True
        Me.COMB_AttName_Hoehe1.IntegralHeight = False
        Me.COMB_AttName_Hoehe1.ItemHeight = 13
        Me.COMB_AttName_Hoehe1.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AttName_Hoehe1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AttName_Hoehe1.Name = "COMB_AttName_Hoehe1"
        Me.COMB_AttName_Hoehe1.Size = New System.Drawing.Size(572, 21)
        Me.COMB_AttName_Hoehe1.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_AttName_Hoehe1, "Attribut innerhalb des Blocks auswählen, in welchem der " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wert für die Höhe 1 einget" &
        "ragen werden soll")
        '
        'COMB_BlockNames
        '
        Me.COMB_BlockNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_BlockNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_BlockNames.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_BlockNames.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_BlockNames.FormattingEnabled = True
        Me.COMB_BlockNames.IntegralHeight = False
        Me.COMB_BlockNames.ItemHeight = 13
        Me.COMB_BlockNames.Location = New System.Drawing.Point(0, 0)
        Me.COMB_BlockNames.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_BlockNames.Name = "COMB_BlockNames"
        Me.COMB_BlockNames.Size = New System.Drawing.Size(683, 21)
        Me.COMB_BlockNames.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_BlockNames, "Blockname angeben, der die ermittelten Höhen darstellen soll")
        '
        'TXT_AttHoehe2DecPlaces
        '
        Me.TXT_AttHoehe2DecPlaces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_AttHoehe2DecPlaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AttHoehe2DecPlaces.Location = New System.Drawing.Point(800, 63)
        Me.TXT_AttHoehe2DecPlaces.Name = "TXT_AttHoehe2DecPlaces"
        Me.TXT_AttHoehe2DecPlaces.Size = New System.Drawing.Size(29, 20)
        Me.TXT_AttHoehe2DecPlaces.TabIndex = 33
        Me.TXT_AttHoehe2DecPlaces.Text = "2"
        Me.TXT_AttHoehe2DecPlaces.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_AttHoehe2DecPlaces, "Anzahl der Dezimalstellen - Höhenangabe 2")
        '
        'COMB_AttName_Hoehe2
        '
        Me.COMB_AttName_Hoehe2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AttName_Hoehe2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AttName_Hoehe2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AttName_Hoehe2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AttName_Hoehe2.FormattingEnabled = True
        Me.COMB_AttName_Hoehe2.IntegralHeight = False
        Me.COMB_AttName_Hoehe2.ItemHeight = 13
        Me.COMB_AttName_Hoehe2.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AttName_Hoehe2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AttName_Hoehe2.Name = "COMB_AttName_Hoehe2"
        Me.COMB_AttName_Hoehe2.Size = New System.Drawing.Size(572, 21)
        Me.COMB_AttName_Hoehe2.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_AttName_Hoehe2, "Attribut innerhalb des Blocks auswählen, in welchem der " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wert für die Höhe 1 einget" &
        "ragen werden soll")
        '
        'TXT_AttHoeheDiffDecPlaces
        '
        Me.TXT_AttHoeheDiffDecPlaces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_AttHoeheDiffDecPlaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AttHoeheDiffDecPlaces.Location = New System.Drawing.Point(800, 85)
        Me.TXT_AttHoeheDiffDecPlaces.Name = "TXT_AttHoeheDiffDecPlaces"
        Me.TXT_AttHoeheDiffDecPlaces.Size = New System.Drawing.Size(29, 20)
        Me.TXT_AttHoeheDiffDecPlaces.TabIndex = 36
        Me.TXT_AttHoeheDiffDecPlaces.Text = "2"
        Me.TXT_AttHoeheDiffDecPlaces.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_AttHoeheDiffDecPlaces, "Anzahl der Dezimalstellen - Höhenangabe 2")
        '
        'COMB_AttName_HoeheDiff
        '
        Me.COMB_AttName_HoeheDiff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AttName_HoeheDiff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AttName_HoeheDiff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AttName_HoeheDiff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AttName_HoeheDiff.FormattingEnabled = True
        Me.COMB_AttName_HoeheDiff.IntegralHeight = False
        Me.COMB_AttName_HoeheDiff.ItemHeight = 13
        Me.COMB_AttName_HoeheDiff.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AttName_HoeheDiff.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AttName_HoeheDiff.Name = "COMB_AttName_HoeheDiff"
        Me.COMB_AttName_HoeheDiff.Size = New System.Drawing.Size(572, 21)
        Me.COMB_AttName_HoeheDiff.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_AttName_HoeheDiff, "Attribut innerhalb des Blocks auswählen, in welchem der " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wert für die Differenz-Höh" &
        "e (Höhe 1 - Höhe 2) eingetragen werden soll")
        '
        'CHK_LabelOnInterval
        '
        Me.CHK_LabelOnInterval.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_LabelOnInterval.Location = New System.Drawing.Point(3, 40)
        Me.CHK_LabelOnInterval.Name = "CHK_LabelOnInterval"
        Me.CHK_LabelOnInterval.Size = New System.Drawing.Size(135, 18)
        Me.CHK_LabelOnInterval.TabIndex = 2
        Me.CHK_LabelOnInterval.Text = "an Interval"
        Me.TTMain.SetToolTip(Me.CHK_LabelOnInterval, "Labels an Intervall entlang der Achse setzen.")
        Me.CHK_LabelOnInterval.UseVisualStyleBackColor = True
        '
        'CHK_LabelOnAlignmentPI
        '
        Me.CHK_LabelOnAlignmentPI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_LabelOnAlignmentPI.Location = New System.Drawing.Point(3, 21)
        Me.CHK_LabelOnAlignmentPI.Name = "CHK_LabelOnAlignmentPI"
        Me.CHK_LabelOnAlignmentPI.Size = New System.Drawing.Size(135, 18)
        Me.CHK_LabelOnAlignmentPI.TabIndex = 0
        Me.CHK_LabelOnAlignmentPI.Text = "an Achshauptunkten"
        Me.TTMain.SetToolTip(Me.CHK_LabelOnAlignmentPI, "Labels an Achshauptpunkten erstellen.")
        Me.CHK_LabelOnAlignmentPI.UseVisualStyleBackColor = True
        '
        'CHK_DeletePreviousObjects
        '
        Me.CHK_DeletePreviousObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_DeletePreviousObjects.Location = New System.Drawing.Point(3, 3)
        Me.CHK_DeletePreviousObjects.Name = "CHK_DeletePreviousObjects"
        Me.CHK_DeletePreviousObjects.Size = New System.Drawing.Size(216, 18)
        Me.CHK_DeletePreviousObjects.TabIndex = 22
        Me.CHK_DeletePreviousObjects.Text = "existierende löschen"
        Me.TTMain.SetToolTip(Me.CHK_DeletePreviousObjects, "Bestehende Labels löschen vor neue Labels setzen.")
        Me.CHK_DeletePreviousObjects.UseVisualStyleBackColor = True
        '
        'TXT_LabelIntervalStart
        '
        Me.TXT_LabelIntervalStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_LabelIntervalStart.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "LastSel_IntervalStart", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_LabelIntervalStart.Location = New System.Drawing.Point(415, 39)
        Me.TXT_LabelIntervalStart.Name = "TXT_LabelIntervalStart"
        Me.TXT_LabelIntervalStart.Size = New System.Drawing.Size(108, 20)
        Me.TXT_LabelIntervalStart.TabIndex = 17
        Me.TXT_LabelIntervalStart.Text = My.MySettings.Default.LastSel_IntervalStart
        Me.TXT_LabelIntervalStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_LabelIntervalStart, "Start-Station für Intervall-Rechnung")
        '
        'TXT_LabelIntervalDist
        '
        Me.TXT_LabelIntervalDist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_LabelIntervalDist.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "AnRegelmaessigenAbstaenden_DIST", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TXT_LabelIntervalDist.Location = New System.Drawing.Point(144, 39)
        Me.TXT_LabelIntervalDist.Name = "TXT_LabelIntervalDist"
        Me.TXT_LabelIntervalDist.Size = New System.Drawing.Size(108, 20)
        Me.TXT_LabelIntervalDist.TabIndex = 16
        Me.TXT_LabelIntervalDist.Text = My.MySettings.Default.AnRegelmaessigenAbstaenden_DIST
        Me.TXT_LabelIntervalDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_LabelIntervalDist, "Intervall-Abstand")
        '
        'CHK_LabelOnIntervalUseStartDist
        '
        Me.CHK_LabelOnIntervalUseStartDist.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_LabelOnIntervalUseStartDist.Location = New System.Drawing.Point(304, 40)
        Me.CHK_LabelOnIntervalUseStartDist.Name = "CHK_LabelOnIntervalUseStartDist"
        Me.CHK_LabelOnIntervalUseStartDist.Size = New System.Drawing.Size(135, 18)
        Me.CHK_LabelOnIntervalUseStartDist.TabIndex = 40
        Me.CHK_LabelOnIntervalUseStartDist.Text = "Start bei Station:"
        Me.TTMain.SetToolTip(Me.CHK_LabelOnIntervalUseStartDist, "Wenn aktiviert, dann wird nicht an Anfang der Achse mit" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Beschriftung begonnen, so" &
        "ndern an folgender Station:")
        Me.CHK_LabelOnIntervalUseStartDist.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.TXT_HelpInfo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 325)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(838, 84)
        Me.Panel2.TabIndex = 11
        '
        'TXT_HelpInfo
        '
        Me.TXT_HelpInfo.BackColor = System.Drawing.SystemColors.Info
        Me.TXT_HelpInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TXT_HelpInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_HelpInfo.ForeColor = System.Drawing.SystemColors.GrayText
        Me.TXT_HelpInfo.Location = New System.Drawing.Point(0, 0)
        Me.TXT_HelpInfo.Multiline = True
        Me.TXT_HelpInfo.Name = "TXT_HelpInfo"
        Me.TXT_HelpInfo.ReadOnly = True
        Me.TXT_HelpInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_HelpInfo.Size = New System.Drawing.Size(836, 82)
        Me.TXT_HelpInfo.TabIndex = 1000
        Me.TXT_HelpInfo.TabStop = False
        Me.TXT_HelpInfo.Text = resources.GetString("TXT_HelpInfo.Text")
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 322)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(838, 3)
        Me.Splitter1.TabIndex = 12
        Me.Splitter1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 322)
        Me.Panel1.TabIndex = 13
        '
        'Panel9
        '
        Me.Panel9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.TXT_AttHoeheDiffDecPlaces)
        Me.Panel9.Controls.Add(Me.TXT_AttHoehe2DecPlaces)
        Me.Panel9.Controls.Add(Me.Panel13)
        Me.Panel9.Controls.Add(Me.Label10)
        Me.Panel9.Controls.Add(Me.TXT_AttStationierungDecPlaces)
        Me.Panel9.Controls.Add(Me.Panel12)
        Me.Panel9.Controls.Add(Me.Label9)
        Me.Panel9.Controls.Add(Me.Panel14)
        Me.Panel9.Controls.Add(Me.TXT_AttHoehe1DecPlaces)
        Me.Panel9.Controls.Add(Me.Panel10)
        Me.Panel9.Controls.Add(Me.Panel11)
        Me.Panel9.Controls.Add(Me.Label6)
        Me.Panel9.Controls.Add(Me.Label5)
        Me.Panel9.Controls.Add(Me.Label7)
        Me.Panel9.Controls.Add(Me.Label11)
        Me.Panel9.Location = New System.Drawing.Point(2, 159)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(832, 132)
        Me.Panel9.TabIndex = 24
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Controls.Add(Me.COMB_AttName_HoeheDiff)
        Me.Panel13.Location = New System.Drawing.Point(225, 85)
        Me.Panel13.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(574, 20)
        Me.Panel13.TabIndex = 34
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(0, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(276, 14)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Attribut für Differenzhöhe (Höhe 1 - Höhe 2)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ":"
        '
        'Panel12
        '
        Me.Panel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.COMB_AttName_Hoehe2)
        Me.Panel12.Location = New System.Drawing.Point(225, 63)
        Me.Panel12.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(574, 20)
        Me.Panel12.TabIndex = 31
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(0, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(276, 14)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "Attribut für Höhe 2:"
        '
        'Panel14
        '
        Me.Panel14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.Controls.Add(Me.COMB_AttName_Stationierung)
        Me.Panel14.Location = New System.Drawing.Point(225, 107)
        Me.Panel14.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(574, 20)
        Me.Panel14.TabIndex = 36
        '
        'Panel10
        '
        Me.Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.COMB_AttName_Hoehe1)
        Me.Panel10.Location = New System.Drawing.Point(225, 41)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(574, 20)
        Me.Panel10.TabIndex = 28
        '
        'Panel11
        '
        Me.Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.COMB_BlockNames)
        Me.Panel11.Location = New System.Drawing.Point(144, 19)
        Me.Panel11.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(685, 20)
        Me.Panel11.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(252, 14)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Blockname:"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(830, 18)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Beschriftungs-Blockeinstellungen:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(0, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(276, 14)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Attribut für Höhe 1:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(0, 111)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(276, 14)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "Attribut für Stationierung / Dezimalstellen:"
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.CHK_DeletePreviousObjects)
        Me.Panel8.Controls.Add(Me.CMD_Start)
        Me.Panel8.Location = New System.Drawing.Point(2, 294)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(832, 24)
        Me.Panel8.TabIndex = 22
        '
        'CMD_Start
        '
        Me.CMD_Start.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Start.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_Start.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CMD_Start.Location = New System.Drawing.Point(225, 1)
        Me.CMD_Start.Name = "CMD_Start"
        Me.CMD_Start.Size = New System.Drawing.Size(605, 20)
        Me.CMD_Start.TabIndex = 21
        Me.CMD_Start.Text = "S t a r t"
        Me.CMD_Start.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.TXT_LabelIntervalStart)
        Me.Panel7.Controls.Add(Me.TXT_LabelIntervalDist)
        Me.Panel7.Controls.Add(Me.CHK_LabelOnInterval)
        Me.Panel7.Controls.Add(Me.Label4)
        Me.Panel7.Controls.Add(Me.CHK_LabelOnAlignmentPI)
        Me.Panel7.Controls.Add(Me.CHK_LabelOnIntervalUseStartDist)
        Me.Panel7.Location = New System.Drawing.Point(2, 93)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(832, 63)
        Me.Panel7.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(830, 18)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Beschriftungen generieren:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Label8)
        Me.Panel6.Controls.Add(Me.Panel5)
        Me.Panel6.Controls.Add(Me.Panel3)
        Me.Panel6.Controls.Add(Me.Label3)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Controls.Add(Me.Panel4)
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Location = New System.Drawing.Point(2, 2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(832, 88)
        Me.Panel6.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(830, 18)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Quelldaten:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.COMB_HeightSource2)
        Me.Panel5.Location = New System.Drawing.Point(48, 64)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(781, 20)
        Me.Panel5.TabIndex = 12
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.COMB_CivilAchsen)
        Me.Panel3.Location = New System.Drawing.Point(48, 20)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(781, 20)
        Me.Panel3.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(-1, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 14)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Höhe 2:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(-1, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 14)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Achse:"
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.COMB_HeightSource1)
        Me.Panel4.Location = New System.Drawing.Point(48, 42)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(781, 20)
        Me.Panel4.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(-1, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 14)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Höhe 1:"
        '
        'F_Civil_AcLabelCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(838, 431)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatBar)
        Me.MinimumSize = New System.Drawing.Size(500, 470)
        Me.Name = "F_Civil_AcLabelCreate"
        Me.Text = "TORTERIO_CivilTools_AcLabelCreate"
        Me.StatBar.ResumeLayout(False)
        Me.StatBar.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatBar As StatusStrip
    Friend WithEvents StatBar_ProductName As ToolStripStatusLabel
    Friend WithEvents StatBar_ModuleName As ToolStripStatusLabel
    Friend WithEvents StatBar_Activity As ToolStripStatusLabel
    Friend WithEvents StatBar_ProductVersion As ToolStripStatusLabel
    Friend WithEvents StatBar_Copyright As ToolStripStatusLabel
    Friend WithEvents TTMain As ToolTip
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TXT_HelpInfo As TextBox
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents COMB_CivilAchsen As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel5 As Panel
    Friend WithEvents COMB_HeightSource2 As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents COMB_HeightSource1 As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Panel7 As Panel
    Friend WithEvents TXT_LabelIntervalDist As TextBox
    Friend WithEvents CHK_LabelOnInterval As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CHK_LabelOnAlignmentPI As CheckBox
    Friend WithEvents Panel8 As Panel
    Friend WithEvents CMD_Start As Button
    Friend WithEvents Panel9 As Panel
    Friend WithEvents TXT_AttStationierungDecPlaces As TextBox
    Friend WithEvents Panel14 As Panel
    Friend WithEvents COMB_AttName_Stationierung As ComboBox
    Friend WithEvents TXT_AttHoehe1DecPlaces As TextBox
    Friend WithEvents Panel10 As Panel
    Friend WithEvents COMB_AttName_Hoehe1 As ComboBox
    Friend WithEvents Panel11 As Panel
    Friend WithEvents COMB_BlockNames As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents TXT_AttHoehe2DecPlaces As TextBox
    Friend WithEvents Panel12 As Panel
    Friend WithEvents COMB_AttName_Hoehe2 As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TXT_AttHoeheDiffDecPlaces As TextBox
    Friend WithEvents Panel13 As Panel
    Friend WithEvents COMB_AttName_HoeheDiff As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents CHK_DeletePreviousObjects As CheckBox
    Friend WithEvents TXT_LabelIntervalStart As TextBox
    Friend WithEvents CHK_LabelOnIntervalUseStartDist As CheckBox
End Class
