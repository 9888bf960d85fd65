<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Civil_IntPntCreate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Civil_IntPntCreate))
        Me.StatBar = New System.Windows.Forms.StatusStrip()
        Me.StatBar_ProductName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_ModuleName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_Activity = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_ProductVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatBar_Copyright = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TXT_HelpInfo = New System.Windows.Forms.TextBox()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TXT_DeltaHeight = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PAN_DestOutput_AsCivilPnt = New System.Windows.Forms.Panel()
        Me.TXT_CivilPointDescription = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PAN_DestOutput_AsBlock = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.COMB_DestBlockNames = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_AttFill_DecPlaces = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.COMB_AttName_Hoehe = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.COMB_DestObjectType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.COMB_DestLayerNames = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.CMD_Start = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.COMB_DgmNames = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TTMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatBar.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PAN_DestOutput_AsCivilPnt.SuspendLayout()
        Me.PAN_DestOutput_AsBlock.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatBar
        '
        Me.StatBar.AllowMerge = False
        Me.StatBar.Enabled = False
        Me.StatBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatBar_ProductName, Me.StatBar_ModuleName, Me.StatBar_Activity, Me.StatBar_ProductVersion, Me.StatBar_Copyright})
        Me.StatBar.Location = New System.Drawing.Point(0, 396)
        Me.StatBar.Name = "StatBar"
        Me.StatBar.Size = New System.Drawing.Size(746, 22)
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
        Me.StatBar_Activity.Size = New System.Drawing.Size(719, 17)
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
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.TXT_HelpInfo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 221)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(746, 175)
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
        Me.TXT_HelpInfo.Size = New System.Drawing.Size(744, 173)
        Me.TXT_HelpInfo.TabIndex = 1000
        Me.TXT_HelpInfo.TabStop = False
        Me.TXT_HelpInfo.Text = resources.GetString("TXT_HelpInfo.Text")
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 218)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(746, 3)
        Me.Splitter1.TabIndex = 12
        Me.Splitter1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.TXT_DeltaHeight)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.PAN_DestOutput_AsCivilPnt)
        Me.Panel1.Controls.Add(Me.PAN_DestOutput_AsBlock)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(746, 218)
        Me.Panel1.TabIndex = 13
        '
        'TXT_DeltaHeight
        '
        Me.TXT_DeltaHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_DeltaHeight.Location = New System.Drawing.Point(150, 86)
        Me.TXT_DeltaHeight.Name = "TXT_DeltaHeight"
        Me.TXT_DeltaHeight.Size = New System.Drawing.Size(51, 20)
        Me.TXT_DeltaHeight.TabIndex = 38
        Me.TXT_DeltaHeight.Text = "0.00"
        Me.TXT_DeltaHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TTMain.SetToolTip(Me.TXT_DeltaHeight, "Angabe einer Höhendifferenz zu Höhe von DGM." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sollte das Punktobjekt z.B." & _
        " 0.6m unter Geländehöhe" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "erstellt werden, dann ist hier -0.60 einzutragen.")
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(23, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(132, 14)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Ziel-Abstand von DGM:"
        '
        'PAN_DestOutput_AsCivilPnt
        '
        Me.PAN_DestOutput_AsCivilPnt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_DestOutput_AsCivilPnt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_DestOutput_AsCivilPnt.Controls.Add(Me.TXT_CivilPointDescription)
        Me.PAN_DestOutput_AsCivilPnt.Controls.Add(Me.Label6)
        Me.PAN_DestOutput_AsCivilPnt.Location = New System.Drawing.Point(150, 159)
        Me.PAN_DestOutput_AsCivilPnt.Name = "PAN_DestOutput_AsCivilPnt"
        Me.PAN_DestOutput_AsCivilPnt.Size = New System.Drawing.Size(593, 24)
        Me.PAN_DestOutput_AsCivilPnt.TabIndex = 37
        '
        'TXT_CivilPointDescription
        '
        Me.TXT_CivilPointDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_CivilPointDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_CivilPointDescription.Location = New System.Drawing.Point(127, 1)
        Me.TXT_CivilPointDescription.Name = "TXT_CivilPointDescription"
        Me.TXT_CivilPointDescription.Size = New System.Drawing.Size(463, 20)
        Me.TXT_CivilPointDescription.TabIndex = 30
        Me.TTMain.SetToolTip(Me.TXT_CivilPointDescription, "Kurzbeschreibung für Civil-Punkt.")
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(135, 14)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Punktbeschreibung:"
        '
        'PAN_DestOutput_AsBlock
        '
        Me.PAN_DestOutput_AsBlock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_DestOutput_AsBlock.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Panel5)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Label3)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.TXT_AttFill_DecPlaces)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Label9)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Panel7)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Label5)
        Me.PAN_DestOutput_AsBlock.Controls.Add(Me.Label4)
        Me.PAN_DestOutput_AsBlock.Location = New System.Drawing.Point(150, 112)
        Me.PAN_DestOutput_AsBlock.Name = "PAN_DestOutput_AsBlock"
        Me.PAN_DestOutput_AsBlock.Size = New System.Drawing.Size(593, 45)
        Me.PAN_DestOutput_AsBlock.TabIndex = 36
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.COMB_DestBlockNames)
        Me.Panel5.Location = New System.Drawing.Point(76, 1)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(514, 20)
        Me.Panel5.TabIndex = 23
        '
        'COMB_DestBlockNames
        '
        Me.COMB_DestBlockNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_DestBlockNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_DestBlockNames.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_DestBlockNames.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_DestBlockNames.FormattingEnabled = True
        Me.COMB_DestBlockNames.IntegralHeight = False
        Me.COMB_DestBlockNames.ItemHeight = 13
        Me.COMB_DestBlockNames.Location = New System.Drawing.Point(0, 0)
        Me.COMB_DestBlockNames.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_DestBlockNames.Name = "COMB_DestBlockNames"
        Me.COMB_DestBlockNames.Size = New System.Drawing.Size(512, 21)
        Me.COMB_DestBlockNames.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_DestBlockNames, "Blockname angeben, der die ermittelten Werte darstellen soll")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 14)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Blockname:"
        '
        'TXT_AttFill_DecPlaces
        '
        Me.TXT_AttFill_DecPlaces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_AttFill_DecPlaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AttFill_DecPlaces.Location = New System.Drawing.Point(570, 22)
        Me.TXT_AttFill_DecPlaces.Name = "TXT_AttFill_DecPlaces"
        Me.TXT_AttFill_DecPlaces.Size = New System.Drawing.Size(20, 20)
        Me.TXT_AttFill_DecPlaces.TabIndex = 20
        Me.TXT_AttFill_DecPlaces.Text = "2"
        Me.TXT_AttFill_DecPlaces.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TTMain.SetToolTip(Me.TXT_AttFill_DecPlaces, "Anzahl der Dezimalstellen für die Höhenangaben.")
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Location = New System.Drawing.Point(507, 26)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 14)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "Dez.stellen:"
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.COMB_AttName_Hoehe)
        Me.Panel7.Location = New System.Drawing.Point(127, 22)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(366, 20)
        Me.Panel7.TabIndex = 25
        '
        'COMB_AttName_Hoehe
        '
        Me.COMB_AttName_Hoehe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AttName_Hoehe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AttName_Hoehe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AttName_Hoehe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AttName_Hoehe.FormattingEnabled = True
        Me.COMB_AttName_Hoehe.IntegralHeight = False
        Me.COMB_AttName_Hoehe.ItemHeight = 13
        Me.COMB_AttName_Hoehe.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AttName_Hoehe.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AttName_Hoehe.Name = "COMB_AttName_Hoehe"
        Me.COMB_AttName_Hoehe.Size = New System.Drawing.Size(364, 21)
        Me.COMB_AttName_Hoehe.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_AttName_Hoehe, "Attribut innerhalb des Blocks auswählen, in welchem der " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wert für Höhe (Punkthöhe)" & _
        " eingetragen werden soll.")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(86, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 14)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Höhe:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(0, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 14)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Attributsfüllung:"
        '
        'Panel10
        '
        Me.Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.COMB_DestObjectType)
        Me.Panel10.Location = New System.Drawing.Point(150, 65)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(593, 20)
        Me.Panel10.TabIndex = 34
        '
        'COMB_DestObjectType
        '
        Me.COMB_DestObjectType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_DestObjectType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_DestObjectType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_DestObjectType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_DestObjectType.FormattingEnabled = True
        Me.COMB_DestObjectType.IntegralHeight = False
        Me.COMB_DestObjectType.ItemHeight = 13
        Me.COMB_DestObjectType.Items.AddRange(New Object() {"AutoCAD Blöcke", "Civil 3D Punkte"})
        Me.COMB_DestObjectType.Location = New System.Drawing.Point(0, 0)
        Me.COMB_DestObjectType.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_DestObjectType.Name = "COMB_DestObjectType"
        Me.COMB_DestObjectType.Size = New System.Drawing.Size(591, 21)
        Me.COMB_DestObjectType.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_DestObjectType, "Objekttyp, der zu erstellen ist (Civil-Punkt oder AutoCAD-Block)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Die Erstellu" & _
        "ng von Civil-Punkten ist erst ab 2013 verfügbar.")
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(23, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(232, 14)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Ziel-Objekttyp:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(252, 14)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Objekterstellung:"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.COMB_DestLayerNames)
        Me.Panel3.Location = New System.Drawing.Point(150, 44)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(593, 20)
        Me.Panel3.TabIndex = 21
        '
        'COMB_DestLayerNames
        '
        Me.COMB_DestLayerNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_DestLayerNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_DestLayerNames.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_DestLayerNames.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_DestLayerNames.FormattingEnabled = True
        Me.COMB_DestLayerNames.IntegralHeight = False
        Me.COMB_DestLayerNames.ItemHeight = 13
        Me.COMB_DestLayerNames.Location = New System.Drawing.Point(0, 0)
        Me.COMB_DestLayerNames.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_DestLayerNames.Name = "COMB_DestLayerNames"
        Me.COMB_DestLayerNames.Size = New System.Drawing.Size(591, 21)
        Me.COMB_DestLayerNames.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_DestLayerNames, "Layername angeben, auf welchem die Punktobjekte " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Civil-Punkt bzw. AutoCAD-Block) e" & _
        "rstellt werden sollen.")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(23, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 14)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Ziel-Layer:"
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.CMD_Start)
        Me.Panel6.Location = New System.Drawing.Point(2, 191)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(741, 24)
        Me.Panel6.TabIndex = 20
        '
        'CMD_Start
        '
        Me.CMD_Start.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Start.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CMD_Start.Location = New System.Drawing.Point(147, 1)
        Me.CMD_Start.Name = "CMD_Start"
        Me.CMD_Start.Size = New System.Drawing.Size(592, 20)
        Me.CMD_Start.TabIndex = 21
        Me.CMD_Start.Text = "S t a r t"
        Me.CMD_Start.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.COMB_DgmNames)
        Me.Panel4.Location = New System.Drawing.Point(150, 4)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(593, 20)
        Me.Panel4.TabIndex = 10
        '
        'COMB_DgmNames
        '
        Me.COMB_DgmNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_DgmNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_DgmNames.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_DgmNames.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_DgmNames.FormattingEnabled = True
        Me.COMB_DgmNames.IntegralHeight = False
        Me.COMB_DgmNames.ItemHeight = 13
        Me.COMB_DgmNames.Location = New System.Drawing.Point(0, 0)
        Me.COMB_DgmNames.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_DgmNames.Name = "COMB_DgmNames"
        Me.COMB_DgmNames.Size = New System.Drawing.Size(591, 21)
        Me.COMB_DgmNames.TabIndex = 0
        Me.TTMain.SetToolTip(Me.COMB_DgmNames, "DGM wählen, aus welchem die Höhen zu ermitteln sind.")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(252, 14)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Trianguliertes DGM:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(202, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(36, 14)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "m"
        '
        'F_Civil_IntPntCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(746, 418)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatBar)
        Me.Name = "F_Civil_IntPntCreate"
        Me.Text = "TORTERIO_CivilTools: IntPntCreate"
        Me.StatBar.ResumeLayout(False)
        Me.StatBar.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PAN_DestOutput_AsCivilPnt.ResumeLayout(False)
        Me.PAN_DestOutput_AsCivilPnt.PerformLayout()
        Me.PAN_DestOutput_AsBlock.ResumeLayout(False)
        Me.PAN_DestOutput_AsBlock.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StatBar_ProductName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatBar_ModuleName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatBar_Activity As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatBar_ProductVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatBar_Copyright As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TXT_HelpInfo As System.Windows.Forms.TextBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents COMB_DgmNames As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TTMain As System.Windows.Forms.ToolTip
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CMD_Start As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents COMB_DestLayerNames As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents COMB_AttName_Hoehe As System.Windows.Forms.ComboBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents COMB_DestBlockNames As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TXT_AttFill_DecPlaces As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents COMB_DestObjectType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PAN_DestOutput_AsBlock As System.Windows.Forms.Panel
    Friend WithEvents PAN_DestOutput_AsCivilPnt As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TXT_CivilPointDescription As System.Windows.Forms.TextBox
    Friend WithEvents TXT_DeltaHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
