' Shows the free space of one drive, taken from the command line or defaulting to c:, in the
' window title, a progress bar and a tooltip. A timer keeps these up to date, and its tick handler
' also runs once at load. A tray icon uses the form's icon and context menu: clicking it brings
' the hidden window back, and it shows one balloon warning once the used share passes the
' threshold chosen from the menu. Menu items and the mouse wheel set window opacity. Closing only
' hides the form, so the process ends through the exit item or a failed read.
Option Strict Off
Option Explicit On 
Imports NotifyBalloon
Friend Class frmStatus

    Private sDrive As String
    ''' <summary>
    ''' Used-space percentage that must be exceeded before the warning shows; at 100 it can never
    ''' fire, since the used share cannot exceed 100.
    ''' </summary>
    Private nWarning As Integer = 95
    Private WithEvents objIcon As NotifyIconEx = New NotifyIconEx()
    ''' <summary>
    ''' Set on the first warning and never cleared, so the balloon shows at most once per run, even
    ''' if the threshold is lowered later.
    ''' </summary>
    Private bWarned As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmStatus)
    End Sub

	Private Sub frmStatus_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Drops the UI thread, which also runs the timer polling, to the lowest priority.
		System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Lowest
		
		' The whole argument string is used as the volume, so an argument of d: gives the title
		' [D:].
		If Command() = "" Then   'Get drive letter from command line
			sDrive = "c:"
		Else
			sDrive = Command()
		End If
		' Runs the refresh once so the title and bar are filled before the first timer interval
		' elapses.
		Call tmrRefresh_Tick(tmrRefresh, New System.EventArgs()) ' Execute once to update
		With objIcon
			.Icon = Me.Icon
			.ContextMenu = Me.ContextMenu1
		End With
	End Sub
	
	Private Sub tmrRefresh_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrRefresh.Tick
		Dim FreeSpace, Capacity As Long
		Dim Ret, pVal As Integer
		Dim TotalFreeSpace As Long
		Dim sUnits As String

		' FreeSpace receives the bytes free to the calling user; a zero return means the volume
		' could not be read.
		Ret = SHGetDiskFreeSpace(sDrive, FreeSpace, Capacity, TotalFreeSpace)
		If Ret Then
            ' Free share from 0 to 100, rounded to two places, then narrowed to an Integer for the
            ' title; 30 of 120 GB free gives 25.0 and "[C:] Free space: 25%".
            pVal = Prop(FreeSpace, Capacity, 100)
            Me.Text = "[" & UCase(sDrive) & "] Free space: " & pVal & "%"
			sUnits = "Free space: " & PrettyBytes(FreeSpace) & " - Capacity: " & PrettyBytes(Capacity)
            With PrgSpace
                ' The bar shows used space: with Maximum 100 and 25% free, Value becomes 75.
                .Value = .Maximum - Prop(FreeSpace, Capacity, .Maximum)
                Me.ToolTip1.SetToolTip(PrgSpace, sUnits)
            End With
            ' Compares the used share before the title's rounding: used 95.3 > 95 warns, exactly 95 does not.
            If Not bWarned And 100 - Prop(FreeSpace, Capacity, 100) > nWarning Then
                bWarned = True
                objIcon.ShowBalloon("Disk free space warning! [" & sDrive & "]", sUnits, NotifyIconEx.NotifyInfoFlags.WarningIcon, 30000)
            End If
        Else
            ' The timer stops before the modal box, because the box keeps pumping messages and
            ' further ticks would open more boxes; End then terminates the process.
            tmrRefresh.Enabled = False
            MsgBox("Can't read freespace of drive " & sDrive, MsgBoxStyle.Critical, "FreeSpace")
            End
        End If
    End Sub
    ''' <summary>
    ''' Each opacity item checks itself and clears the others before applying its level.
    ''' </summary>
    Private Sub mnuOpacity100_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity100.Click
        UncheckOpacityBut(mnuOpacity100)
        Me.Opacity = 1
    End Sub
    Private Sub mnuOpacity50_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity50.Click
        UncheckOpacityBut(mnuOpacity50)
        Me.Opacity = 0.5
    End Sub
    Private Sub mnuOpacity20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity20.Click
        UncheckOpacityBut(mnuOpacity20)
        Me.Opacity = 0.2
    End Sub
    Private Sub mnuOpacity80_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity80.Click
        UncheckOpacityBut(mnuOpacity80)
        Me.Opacity = 0.8
    End Sub
    Private Sub mnuOpacity40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity40.Click
        UncheckOpacityBut(mnuOpacity40)
        Me.Opacity = 0.4
    End Sub
    ''' <summary>
    ''' A tray click restores the window that the closing handler hid.
    ''' </summary>
    Private Sub objIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles objIcon.Click
        Me.Show()
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Threshold items only change the comparison on later ticks; they do not re-arm a warning
    ''' already shown.
    ''' </summary>
    Private Sub mnuWarning100_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning100.Click
        UncheckWarningBut(mnuWarning100)
        nWarning = 100
    End Sub
    Private Sub mnuWarning90_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning90.Click
        UncheckWarningBut(mnuWarning90)
        nWarning = 90
    End Sub
    Private Sub mnuWarning95_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning95.Click
        UncheckWarningBut(mnuWarning95)
        nWarning = 95
    End Sub
    Private Sub mnuWarning85_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning85.Click
        UncheckWarningBut(mnuWarning85)
        nWarning = 85
    End Sub
    Private Sub mnuWarning80_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning80.Click
        UncheckWarningBut(mnuWarning80)
        nWarning = 80
    End Sub
    Private Sub mnuWarning50_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWarning50.Click
        UncheckWarningBut(mnuWarning50)
        nWarning = 50
    End Sub
    ''' <summary>
    ''' Cancels each close request and hides the form instead, leaving the tray icon as the way
    ''' back.
    ''' </summary>
    Private Sub frmStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Hide()
        e.Cancel = True
    End Sub
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        End
    End Sub
    ''' <summary>
    ''' Wheel up raises opacity and wheel down lowers it in steps of 0.05; the check before each
    ''' step stops it from falling much below 0.1. The opacity menu checks are left unchanged.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta > 0 Then
            If Me.Opacity < 1 Then Me.Opacity += 0.05
        ElseIf e.Delta < 0 Then
            If Me.Opacity > 0.1 Then Me.Opacity -= 0.05
        End If
    End Sub
    Private Sub mnuOpacity10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpacity10.Click
        UncheckOpacityBut(mnuOpacity10)
        Me.Opacity = 0.1
    End Sub
    ''' <summary>
    ''' Makes the warning items act as a radio group: all are cleared, then the chosen one is
    ''' checked.
    ''' </summary>
    Public Sub UncheckWarningBut(ByVal mBut As MenuItem)
        mnuWarning100.Checked = False
        mnuWarning95.Checked = False
        mnuWarning90.Checked = False
        mnuWarning85.Checked = False
        mnuWarning80.Checked = False
        mnuWarning50.Checked = False
        mBut.Checked = True
    End Sub
    ''' <summary>
    ''' Same radio-group behaviour for the opacity items.
    ''' </summary>
    Public Sub UncheckOpacityBut(ByVal mBut As MenuItem)
        mnuOpacity100.Checked = False
        mnuOpacity80.Checked = False
        mnuOpacity50.Checked = False
        mnuOpacity40.Checked = False
        mnuOpacity20.Checked = False
        mnuOpacity10.Checked = False
        mBut.Checked = True
    End Sub
    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        MsgBox("Evmenia Freespace 1.0" & vbNewLine & "Code: Sam Example" & vbNewLine & "http://www.evmenia.example", MsgBoxStyle.Information, "About Evmenia Freespace")
    End Sub
End Class
