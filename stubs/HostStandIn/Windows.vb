' Stand-in for the host CAD program's API (not the real library): palette window and colour dialog.
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Windows

    Public Enum DockSides
        None = 0
        Right = 2
    End Enum

    ' A top-level window of the host UI, backed by a WinForms form.
    Public Class Window
        Implements IDisposable

        Friend ReadOnly Form As New Form

        Public Property Visible As Boolean
            Get
                Return Not Form.IsDisposed AndAlso Form.Visible
            End Get
            Set(value As Boolean)
                If value Then Form.Show() Else Form.Hide()
            End Set
        End Property

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Form.IsDisposed
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Form.Dispose()
        End Sub
    End Class

    ' A tool window showing each added control on its own tab. Closing it only hides it.
    Public Class PaletteSet
        Inherits Window

        Private ReadOnly mTabs As New TabControl With {.Dock = DockStyle.Fill}
        Private mDock As DockSides = DockSides.None

        ''' <summary>
        ''' The toolId argument is dropped here; in AutoCAD the palette set's GUID is the key under
        ''' which its position and size are saved and restored between sessions.
        ''' </summary>
        Public Sub New(name As String, toolId As Guid)
            Form.Text = name
            Form.FormBorderStyle = FormBorderStyle.SizableToolWindow
            Form.ShowInTaskbar = False
            Form.Controls.Add(mTabs)
            AddHandler Form.FormClosing, Sub(s, e)
                                             If e.CloseReason = CloseReason.UserClosing Then
                                                 e.Cancel = True
                                                 Form.Hide()
                                             End If
                                         End Sub
        End Sub

        Public Property MinimumSize As System.Drawing.Size
            Get
                Return Form.MinimumSize
            End Get
            Set(value As System.Drawing.Size)
                Form.MinimumSize = value
            End Set
        End Property

        ' A window docked right sits at the right edge of the screen's working area.
        Public Property Dock As DockSides
            Get
                Return mDock
            End Get
            Set(value As DockSides)
                mDock = value
                If value = DockSides.Right Then
                    Dim area = Screen.PrimaryScreen.WorkingArea
                    Form.StartPosition = FormStartPosition.Manual
                    Form.Bounds = New System.Drawing.Rectangle(area.Right - Form.Width, area.Top, Form.Width, area.Height)
                End If
            End Set
        End Property

        Public Function Add(name As String, control As Control) As Object
            Dim page As New TabPage(name)
            control.Dock = DockStyle.Fill
            page.Controls.Add(control)
            mTabs.TabPages.Add(page)
            Return page
        End Function

        Public Sub Activate(index As Integer)
            mTabs.SelectedIndex = index
        End Sub
    End Class

    ' The host's colour picker, shown as the plain WinForms colour dialog (always yields a true colour).
    Public Class ColorDialog

        <Flags>
        Public Enum ColorTabs
            ACITab = 1
            TrueColorTab = 2
        End Enum

        Private mTabs As ColorTabs = ColorTabs.ACITab Or ColorTabs.TrueColorTab

        Public Property Color As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)

        ''' <summary>
        ''' This is kept but never read here, so the dialog offers no ByBlock or ByLayer choice; in
        ''' AutoCAD, setting it adds those two buttons to the colour dialog.
        ''' </summary>
        Public Property IncludeByBlockByLayer As Boolean

        Public Sub SetDialogTabs(tabs As ColorTabs)
            mTabs = tabs
        End Sub

        Public Function ShowModal() As Boolean?
            Using dlg As New System.Windows.Forms.ColorDialog With {.FullOpen = (mTabs And ColorTabs.TrueColorTab) <> 0}
                If Color IsNot Nothing Then dlg.Color = Color.ToDrawingColor()
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                Color = Autodesk.AutoCAD.Colors.Color.FromRgb(dlg.Color.R, dlg.Color.G, dlg.Color.B)
                Return True
            End Using
        End Function
    End Class

End Namespace
