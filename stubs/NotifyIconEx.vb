' Stand-in for the NotifyBalloon library's NotifyIconEx (a tray icon with balloon tips), which can't
' be had here. It hands the work on to Windows Forms' own NotifyIcon.
Imports System.Windows.Forms

Public Class NotifyIconEx
    Public Enum NotifyInfoFlags
        WarningIcon = ToolTipIcon.Warning
    End Enum

    Private ReadOnly objNotifyIcon As New NotifyIcon()
    Public Event Click As EventHandler

    Public Sub New()
        AddHandler objNotifyIcon.Click, Sub(sender, e) RaiseEvent Click(Me, e)
        ' Out of the tray when the program ends, on the thread that ends it: Mono's finalizer would
        ' wait for the window's messages on its own thread and hang the exit.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(sender, e) objNotifyIcon.Dispose()
    End Sub

    ''' <summary>
    ''' Setting the icon puts it in the tray.
    ''' </summary>
    Public WriteOnly Property Icon As System.Drawing.Icon
        Set(value As System.Drawing.Icon)
            objNotifyIcon.Icon = value
            objNotifyIcon.Visible = True
        End Set
    End Property

    Public WriteOnly Property ContextMenu As ContextMenu
        Set(value As ContextMenu)
            objNotifyIcon.ContextMenu = value
        End Set
    End Property

    Public Sub ShowBalloon(title As String, text As String, type As NotifyInfoFlags, timeout As Integer)
        objNotifyIcon.BalloonTipTitle = title
        objNotifyIcon.BalloonTipText = text
        objNotifyIcon.BalloonTipIcon = CType(type, ToolTipIcon)
        objNotifyIcon.ShowBalloonTip(timeout)
    End Sub
End Class
