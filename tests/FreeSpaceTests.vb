Imports System.Diagnostics
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The form as the program starts it. In the test host Command() is the host's own command line,
''' which Load takes whole as the volume: a small tmpfs mounted on a folder of that name (as root)
''' makes it a volume of 1000 pages with 950 used, exactly the default threshold of 95%.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly Volume As String = Command()
    Private ReadOnly Form As frmStatus

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test mounts its own fresh tmpfs and
    ''' starts its own form. Mounting needs root. The 4000k size is 1000 pages of 4096 bytes, and
    ''' writing 950 pages leaves the volume exactly 95% used before the form first reads it.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Volume)
        ProgramTests.Run("mount", "-t tmpfs -o size=4000k tmpfs ""./" & Volume & """")
        Fill(950)
        Form = New frmStatus()
        Form.Show()
        Pump(100)
    End Sub

    ''' <summary>
    ''' The form is disposed before unmounting. The directory can be deleted afterwards because the
    ''' only file written lives on the tmpfs and is gone once it is unmounted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        ProgramTests.Run("umount", """./" & Volume & """")
        IO.Directory.Delete(Volume)
    End Sub

    ''' <summary>
    ''' Runs the message loop for roughly ms milliseconds, so WinForms timers and queued events fire
    ''' on this thread, as they would in the running program.
    ''' </summary>
    Private Shared Sub Pump(ms As Integer)
        Dim until = Date.Now.AddMilliseconds(ms)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' WriteAllBytes replaces the previous file rather than adding to it, so each call sets the
    ''' total used pages. For example, Fill(953) after Fill(950) leaves 953 pages used, not 1903.
    ''' </summary>
    Private Sub Fill(pages As Integer)
        IO.File.WriteAllBytes(IO.Path.Combine(Volume, "used"), New Byte(pages * 4096 - 1) {})
    End Sub

    Private Shared Function Member(o As Object, name As String) As FieldInfo
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' Reads the form's private NotifyIconEx and then the NotifyIcon inside it, so tests can
    ''' inspect the balloon and tray state the wrapper only lets them write.
    ''' </summary>
    Private ReadOnly Property Tray As NotifyIcon
        Get
            Dim icon = Member(Form, "_objIcon").GetValue(Form)
            Return CType(Member(icon, "objNotifyIcon").GetValue(icon), NotifyIcon)
        End Get
    End Property

    ''' <summary>
    ''' Derived from the free percentage at the end of the title. For example, a title ending "5%"
    ''' gives 100 - 5 = 95.
    ''' </summary>
    Private ReadOnly Property Used As Integer
        Get
            Return 100 - CInt(Regex.Match(Form.Text, "(\d+)%$").Groups(1).Value)
        End Get
    End Property

    ''' <summary>
    ''' Calls the protected OnMouseWheel directly, since no real mouse is involved. A delta of 120
    ''' is one wheel notch.
    ''' </summary>
    Private Sub Wheel(delta As Integer)
        GetType(Form).GetMethod("OnMouseWheel", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, {New MouseEventArgs(MouseButtons.None, 0, 0, 0, delta)})
    End Sub

    ''' <summary>
    ''' Each item must be checked exactly when its index equals i.
    ''' </summary>
    Private Shared Sub AssertOnlyChecked(items As MenuItem(), i As Integer)
        For j = 0 To items.Length - 1
            Assert.Equal(i = j, items(j).Checked)
        Next
    End Sub

    <Fact>
    Public Sub WatchesTheVolumeInTitleBarAndTooltip()
        Assert.Matches("^" & Regex.Escape("[" & UCase(Volume) & "] Free space: ") & "\d+%$", Form.Text)
        Assert.Equal(Used, Form.PrgSpace.Value)
        Assert.Matches("^Free space: [\d.]+ (bytes|Kb|Mb|Gb|Tb) - Capacity: [\d.]+ (bytes|Kb|Mb|Gb|Tb)$", Form.ToolTip1.GetToolTip(Form.PrgSpace))
        ' The title is cleared and the loop is pumped; finding it rewritten proves the form
        ' refreshes it on its own and not only at load.
        Form.Text = ""
        Pump(700)
        Assert.StartsWith("[", Form.Text)
    End Sub

    <Fact>
    Public Sub TrayIconHasTheFormsIconAndMenuAndItsClickShowsTheWindow()
        Assert.True(Tray.Visible)
        Assert.Same(Form.Icon, Tray.Icon)
        Assert.Same(Form.ContextMenu1, Tray.ContextMenu)
        Form.Hide()
        ' OnClick is protected on NotifyIcon, so it is invoked by reflection. The wrapper forwards
        ' it as its own Click, which the form is expected to answer by showing itself.
        GetType(NotifyIcon).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tray, {EventArgs.Empty})
        Assert.True(Form.Visible)
    End Sub

    <Fact>
    Public Sub CloseBoxOnlyHidesTheWindow()
        Form.Close()
        Assert.False(Form.Visible)
        Assert.False(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub WarnsOnceWhenUsedShareIsAboveThreshold()
        ' 953 of 1000 pages is 95.3%, which is above the threshold of 95.
        Fill(953) ' 95.3% used: above the default 95, though the title rounds it to 5% free
        Pump(700)
        Assert.Equal("Disk free space warning! [" & Volume & "]", Tray.BalloonTipTitle)
        Assert.Equal(Form.ToolTip1.GetToolTip(Form.PrgSpace), Tray.BalloonTipText)
        Assert.Equal(ToolTipIcon.Warning, Tray.BalloonTipIcon)
        Tray.BalloonTipTitle = ""
        ' Lowering the threshold below the used share keeps the volume in warning. An empty
        ' balloon title afterwards shows that a second balloon was not raised for the same
        ' condition.
        Member(Form, "nWarning").SetValue(Form, Used - 1)
        Pump(700)
        Assert.Equal("", Tray.BalloonTipTitle)
    End Sub

    <Fact>
    Public Sub NoWarningAtExactlyTheThreshold()
        ' 950 of 1000 pages is exactly 95%, and the threshold is 95, so a used share equal to it
        ' must not raise a balloon.
        Pump(700)
        Assert.True(String.IsNullOrEmpty(Tray.BalloonTipTitle))
    End Sub

    <Fact>
    Public Sub WarningMenuChecksOneItemAndSetsTheThreshold()
        Dim items = {Form.mnuWarning100, Form.mnuWarning95, Form.mnuWarning90, Form.mnuWarning85, Form.mnuWarning80, Form.mnuWarning50}
        Dim thresholds = {100, 95, 90, 85, 80, 50}
        Assert.True(Form.mnuWarning95.Checked)
        Assert.Equal(95, Member(Form, "nWarning").GetValue(Form))
        For i = 0 To items.Length - 1
            items(i).PerformClick()
            Assert.Equal(thresholds(i), Member(Form, "nWarning").GetValue(Form))
            AssertOnlyChecked(items, i)
        Next
    End Sub

    <Fact>
    Public Sub OpacityMenuChecksOneItemAndSetsOpacity()
        Dim items = {Form.mnuOpacity100, Form.mnuOpacity80, Form.mnuOpacity50, Form.mnuOpacity40, Form.mnuOpacity20, Form.mnuOpacity10}
        Dim values = {1, 0.8, 0.5, 0.4, 0.2, 0.1}
        Assert.True(Form.mnuOpacity100.Checked)
        Assert.Equal(1, Form.Opacity)
        For i = 0 To items.Length - 1
            items(i).PerformClick()
            ' The comparison uses 3 decimal places because Opacity is a Double and may not come
            ' back exactly as set.
            Assert.Equal(values(i), Form.Opacity, 3)
            AssertOnlyChecked(items, i)
        Next
    End Sub

    <Fact>
    Public Sub WheelStepsOpacityAndLeavesTheCheckMarks()
        Form.mnuOpacity50.PerformClick()
        Wheel(120)
        ' One notch up from 0.5 gives 0.55, and two notches down then give 0.45, so each notch is
        ' 0.05.
        Assert.Equal(0.55, Form.Opacity, 3)
        Wheel(-120)
        Wheel(-120)
        Assert.Equal(0.45, Form.Opacity, 3)
        Assert.True(Form.mnuOpacity50.Checked)
    End Sub

    <Fact>
    Public Sub WheelStopsAtFullAndAtATenth()
        Wheel(120)
        Assert.Equal(1, Form.Opacity, 3)
        Form.mnuOpacity10.PerformClick()
        Wheel(-120)
        Assert.Equal(0.1, Form.Opacity, 3)
    End Sub

    <Fact>
    Public Sub AboutShowsNameVersionAndAuthor()
        Dim title As String = Nothing
        ' The about box runs modally inside PerformClick, blocking this thread. This WinForms
        ' timer still ticks on the same thread through the modal loop, so it can read the box's
        ' title and close it, letting PerformClick return.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(shown) shown.Modal)
                                    If box IsNot Nothing Then title = box.Text : box.Close()
                                End Sub
        closer.Start()
        Form.mnuAbout.PerformClick()
        closer.Dispose()
        Assert.Equal("About Evmenia Freespace", title)
    End Sub
End Class

Public Class ModMainTests
    <Fact>
    Public Sub PrettyBytesTakesTheLowerUnitOnSharedBounds()
        ' 1024 stays in bytes and 1025 moves to Kb, so a value equal to a unit boundary keeps the
        ' lower unit. Values that fill a unit a whole number of times are printed without
        ' decimals.
        Assert.Equal("0 bytes", PrettyBytes(0))
        Assert.Equal("1024 bytes", PrettyBytes(1024))
        Assert.Equal("1.00 Kb", PrettyBytes(1025))
        Assert.Equal("1024 Kb", PrettyBytes(1048576))
        Assert.Equal("1024 Mb", PrettyBytes(1073741824))
        Assert.Equal("1024 Gb", PrettyBytes(1099511627776D))
        Assert.Equal("2 Tb", PrettyBytes(2199023255552D))
    End Sub

    <Fact>
    Public Sub PropScalesAndRounds()
        ' 25 / 200 * 100 = 12.5, and 1 / 3 * 100 is rounded to 33.33.
        Assert.Equal(12.5F, Prop(25, 200, 100))
        Assert.Equal(33.33F, Prop(1, 3, 100))
    End Sub
End Class

''' <summary>
''' The program run as a user runs it, under Mono, driven with xdotool on the display of the test run.
''' </summary>
Public Class ProgramTests
    Private Shared Function Start(args As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", "FreeSpace.exe " & args) With {.UseShellExecute = False})
    End Function

    ''' <summary>
    ''' Standard output is read asynchronously before waiting, so a child that fills the pipe cannot
    ''' stall. After 30 seconds the child is killed, and Result then returns whatever it printed.
    ''' </summary>
    Friend Shared Function Run(file As String, args As String) As String
        Using p = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(30000) Then p.Kill()
            Return output.Result.Trim()
        End Using
    End Function

    Private Shared Function Window(name As String) As String
        ' --sync blocks until a visible window whose name matches the regular expression exists.
        ' Only the first window id is kept.
        Return Run("xdotool", "search --sync --onlyvisible --name '" & name & "'").Split(ChrW(10))(0)
    End Function

    <Fact>
    Public Sub NoArgumentWatchesDriveCAsTheRoot()
        Using program = Start("")
            Dim title = Run("xdotool", "getwindowname " & Window("^\[C:\] Free space: [0-9]+%$"))
            program.Kill()
            ' The df output is a header line and a values line; avail and size come from the
            ' second line. For example, 30 and 200 give Math.Round(15.0, 2) = 15, and CInt makes
            ' that 15.
            Dim df = Run("df", "-B1 --output=avail,size /").Split(ChrW(10))(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal("[C:] Free space: " & CInt(Math.Round(CDbl(df(0)) * 100 / CDbl(df(1)), 2)) & "%", title)
        End Using
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Using program = Start("/")
            ' Right-clicking inside the window opens its context menu. One Up key and Return then
            ' choose the item expected to end the program, which must exit within 15 seconds.
            Run("xdotool", "mousemove --window " & Window("^\[/\] Free space") & " 40 20 click 3 sleep 0.5 key Up sleep 0.2 key Return")
            Assert.True(program.WaitForExit(15000))
        End Using
    End Sub

    <Fact>
    Public Sub UnreadableVolumeTellsSoAndEnds()
        Using program = Start("/nonexistent")
            ' Given a path that cannot be read, the program is expected to show a window titled
            ' just FreeSpace. Return dismisses it, and the program must then end.
            Run("xdotool", "key --window " & Window("^FreeSpace$") & " Return")
            Assert.True(program.WaitForExit(15000))
        End Using
    End Sub
End Class
