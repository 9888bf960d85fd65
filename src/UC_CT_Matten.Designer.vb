<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UC_CT_Matten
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
        Me.L_Surface = New System.Windows.Forms.Label()
        Me.COMB_Surfaces = New System.Windows.Forms.ComboBox()
        Me.L_IDGroup = New System.Windows.Forms.Label()
        Me.TXT_IDGroup = New System.Windows.Forms.TextBox()
        Me.L_IDCounter_NextValue = New System.Windows.Forms.Label()
        Me.TXT_IDCounter_NextValue = New System.Windows.Forms.TextBox()
        Me.L_IDCounter_Format = New System.Windows.Forms.Label()
        Me.TXT_IDCounter_Format = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PG_BaseBlock = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        '
        'L_Surface
        '
        Me.L_Surface.Location = New System.Drawing.Point(3, 6)
        Me.L_Surface.Name = "L_Surface"
        Me.L_Surface.Size = New System.Drawing.Size(140, 13)
        Me.L_Surface.TabIndex = 0
        Me.L_Surface.Text = "DGM:"
        '
        'COMB_Surfaces
        '
        Me.COMB_Surfaces.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_Surfaces.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_Surfaces.Location = New System.Drawing.Point(146, 3)
        Me.COMB_Surfaces.Name = "COMB_Surfaces"
        Me.COMB_Surfaces.Size = New System.Drawing.Size(401, 21)
        Me.COMB_Surfaces.TabIndex = 1
        '
        'L_IDGroup
        '
        Me.L_IDGroup.Location = New System.Drawing.Point(3, 33)
        Me.L_IDGroup.Name = "L_IDGroup"
        Me.L_IDGroup.Size = New System.Drawing.Size(140, 13)
        Me.L_IDGroup.TabIndex = 2
        Me.L_IDGroup.Text = "Rollen-ID Gruppe:"
        '
        'TXT_IDGroup
        '
        Me.TXT_IDGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IDGroup.Location = New System.Drawing.Point(146, 30)
        Me.TXT_IDGroup.Name = "TXT_IDGroup"
        Me.TXT_IDGroup.Size = New System.Drawing.Size(401, 20)
        Me.TXT_IDGroup.TabIndex = 3
        '
        'L_IDCounter_NextValue
        '
        Me.L_IDCounter_NextValue.Location = New System.Drawing.Point(3, 59)
        Me.L_IDCounter_NextValue.Name = "L_IDCounter_NextValue"
        Me.L_IDCounter_NextValue.Size = New System.Drawing.Size(140, 13)
        Me.L_IDCounter_NextValue.TabIndex = 4
        Me.L_IDCounter_NextValue.Text = "Rollen-ID nächster Wert:"
        '
        'TXT_IDCounter_NextValue
        '
        Me.TXT_IDCounter_NextValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IDCounter_NextValue.Location = New System.Drawing.Point(146, 56)
        Me.TXT_IDCounter_NextValue.Name = "TXT_IDCounter_NextValue"
        Me.TXT_IDCounter_NextValue.Size = New System.Drawing.Size(401, 20)
        Me.TXT_IDCounter_NextValue.TabIndex = 5
        '
        'L_IDCounter_Format
        '
        Me.L_IDCounter_Format.Location = New System.Drawing.Point(3, 85)
        Me.L_IDCounter_Format.Name = "L_IDCounter_Format"
        Me.L_IDCounter_Format.Size = New System.Drawing.Size(140, 13)
        Me.L_IDCounter_Format.TabIndex = 6
        Me.L_IDCounter_Format.Text = "Rollen-ID Format:"
        '
        'TXT_IDCounter_Format
        '
        Me.TXT_IDCounter_Format.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_IDCounter_Format.Location = New System.Drawing.Point(146, 82)
        Me.TXT_IDCounter_Format.Name = "TXT_IDCounter_Format"
        Me.TXT_IDCounter_Format.Size = New System.Drawing.Size(401, 20)
        Me.TXT_IDCounter_Format.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label1.Location = New System.Drawing.Point(0, 108)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(550, 18)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "EIGENSCHAFTEN BASISBLOCK"
        '
        'PG_BaseBlock
        '
        Me.PG_BaseBlock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_BaseBlock.Location = New System.Drawing.Point(1, 127)
        Me.PG_BaseBlock.Name = "PG_BaseBlock"
        Me.PG_BaseBlock.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.PG_BaseBlock.Size = New System.Drawing.Size(548, 351)
        Me.PG_BaseBlock.TabIndex = 9
        Me.PG_BaseBlock.ToolbarVisible = False
        '
        'UC_CT_Matten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PG_BaseBlock)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TXT_IDCounter_Format)
        Me.Controls.Add(Me.L_IDCounter_Format)
        Me.Controls.Add(Me.TXT_IDCounter_NextValue)
        Me.Controls.Add(Me.L_IDCounter_NextValue)
        Me.Controls.Add(Me.TXT_IDGroup)
        Me.Controls.Add(Me.L_IDGroup)
        Me.Controls.Add(Me.COMB_Surfaces)
        Me.Controls.Add(Me.L_Surface)
        Me.Name = "UC_CT_Matten"
        Me.Size = New System.Drawing.Size(550, 479)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents L_Surface As Label
    Friend WithEvents COMB_Surfaces As ComboBox
    Friend WithEvents L_IDGroup As Label
    Friend WithEvents TXT_IDGroup As TextBox
    Friend WithEvents L_IDCounter_NextValue As Label
    Friend WithEvents TXT_IDCounter_NextValue As TextBox
    Friend WithEvents L_IDCounter_Format As Label
    Friend WithEvents TXT_IDCounter_Format As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents PG_BaseBlock As PropertyGrid
End Class
