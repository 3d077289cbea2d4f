Partial Class frmStatus
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuWarning95 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuWarning50 As System.Windows.Forms.MenuItem
    Friend WithEvents PrgSpace As System.Windows.Forms.ProgressBar
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuWarning90 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity100 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity20 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWarning As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWarning80 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity80 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWarning85 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity40 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpacity10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWarning100 As System.Windows.Forms.MenuItem
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStatus))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
		Me.PrgSpace = New System.Windows.Forms.ProgressBar
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.mnuOpacity = New System.Windows.Forms.MenuItem
		Me.mnuOpacity100 = New System.Windows.Forms.MenuItem
		Me.mnuOpacity80 = New System.Windows.Forms.MenuItem
		Me.mnuOpacity50 = New System.Windows.Forms.MenuItem
		Me.mnuOpacity40 = New System.Windows.Forms.MenuItem
		Me.mnuOpacity20 = New System.Windows.Forms.MenuItem
		Me.mnuOpacity10 = New System.Windows.Forms.MenuItem
		Me.mnuWarning = New System.Windows.Forms.MenuItem
		Me.mnuWarning100 = New System.Windows.Forms.MenuItem
		Me.mnuWarning95 = New System.Windows.Forms.MenuItem
		Me.mnuWarning90 = New System.Windows.Forms.MenuItem
		Me.mnuWarning85 = New System.Windows.Forms.MenuItem
		Me.mnuWarning80 = New System.Windows.Forms.MenuItem
		Me.mnuWarning50 = New System.Windows.Forms.MenuItem
		Me.mnuExit = New System.Windows.Forms.MenuItem
		Me.mnuAbout = New System.Windows.Forms.MenuItem
		Me.SuspendLayout()
		'
		'tmrRefresh
		'
		Me.tmrRefresh.Enabled = True
		Me.tmrRefresh.Interval = 500
		'
		'PrgSpace
		'
		Me.PrgSpace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
		    Or System.Windows.Forms.AnchorStyles.Left) _
		    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.PrgSpace.Location = New System.Drawing.Point(8, 8)
		Me.PrgSpace.Name = "PrgSpace"
		Me.PrgSpace.Size = New System.Drawing.Size(248, 16)
		Me.PrgSpace.TabIndex = 1
		'
		'ContextMenu1
		'
		Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpacity, Me.mnuWarning, Me.mnuAbout, Me.mnuExit})
		'
		'mnuOpacity
		'
		Me.mnuOpacity.Index = 0
		Me.mnuOpacity.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpacity100, Me.mnuOpacity80, Me.mnuOpacity50, Me.mnuOpacity40, Me.mnuOpacity20, Me.mnuOpacity10})
		Me.mnuOpacity.Text = "Opacity"
		'
		'mnuOpacity100
		'
		Me.mnuOpacity100.Checked = True
		Me.mnuOpacity100.Index = 0
		Me.mnuOpacity100.Text = "100%"
		'
		'mnuOpacity80
		'
		Me.mnuOpacity80.Index = 1
		Me.mnuOpacity80.Text = "80%"
		'
		'mnuOpacity50
		'
		Me.mnuOpacity50.Index = 2
		Me.mnuOpacity50.Text = "50%"
		'
		'mnuOpacity40
		'
		Me.mnuOpacity40.Index = 3
		Me.mnuOpacity40.Text = "40%"
		'
		'mnuOpacity20
		'
		Me.mnuOpacity20.Index = 4
		Me.mnuOpacity20.Text = "20%"
		'
		'mnuOpacity10
		'
		Me.mnuOpacity10.Index = 5
		Me.mnuOpacity10.Text = "10%"
		'
		'mnuWarning
		'
		Me.mnuWarning.Index = 1
		Me.mnuWarning.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWarning100, Me.mnuWarning95, Me.mnuWarning90, Me.mnuWarning85, Me.mnuWarning80, Me.mnuWarning50})
		Me.mnuWarning.Text = "Warning at"
		'
		'mnuWarning100
		'
		Me.mnuWarning100.Index = 0
		Me.mnuWarning100.Text = "Never"
		'
		'mnuWarning95
		'
		Me.mnuWarning95.Checked = True
		Me.mnuWarning95.Index = 1
		Me.mnuWarning95.Text = "5%"
		'
		'mnuWarning90
		'
		Me.mnuWarning90.Index = 2
		Me.mnuWarning90.Text = "10%"
		'
		'mnuWarning85
		'
		Me.mnuWarning85.Index = 3
		Me.mnuWarning85.Text = "15%"
		'
		'mnuWarning80
		'
		Me.mnuWarning80.Index = 4
		Me.mnuWarning80.Text = "20%"
		'
		'mnuWarning50
		'
		Me.mnuWarning50.Index = 5
		Me.mnuWarning50.Text = "50%"
		'
		'mnuExit
		'
		Me.mnuExit.DefaultItem = True
		Me.mnuExit.Index = 3
		Me.mnuExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
		Me.mnuExit.Text = "Exit"
		'
		'mnuAbout
		'
		Me.mnuAbout.Index = 2
		Me.mnuAbout.Text = "About.."
		'
		'frmStatus
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(264, 32)
		Me.ContextMenu = Me.ContextMenu1
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PrgSpace})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 19)
		Me.MaximizeBox = False
		Me.Name = "frmStatus"
		Me.ShowInTaskbar = False
		Me.Text = "Free space"
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
