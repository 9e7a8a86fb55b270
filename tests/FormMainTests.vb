Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Terminal
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test starts with a new instance and ends in Dispose. All of them share MySettings.Default
''' and the working folder where the port entries appear, so the assembly attribute above runs them
''' one at a time.
''' </summary>
Public Class FormMainTests
    Implements IDisposable

    Private form As FormMain
    ''' <summary>
    ''' Holds every device process started by this test, so that Dispose can stop those still
    ''' running before the next test scans for ports.
    ''' </summary>
    Private ReadOnly devices As New List(Of Process)

    ''' <summary>
    ''' Opens the window as the program does, with these settings saved before.
    ''' </summary>
    Private Sub OpenForm(Optional comport As String = "", Optional baudrate As String = "")
        ' The settings are written before the form is built, so FormMain finds them as if a
        ' previous run had saved them.
        Global.Terminal.My.MySettings.Default.SettingComport = comport
        Global.Terminal.My.MySettings.Default.SettingsBaudrate = baudrate
        ShowForm()
    End Sub

    ''' <summary>
    ''' Leaves the settings alone, so ClosingSavesPortAndRateForTheNextStart can reopen the form
    ''' with what Close saved.
    ''' </summary>
    Private Sub ShowForm()
        form = New FormMain()
        form.Show()
        ' Lets the messages queued by Show run before the test looks at the form.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the window's messages until the condition holds or five seconds have passed.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Date.Now.AddSeconds(5)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        ' Evaluated once more, so a condition that became true just at the deadline still counts
        ' and False means it never held in time.
        Return condition()
    End Function

    Private Function StartDevice(port As String) As Process
        ' Runs hexapod.sh under bash with the port name. The test then expects an entry of that
        ' name to appear in the working folder, which is where the stub searcher looks for ports.
        Dim device As Process = Process.Start(New ProcessStartInfo("bash", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "hexapod.sh") & " " & port) With {.UseShellExecute = False})
        devices.Add(device)
        ' Waiting here matters: a form opened before the entry exists would not list the port.
        Assert.True(WaitFor(Function() File.Exists(port)))
        Return device
    End Function

    Private Shared Sub StopDevice(device As Process)
        ' Plain kill sends the default terminate signal. The second wait makes sure the process
        ' has ended before the test checks that the port left the list.
        Process.Start("kill", device.Id.ToString()).WaitForExit()
        device.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form may already be closed, as ClosingSavesPortAndRateForTheNextStart does itself.
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        For Each device As Process In devices
            If Not device.HasExited Then StopDevice(device)
        Next
    End Sub

    Private Shared Function Texts(items As ToolStripItemCollection) As String()
        Return items.Cast(Of ToolStripItem)().Select(Function(item) item.Text).ToArray()
    End Function

    Private Shared Function Checked(items As ToolStripItemCollection) As String()
        ' Casts to ToolStripMenuItem, so every drop-down item must be a menu item or the cast
        ' throws.
        Return items.Cast(Of ToolStripMenuItem)().Where(Function(item) item.Checked).Select(Function(item) item.Text).ToArray()
    End Function

    Private Function CommandButtons() As Button()
        ' These 13 buttons must follow the connection state; ButtonClrTerminal is left out because
        ' ClearTerminalEmptiesTheBox uses it while disconnected.
        Return {form.ButtonServoOffset, form.ButtonLeg1, form.ButtonLeg2, form.ButtonLeg3, form.ButtonLeg4, form.ButtonLeg5, form.ButtonLeg6,
                form.ButtonExit, form.ButtonYes, form.ButtonNo, form.ButtonNext, form.ButtonPlus, form.ButtonMinus}
    End Function

    ''' <summary>
    ''' The state expected after a disconnect and after a failed connect alike.
    ''' </summary>
    Private Sub AssertDisconnected()
        Assert.False(form.SerialPort1.IsOpen)
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
        Assert.False(form.DisconnectToolStripMenuItem.Enabled)
        Assert.False(form.ResetToolStripMenuItem.Enabled)
        Assert.True(form.BaudrateToolStripMenuItem.Enabled)
        Assert.True(form.SelectComportToolStripMenuItem.Enabled)
        Assert.All(CommandButtons(), Sub(button) Assert.False(button.Enabled))
    End Sub

    Private Sub Connected()
        ' The device is started first so that COM21 is present when the form builds its list. It
        ' is also saved as the port, so Connect is enabled without choosing one.
        StartDevice("COM21")
        OpenForm("COM21")
        form.ConnectToolStripMenuItem.PerformClick()
    End Sub

    <Fact>
    Public Sub StartChecksTheDefaultRateAndTheSavedPortThatIsPresent()
        StartDevice("COM21")
        OpenForm("COM21")
        Assert.NotNull(form.Icon)
        ' The order is the form's own, with 19200 before 14400. Index 6 is therefore "14400" and
        ' index 9 is "115200", as later tests rely on.
        Assert.Equal({"300", "1200", "2400", "4800", "9600", "19200", "14400", "38400", "57600", "115200", "128000", "250000"}, Texts(form.BaudrateToolStripMenuItem.DropDownItems))
        Assert.Equal({"38400"}, Checked(form.BaudrateToolStripMenuItem.DropDownItems))
        Assert.Equal("38400 Baud", form.BaudrateInfo.Text)
        ' The stub's Caption "Serial Device (COM21)" is expected to be shown as "(COM21) Serial
        ' Device".
        Assert.Equal({"(COM21) Serial Device"}, Checked(form.SelectComportToolStripMenuItem.DropDownItems))
        Assert.Equal("Comport: (COM21) Serial Device", form.ComportInfo.Text)
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ChoosingARateChecksOnlyItAndStoresIt()
        OpenForm(baudrate:="9600")
        Assert.Equal({"9600"}, Checked(form.BaudrateToolStripMenuItem.DropDownItems))
        form.BaudrateToolStripMenuItem.DropDownItems(6).PerformClick()
        Assert.Equal({"14400"}, Checked(form.BaudrateToolStripMenuItem.DropDownItems))
        Assert.Equal("14400 Baud", form.BaudrateInfo.Text)
        ' The choice is expected in the settings at once, not only when the form closes.
        Assert.Equal("14400", Global.Terminal.My.MySettings.Default.SettingsBaudrate)
    End Sub

    <Fact>
    Public Sub ChoosingAListedPortShowsItAndEnablesConnect()
        StartDevice("COM22")
        StartDevice("COM21")
        OpenForm()
        ' COM21 is expected first even though COM22 was started first.
        Assert.Equal({"(COM21) Serial Device", "(COM22) Serial Device"}, Texts(form.SelectComportToolStripMenuItem.DropDownItems))
        ' No saved port, so Connect stays disabled until one is chosen.
        Assert.False(form.ConnectToolStripMenuItem.Enabled)
        form.SelectComportToolStripMenuItem.DropDownItems(1).PerformClick()
        Assert.Equal({"(COM22) Serial Device"}, Checked(form.SelectComportToolStripMenuItem.DropDownItems))
        Assert.Equal("Comport: (COM22) Serial Device", form.ComportInfo.Text)
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub PortListFollowsADevicePluggedInAndOut()
        OpenForm()
        Assert.Empty(form.SelectComportToolStripMenuItem.DropDownItems)
        Dim device As Process = StartDevice("COM21")
        ' The stub watcher raises EventArrived when a COM entry is created or deleted, and WaitFor
        ' pumps messages so the form can rebuild its list.
        Assert.True(WaitFor(Function() form.SelectComportToolStripMenuItem.DropDownItems.Count = 1))
        form.SelectComportToolStripMenuItem.DropDownItems(0).PerformClick()
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
        StopDevice(device)
        ' Losing the selected port is expected to clear the chosen port and disable Connect.
        Assert.True(WaitFor(Function() form.SelectComportToolStripMenuItem.DropDownItems.Count = 0))
        Assert.False(form.ConnectToolStripMenuItem.Enabled)
        Assert.Equal("Comport: ", form.ComportInfo.Text)
        StartDevice("COM22")
        Assert.True(WaitFor(Function() form.SelectComportToolStripMenuItem.DropDownItems.Count = 1))
        form.SelectComportToolStripMenuItem.DropDownItems(0).PerformClick()
        form.ConnectToolStripMenuItem.PerformClick()
        ' A port appearing while connected should grow the list but leave the connection and
        ' command buttons as they are.
        StartDevice("COM21")
        Assert.True(WaitFor(Function() form.SelectComportToolStripMenuItem.DropDownItems.Count = 2))
        Assert.True(form.DisconnectToolStripMenuItem.Enabled)
        Assert.All(CommandButtons(), Sub(button) Assert.True(button.Enabled))
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortAndEnablesTheCommands()
        Connected()
        Assert.True(form.SerialPort1.IsOpen)
        Assert.Equal(38400, form.SerialPort1.BaudRate)
        ' The stub only keeps this value, since a pseudo-terminal has no DTR line.
        Assert.True(form.SerialPort1.DtrEnable)
        Assert.False(form.ConnectToolStripMenuItem.Enabled)
        Assert.True(form.DisconnectToolStripMenuItem.Enabled)
        Assert.True(form.ResetToolStripMenuItem.Enabled)
        Assert.False(form.BaudrateToolStripMenuItem.Enabled)
        Assert.False(form.SelectComportToolStripMenuItem.Enabled)
        Assert.All(CommandButtons(), Sub(button) Assert.True(button.Enabled))
    End Sub

    <Fact>
    Public Sub ConnectToAPortThatIsGoneShowsTheErrorAndStaysDisconnected()
        ' COM29 is saved but no device is started, so the stub's Open fails because the path does
        ' not exist.
        OpenForm("COM29")
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
        Dim dialogs As New List(Of String)
        ' PerformClick does not return while the error dialog is up. This Timer ticks on the
        ' dialog's message loop, records the title of each other open form and closes it, which
        ' lets the click return.
        Dim closer As New System.Windows.Forms.Timer() With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        dialogs.Add(dialog.Text)
                                        dialog.Close()
                                    Next
                                End Sub
        closer.Start()
        form.ConnectToolStripMenuItem.PerformClick()
        closer.Stop()
        Assert.Equal({"Terminal"}, dialogs)
        AssertDisconnected()
    End Sub

    <Fact>
    Public Sub CommandButtonSendsItsCharacterAndShowsTheAnswer()
        Connected()
        Dim threads As New HashSet(Of Integer)
        ' The stub raises DataReceived on its reader thread, so collecting thread ids checks that
        ' received text reaches the box only on the UI thread.
        AddHandler form.TextBoxTerminal.TextChanged, Sub() threads.Add(Thread.CurrentThread.ManagedThreadId)
        form.ButtonServoOffset.PerformClick()
        form.ButtonLeg6.PerformClick()
        ' Each Send line is appended at the click itself, before any answer: O for ServoOffset and
        ' 5 for Leg6.
        Assert.Equal("Send: O" & vbCrLf & "Send: 5" & vbCrLf, form.TextBoxTerminal.Text)
        ' The test expects the device to answer each character with the same character.
        Assert.True(WaitFor(Function() form.TextBoxTerminal.Text.Contains("Received: O" & vbCrLf) AndAlso form.TextBoxTerminal.Text.Contains("Received: 5" & vbCrLf)))
        Assert.Equal({Thread.CurrentThread.ManagedThreadId}, threads)
    End Sub

    <Fact>
    Public Sub ResetShowsReset()
        Connected()
        form.ResetToolStripMenuItem.PerformClick()
        Assert.Equal("Reset..." & vbCrLf, form.TextBoxTerminal.Text)
        Assert.True(form.SerialPort1.IsOpen)
    End Sub

    <Fact>
    Public Sub DisconnectClosesThePortAndCommandsAndResetDoNothing()
        Connected()
        form.DisconnectToolStripMenuItem.PerformClick()
        AssertDisconnected()
        ' The controls are enabled again by hand so that PerformClick reaches the handlers, which
        ' must then do nothing on a closed port.
        form.ButtonNext.Enabled = True
        form.ButtonNext.PerformClick()
        form.ResetToolStripMenuItem.Enabled = True
        form.ResetToolStripMenuItem.PerformClick()
        Assert.Equal("", form.TextBoxTerminal.Text)
    End Sub

    <Fact>
    Public Sub ClearTerminalEmptiesTheBox()
        OpenForm()
        form.TextBoxTerminal.AppendText("Reset..." & vbCrLf)
        form.ButtonClrTerminal.PerformClick()
        Assert.Equal("", form.TextBoxTerminal.Text)
    End Sub

    <Fact>
    Public Sub ClosingSavesPortAndRateForTheNextStart()
        StartDevice("COM21")
        StartDevice("COM22")
        OpenForm()
        ' Index 1 is COM22, given the order expected in
        ' ChoosingAListedPortShowsItAndEnablesConnect, and index 9 is 115200.
        form.SelectComportToolStripMenuItem.DropDownItems(1).PerformClick()
        form.BaudrateToolStripMenuItem.DropDownItems(9).PerformClick()
        form.ConnectToolStripMenuItem.PerformClick()
        form.Close()
        Assert.False(form.SerialPort1.IsOpen)
        ' Reload drops the values held in memory, so the next form sees only what Close saved.
        Global.Terminal.My.MySettings.Default.Reload()
        ShowForm()
        Assert.Equal("115200 Baud", form.BaudrateInfo.Text)
        Assert.Equal("Comport: (COM22) Serial Device", form.ComportInfo.Text)
        ' COM22 is still running, so the saved port is present and Connect is enabled.
        Assert.True(form.ConnectToolStripMenuItem.Enabled)
    End Sub
End Class
