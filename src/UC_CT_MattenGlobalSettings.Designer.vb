<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UC_CT_MattenGlobalSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PAN_Dist01 = New System.Windows.Forms.Panel()
        Me.PAN_GlobalSettings = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.L_VersionInformation = New System.Windows.Forms.Label()
        Me.PG_AppGlobal = New System.Windows.Forms.PropertyGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PAN_GlobalSettings.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_Dist01
        '
        Me.PAN_Dist01.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Dist01.Location = New System.Drawing.Point(0, 0)
        Me.PAN_Dist01.Name = "PAN_Dist01"
        Me.PAN_Dist01.Size = New System.Drawing.Size(550, 3)
        Me.PAN_Dist01.TabIndex = 1
        '
        'PAN_GlobalSettings
        '
        Me.PAN_GlobalSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_GlobalSettings.Controls.Add(Me.Panel1)
        Me.PAN_GlobalSettings.Controls.Add(Me.PG_AppGlobal)
        Me.PAN_GlobalSettings.Controls.Add(Me.Label1)
        Me.PAN_GlobalSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_GlobalSettings.Location = New System.Drawing.Point(0, 3)
        Me.PAN_GlobalSettings.Name = "PAN_GlobalSettings"
        Me.PAN_GlobalSettings.Size = New System.Drawing.Size(550, 476)
        Me.PAN_GlobalSettings.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.L_VersionInformation)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 458)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(548, 16)
        Me.Panel1.TabIndex = 70
        '
        'L_VersionInformation
        '
        Me.L_VersionInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.L_VersionInformation.Location = New System.Drawing.Point(0, 0)
        Me.L_VersionInformation.Name = "L_VersionInformation"
        Me.L_VersionInformation.Size = New System.Drawing.Size(548, 16)
        Me.L_VersionInformation.TabIndex = 0
        Me.L_VersionInformation.Text = "Version: "
        '
        'PG_AppGlobal
        '
        Me.PG_AppGlobal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_AppGlobal.Location = New System.Drawing.Point(1, 19)
        Me.PG_AppGlobal.Name = "PG_AppGlobal"
        Me.PG_AppGlobal.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.PG_AppGlobal.Size = New System.Drawing.Size(546, 436)
        Me.PG_AppGlobal.TabIndex = 69
        Me.PG_AppGlobal.ToolbarVisible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(548, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "EIGENSCHAFTEN GLOBAL"
        '
        'UC_CT_MattenGlobalSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PAN_GlobalSettings)
        Me.Controls.Add(Me.PAN_Dist01)
        Me.Name = "UC_CT_MattenGlobalSettings"
        Me.Size = New System.Drawing.Size(550, 479)
        Me.PAN_GlobalSettings.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PAN_Dist01 As Panel
    Friend WithEvents PAN_GlobalSettings As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents L_VersionInformation As Label
    Friend WithEvents PG_AppGlobal As PropertyGrid
End Class
