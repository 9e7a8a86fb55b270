' Runs a serial terminal window that connects to a board on a COM port, echoes everything it
' receives, and sends one-character commands from buttons. A WMI watcher and a one-second timer
' rebuild the COM-port menu whenever devices are plugged in or removed. Connect opens SerialPort1
' with the chosen port and baud rate and pulses RTS/DTR. Received bytes are read on the port's
' worker thread and posted through the SynchronizationContext captured at load, so the text box is
' only touched on the UI thread. The chosen port and baud rate are saved to My.Settings when the
' form closes.
Imports System.Threading
Imports System.IO.Ports
Imports System.Text
Imports System.Management
Imports System.Text.RegularExpressions


Public Class FormMain

    ''' <summary>
    ''' Caption used for the message boxes this form shows.
    ''' </summary>
    Dim DialogTitelName As String = "Terminal"
    Dim ComportUserSelected As String = ""
    Dim BaudrateUserSelected As String = ""
    ''' <summary>
    ''' Position in the port menu of the item just added during a scan, so its Click handler and
    ''' check mark reach the right entry; reset to 0 at the start of each scan.
    ''' </summary>
    Dim ComportListIndex As Integer = 0
    ''' <summary>
    ''' Set True only after a successful Connect, and set False on disconnect, on a failed connect,
    ''' or when a scan finds no matching port.
    ''' </summary>
    Dim TermZeroComport_open As Boolean = False
    ''' <summary>
    ''' UI-thread context captured at the end of FormMain_Load; DataReceived posts to it because it
    ''' runs off the UI thread.
    ''' </summary>
    Private sc As SynchronizationContext
    ''' <summary>
    ''' Holds the chunk from the latest read; each read allocates a new array, so a chunk already
    ''' posted to doUpdate is not overwritten by the next read.
    ''' </summary>
    Private buffer As Byte()
    ''' <summary>
    ''' Same signature as sendToCom, so sendToCom can hand itself to Me.Invoke.
    ''' </summary>
    Private Delegate Sub SetTextCallback(ByVal command As String)
    ''' <summary>
    ''' Collects every decoded chunk in order; the Clear button empties only the text box, not this
    ''' string.
    ''' </summary>
    Private TempBuffer As String = Nothing

#Region "Formmain_load/close"

    ''' <summary>
    ''' Fills the baud menu, disables every command control, restores the last port and baud rate,
    ''' then starts device watching and the polling timer.
    ''' </summary>
    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '************ BAUDRATT START ****************

        BaudrateToolStripMenuItem.DropDownItems.Add("300")
        BaudrateToolStripMenuItem.DropDownItems.Add("1200")
        BaudrateToolStripMenuItem.DropDownItems.Add("2400")
        BaudrateToolStripMenuItem.DropDownItems.Add("4800")
        BaudrateToolStripMenuItem.DropDownItems.Add("9600")
        BaudrateToolStripMenuItem.DropDownItems.Add("19200")
        ' 19200 is added before 14400; the Select Case in TerminalBaudrateSelect uses these exact
        ' positions (19200 at index 5, 14400 at index 6), so the add order and those indices must
        ' change together.
        BaudrateToolStripMenuItem.DropDownItems.Add("14400")
        BaudrateToolStripMenuItem.DropDownItems.Add("38400")
        BaudrateToolStripMenuItem.DropDownItems.Add("57600")
        BaudrateToolStripMenuItem.DropDownItems.Add("115200")
        BaudrateToolStripMenuItem.DropDownItems.Add("128000")
        BaudrateToolStripMenuItem.DropDownItems.Add("250000")

        '************ SET BUTTON IS DISABLE ****************


        ConnectToolStripMenuItem.Enabled = False
        ' The command buttons stay disabled until ConnectToolStripMenuItem_Click succeeds.
        DisconnectToolStripMenuItem.Enabled = False
        ResetToolStripMenuItem.Enabled = False
        ButtonServoOffset.Enabled = False

        ButtonLeg1.Enabled = False
        ButtonLeg2.Enabled = False
        ButtonLeg3.Enabled = False

        ButtonLeg4.Enabled = False
        ButtonLeg5.Enabled = False
        ButtonLeg6.Enabled = False

        ButtonExit.Enabled = False
        ButtonYes.Enabled = False
        ButtonNo.Enabled = False
        ButtonNext.Enabled = False
        ButtonPlus.Enabled = False
        ButtonMinus.Enabled = False

        '************ LAST SELECTED COMPORT START ****************
        ComportUserSelected = My.Settings.SettingComport
        ' Scans the ports first, so the saved port gets its check mark if it is present.
        ComportIsArduino()
        ' This check runs after the scan, so any non-empty saved port name enables Connect again,
        ' even when the scan disabled it because that port was absent.
        If ComportUserSelected <> "" Then
            ConnectToolStripMenuItem.Enabled = True
        End If
        '************ LAST SELECTED BAUDRATE PORT START ****************
        BaudrateUserSelected = My.Settings.SettingsBaudrate
        ' An empty saved value, such as on a first run, falls back to 38400.
        If BaudrateUserSelected = "" Then
            BaudrateUserSelected = "38400"
        End If
        ' Ticks the matching menu item and writes the value back to My.Settings.
        TerminalBaudrateSelect(BaudrateUserSelected)
        BaudrateInfo.Text = BaudrateUserSelected & " Baud"

        '************ USB DEVICE CONNECT START ****************
        Try
            ' Any WMI failure is swallowed, which leaves w as Nothing; device changes then go
            ' unnoticed and FormClosing's w.Stop throws inside its own Try.
            q = New WqlEventQuery("SELECT * FROM Win32_DeviceChangeEvent")
            w = New ManagementEventWatcher(q)
            w.Start()
        Catch ex As Exception
        End Try
        ' Checks every 1000 ms whether Usb_EventArrived has raised its flag.
        TimerComport.Interval = 1000
        TimerComport.Enabled = True
        TimerComport.Start()
        ' Captured here on the UI thread; the port only opens later through Connect, so sc is set
        ' before any data arrives.
        sc = SynchronizationContext.Current
    End Sub

    ''' <summary>
    ''' Stops the timer and watcher first so no rescan runs during shutdown, closes the port, then
    ''' saves the choices.
    ''' </summary>
    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        TimerComport.Stop()
        Try
            ' w is Nothing if the watcher failed to start in Load, so the Try is needed.
            w.Stop()
        Catch ex As Exception
        End Try

        If SerialPort1.IsOpen = True Then SerialPort1.Close()  'Close all comports

        ' TerminalBaudrateSelect already writes the baud setting, but nothing is saved to disk
        ' until this Save.
        My.Settings.SettingComport = ComportUserSelected
        My.Settings.SettingsBaudrate = BaudrateUserSelected
        My.Settings.Save()
    End Sub

#End Region


#Region "Connect/Disconnect/Reset/Baudrate"

    ''' <summary>
    ''' Switches the UI to the connected state, then configures and opens the port; any exception
    ''' along the way puts every control back and shows an error.
    ''' </summary>
    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToolStripMenuItem.Click

        Try
            ' Controls are enabled before Open, so the Catch block below must reverse every one of
            ' these lines.
            ConnectToolStripMenuItem.Enabled = False
            DisconnectToolStripMenuItem.Enabled = True
            ResetToolStripMenuItem.Enabled = True
            BaudrateToolStripMenuItem.Enabled = False
            SelectComportToolStripMenuItem.Enabled = False
            ButtonServoOffset.Enabled = True
            ButtonLeg1.Enabled = True
            ButtonLeg2.Enabled = True
            ButtonLeg3.Enabled = True
            ButtonLeg4.Enabled = True
            ButtonLeg5.Enabled = True
            ButtonLeg6.Enabled = True
            ButtonExit.Enabled = True
            ButtonYes.Enabled = True
            ButtonNo.Enabled = True
            ButtonNext.Enabled = True
            ButtonPlus.Enabled = True
            ButtonMinus.Enabled = True

            ' A single-byte encoding keeps each byte as one character for the SerialPort string
            ' methods; doUpdate decodes received bytes as ASCII on its own.
            SerialPort1.Encoding = System.Text.Encoding.GetEncoding("iso-8859-1")   'more understand to pars
            SerialPort1.PortName = ComportUserSelected
            ' CInt throws on a non-numeric setting, which lands in the Catch below.
            SerialPort1.BaudRate = CInt(BaudrateUserSelected)
            SerialPort1.ReadBufferSize = 4096  'Get the value using SerialPort.BytesToRead
            SerialPort1.DataBits = 8
            SerialPort1.Parity = Parity.None
            SerialPort1.StopBits = StopBits.One
            ' With a threshold of 1, DataReceived can fire for every byte; the handler's sleep
            ' groups them.
            SerialPort1.ReceivedBytesThreshold = 1

            SerialPort1.ReadTimeout = 2000
            SerialPort1.WriteTimeout = 1000
            ' Opening throws if the port is missing or busy, which sends control to the Catch with
            ' the UI still disabled.
            SerialPort1.Open()
            SerialPort1.DiscardInBuffer()
            SerialPort1.DiscardOutBuffer()

            'Reset the Arduino in full
            SerialPort1.RtsEnable = True
            ' Pulse sequence: RTS high with DTR low for 50 ms, both low for 50 ms, then DTR high;
            ' ResetToolStripMenuItem_Click repeats the same sequence.
            SerialPort1.DtrEnable = False
            System.Threading.Thread.Sleep(50)
            SerialPort1.RtsEnable = False
            SerialPort1.DtrEnable = False
            System.Threading.Thread.Sleep(50)
            SerialPort1.RtsEnable = False
            SerialPort1.DtrEnable = True
            ' Buffers are cleared after the pulse, so bytes sent or received before or during it
            ' are dropped.
            SerialPort1.DiscardInBuffer()
            SerialPort1.DiscardOutBuffer()
            TermZeroComport_open = True
        Catch ex As Exception
            ' Restores the exact disconnected state, so the user can change port or baud rate and
            ' try again.
            TermZeroComport_open = False
            ConnectToolStripMenuItem.Enabled = True
            DisconnectToolStripMenuItem.Enabled = False
            ResetToolStripMenuItem.Enabled = False
            BaudrateToolStripMenuItem.Enabled = True
            SelectComportToolStripMenuItem.Enabled = True
            ButtonServoOffset.Enabled = False
            ButtonLeg1.Enabled = False
            ButtonLeg2.Enabled = False
            ButtonLeg3.Enabled = False
            ButtonLeg4.Enabled = False
            ButtonLeg5.Enabled = False
            ButtonLeg6.Enabled = False
            ButtonExit.Enabled = False
            ButtonYes.Enabled = False
            ButtonNo.Enabled = False
            ButtonNext.Enabled = False
            ButtonPlus.Enabled = False
            ButtonMinus.Enabled = False
            MsgBox("Comport error, please check the comport settings", MsgBoxStyle.Critical, DialogTitelName)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the UI first, then closes the port; the port and baud menus become available again
    ''' because they are locked while connected.
    ''' </summary>
    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click

        ConnectToolStripMenuItem.Enabled = True
        DisconnectToolStripMenuItem.Enabled = False
        ResetToolStripMenuItem.Enabled = False
        TermZeroComport_open = False
        BaudrateToolStripMenuItem.Enabled = True
        SelectComportToolStripMenuItem.Enabled = True
        ButtonServoOffset.Enabled = False
        ButtonLeg1.Enabled = False
        ButtonLeg2.Enabled = False
        ButtonLeg3.Enabled = False
        ButtonLeg4.Enabled = False
        ButtonLeg5.Enabled = False
        ButtonLeg6.Enabled = False
        ButtonExit.Enabled = False
        ButtonYes.Enabled = False
        ButtonNo.Enabled = False
        ButtonNext.Enabled = False
        ButtonPlus.Enabled = False
        ButtonMinus.Enabled = False
        Try
            ' On a port that is not open, DiscardInBuffer throws and Close is skipped; the Catch
            ' keeps that silent.
            SerialPort1.DiscardInBuffer()
            SerialPort1.DiscardOutBuffer()
            SerialPort1.Close()
        Catch ex As Exception
            'Do nothing
        End Try

    End Sub


    ''' <summary>
    ''' The clicked item's text, such as "57600", is passed unchanged.
    ''' </summary>
    Private Sub BaudrateToolStripMenuItem_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles BaudrateToolStripMenuItem.DropDownItemClicked
        TerminalBaudrateSelect(e.ClickedItem.Text)
    End Sub


    ''' <summary>
    ''' Clears every check mark, stores the rate, updates the status label, and ticks the item whose
    ''' text matches.
    ''' </summary>
    Private Sub TerminalBaudrateSelect(ByVal baudrate As String)
        For i As Integer = 0 To BaudrateToolStripMenuItem.DropDownItems.Count - 1
            DirectCast(BaudrateToolStripMenuItem.DropDownItems(i), ToolStripMenuItem).Checked = False
        Next

        ' CInt checks that the string is numeric (a non-number throws InvalidCastException); the
        ' result is converted back to a string on assignment, so "9600" stays "9600".
        BaudrateUserSelected = CInt(baudrate)
        My.Settings.SettingsBaudrate = BaudrateUserSelected
        BaudrateInfo.Text = BaudrateUserSelected & " Baud"
        ' A value not in the list leaves every item unchecked but is still stored and shown.
        Select Case baudrate
            Case "300"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(0), ToolStripMenuItem).Checked = True
            Case "1200"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(1), ToolStripMenuItem).Checked = True
            Case "2400"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(2), ToolStripMenuItem).Checked = True
            Case "4800"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(3), ToolStripMenuItem).Checked = True
            Case "9600"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(4), ToolStripMenuItem).Checked = True
            Case "19200"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(5), ToolStripMenuItem).Checked = True
            Case "14400"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(6), ToolStripMenuItem).Checked = True
            Case "38400"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(7), ToolStripMenuItem).Checked = True
            Case "57600"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(8), ToolStripMenuItem).Checked = True
            Case "115200"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(9), ToolStripMenuItem).Checked = True
            Case "128000"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(10), ToolStripMenuItem).Checked = True
            Case "250000"
                DirectCast(BaudrateToolStripMenuItem.DropDownItems(11), ToolStripMenuItem).Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Sends the same RTS/DTR pulse as Connect without reopening the port, then echoes "Reset..."
    ''' in the terminal.
    ''' </summary>
    Private Sub ResetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetToolStripMenuItem.Click
        Try
            SerialPort1.RtsEnable = True
            SerialPort1.DtrEnable = False
            System.Threading.Thread.Sleep(50)
            SerialPort1.RtsEnable = False
            SerialPort1.DtrEnable = False
            System.Threading.Thread.Sleep(50)
            SerialPort1.RtsEnable = False
            SerialPort1.DtrEnable = True
            ' On a closed port these Discard calls throw, so the echo is skipped.
            SerialPort1.DiscardInBuffer()
            SerialPort1.DiscardOutBuffer()
            TextBoxTerminal.AppendText("Reset..." & vbCrLf)
            TextBoxTerminal.ScrollToCaret()

        Catch ex As Exception
            'Do nothing
        End Try

    End Sub

#End Region


#Region "Serial data read"

    ''' <summary>
    ''' Raised on a worker thread, not the UI thread; it reads whatever is waiting and hands the
    ''' bytes to doUpdate through sc.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived

        Try
            Try
                ' Waiting 50 ms lets the rest of a burst arrive, so it is read and shown as one
                ' chunk instead of many tiny events.
                Thread.Sleep(50)
                Dim byteCount As Integer = SerialPort1.BytesToRead
                ' Sized from BytesToRead; for 0 bytes this is an empty array and nothing is read.
                buffer = New Byte(byteCount - 1) {}
                SerialPort1.Read(buffer, 0, byteCount)
            Catch x As Exception
                ' A failed read drops the chunk and posts nothing.
                Return
            End Try
            ' Post queues doUpdate on the UI thread and returns at once, so this worker thread
            ' never waits on the UI.
            sc.Post(Sub(provided) Me.doUpdate(DirectCast(provided, Byte())), buffer)

        Catch tout As TimeoutException
            SerialPort1.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread; it decodes a chunk, appends it to TempBuffer and the text box, and
    ''' scrolls to the end.
    ''' </summary>
    Private Sub doUpdate(ByVal buffer As Byte())
        Try
            ' ASCII decoding turns bytes above 127 into "?", whatever encoding the port is set to.
            Dim word As String = System.Text.Encoding.ASCII.GetString(buffer, 0, buffer.Length)
            TempBuffer += word
            'Append the data to the screen, on the GUI thread
            TextBoxTerminal.AppendText(word)
            TextBoxTerminal.ScrollToCaret()
        Catch

        End Try

    End Sub

#End Region

#Region "Buttons/shortcuts terminal"

    ''' <summary>
    ''' Clears only what is shown; TempBuffer keeps its contents.
    ''' </summary>
    Private Sub ButtonClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClrTerminal.Click

        TextBoxTerminal.Clear()

    End Sub

    ''' <summary>
    ''' Each button sends a single character; sendToCom adds the line ending.
    ''' </summary>
    Private Sub ButtonServoOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonServoOffset.Click
        sendToCom("O")

    End Sub

    Private Sub ButtonLeg1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg1.Click
        ' The six leg buttons send digits "0" to "5", one lower than the number in the button's
        ' name.
        sendToCom("0")
    End Sub

    Private Sub ButtonLeg2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg2.Click
        sendToCom("1")
    End Sub

    Private Sub ButtonLeg3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg3.Click
        sendToCom("2")
    End Sub

    Private Sub ButtonLeg4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg4.Click
        sendToCom("3")
    End Sub

    Private Sub ButtonLeg5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg5.Click
        sendToCom("4")
    End Sub

    Private Sub ButtonLeg6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeg6.Click
        sendToCom("5")
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        ' The remaining buttons send "$", "Y", "N", "+", "-" and "*".
        sendToCom("$")
    End Sub

    Private Sub ButtonYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonYes.Click
        sendToCom("Y")
    End Sub

    Private Sub ButtonNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNo.Click
        sendToCom("N")
    End Sub

    Private Sub ButtonPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlus.Click
        sendToCom("+")
    End Sub

    Private Sub ButtonMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMinus.Click
        sendToCom("-")
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        sendToCom("*")
    End Sub

#End Region

#Region "Send to com"

    ''' <summary>
    ''' Writes one command with line-ending characters and echoes it in the terminal; it marshals
    ''' itself onto the UI thread when called from another thread.
    ''' </summary>
    Private Sub sendToCom(ByVal command As String)
        Try
            ' "And" does not short-circuit, so every InvokeRequired is evaluated. All these
            ' buttons belong to this form, so they report the same thread state.
            If ButtonNext.InvokeRequired And ButtonServoOffset.InvokeRequired And _
                ButtonLeg1.InvokeRequired And ButtonLeg2.InvokeRequired And _
                ButtonLeg3.InvokeRequired And ButtonLeg4.InvokeRequired And _
                ButtonLeg5.InvokeRequired And ButtonLeg6.InvokeRequired And _
                ButtonExit.InvokeRequired And ButtonYes.InvokeRequired And _
                ButtonNo.InvokeRequired And ButtonNext.InvokeRequired And _
                ButtonPlus.InvokeRequired And ButtonMinus.InvokeRequired Then

                ' Invoke runs sendToCom again on the UI thread, where this test is False and the
                ' Else branch does the write.
                Dim d As New SetTextCallback(AddressOf sendToCom)
                Me.Invoke(d, New Object() {command})
            Else
                ' Any bytes still waiting to be sent are dropped, so only this command goes out.
                SerialPort1.DiscardOutBuffer()
                SerialPort1.Write(command)
                ' LF is written before CR; for "Y" the bytes sent are "Y", LF, CR.
                SerialPort1.Write(vbLf)
                SerialPort1.Write(vbCr)
                TextBoxTerminal.AppendText("Send: " & command & vbCrLf)
                TextBoxTerminal.ScrollToCaret()
            End If
        Catch x As Exception

        End Try
    End Sub

#End Region

#Region "USB detect device" 'when the device is connect when the device is disconnect 
    ' Catches the connect and disconnect device events
    Public WithEvents w As ManagementEventWatcher
    ' Used for the asynchronous event watcher query
    Private q As WqlEventQuery

    ''' <summary>
    ''' Set by the watcher's thread and cleared by the timer on the UI thread, so the menu rebuild
    ''' always runs on the UI thread.
    ''' </summary>
    Public UsbChangeID_MainForm As Boolean = False
    ''' <summary>
    ''' This is the event handler for USB Connect and Disconnect. It sets the 
    ''' UsbChangeID_MainForm flag to indicate that the USB was changed and something
    ''' has to be done. UsbChangeID_MainForm is checked by a timer so the timing
    ''' can be set to the lowest practical delay time.
    ''' </summary>
    Private Sub Usb_EventArrived(ByVal sender As Object, ByVal e As EventArrivedEventArgs) Handles w.EventArrived
        UsbChangeID_MainForm = True
    End Sub
    ''' <summary>
    ''' This function determines whether you need to update or not. 
    ''' </summary>
    Private Sub TimerComport_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerComport.Tick
        ' The flag is cleared before the scan, so an event that arrives during the scan triggers
        ' one more scan on a later tick.
        If UsbChangeID_MainForm Then                'True when a USB connect or disconnect event was detected
            UsbChangeID_MainForm = False
            ComportIsArduino()
        End If
    End Sub
    ''' <summary>
    ''' This function check for ardunio devices, gty the ardunio name and comport
    ''' </summary>
    Private Sub ComportIsArduino()
        ' Rebuilds the port menu from the WMI devices whose Caption contains "(COM". It ticks the
        ' saved port if present, or disables the command controls if the saved port is gone.
        Try
            Dim arduino_find As Boolean = False
            Dim captions As List(Of String) = Nothing
            'check if device arduino in plug in windows
            SelectComportToolStripMenuItem.DropDownItems.Clear()

            ComportListIndex = 0    'Reset from count 0 ( Comport )
            ' The LIKE pattern matches captions such as "USB Serial Device (COM3)"; the captions
            ' are copied to a list before the searcher is disposed.
            Using searcher = New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_PnPEntity WHERE Caption like '%(COM%'")
                captions = (From i In searcher.Get().Cast(Of ManagementBaseObject)() Select caption = i("Caption").ToString()).ToList()
            End Using

            'Sort the strings in the list (things like "COM10" appear before "COM3")
            captions.Sort()
            ' A caption that fails to parse (for example, ")" before "(" gives a negative Mid
            ' length) throws inside the inner Try and is skipped without advancing
            ' ComportListIndex.
            For Each device_caption In captions
                Try
                    'Name comport
                    Dim name1 As String = Trim(Mid(device_caption, InStr(device_caption, "(", CompareMethod.Text) + 1, InStr(device_caption, ")", CompareMethod.Text) - InStr(device_caption, "(", CompareMethod.Text) - 1))
                    'Replace the "(" and ")" characters with empty strings "" (remove)
                    name1 = name1.Replace("(", "").Replace(")", "")
                    'Convert symbol to number
                    name1 = "COM" & ConvertSymbol(name1)

                    'Name arduino device
                    Dim name2 As String = Trim(Mid(device_caption, InStr(device_caption, "-", CompareMethod.Text) + 1, InStr(device_caption, "(", CompareMethod.Text) - InStr(device_caption, "-", CompareMethod.Text) - 1))
                    ' Example: "USB Serial Device (COM3)" has "(" at 19 and ")" at 24, so name1 is
                    ' Mid(…, 20, 4) = "COM3". With no "-", InStr gives 0, so name2 is the first 18
                    ' characters, "USB Serial Device". The menu text becomes "(COM3) USB Serial
                    ' Device".
                    name2 = "(" & name1 & ")" & " " & name2     ' "(" & ")" Add this symbol for the combobox

                    'Add to menu
                    SelectComportToolStripMenuItem.DropDownItems.Add(name2)
                    ' The items are new after Clear, so handlers are attached again on every scan.
                    AddHandler SelectComportToolStripMenuItem.DropDownItems(ComportListIndex).Click, AddressOf ComportSelected_Click

                    'Get name device arduino and comport
                    If ComportUserSelected = name1 Then ' <- Device is plugged in
                        ' Strips "(COM3) " from the menu text, leaving the device name for the
                        ' status label.
                        DirectCast(SelectComportToolStripMenuItem.DropDownItems(ComportListIndex), ToolStripMenuItem).Checked = True
                        name2 = Trim(Mid(name2, InStr(name2, ")", CompareMethod.Text) + 1))    'Name arduino without "comport number"
                        ComportInfo.Text = "Comport: (" & ComportUserSelected & ") " & name2
                        arduino_find = True
                    Else
                        ' Runs for a non-matching caption only if no earlier caption matched and
                        ' no caption in the whole list contains "(" & saved port & ")"; if the
                        ' saved port exists anywhere, this branch never disables anything.
                        If arduino_find = False AndAlso Not captions.Exists(Function(caption) caption.Contains("(" & ComportUserSelected & ")")) Then
                            TermZeroComport_open = False
                            ConnectToolStripMenuItem.Enabled = False
                            DisconnectToolStripMenuItem.Enabled = False
                            ResetToolStripMenuItem.Enabled = False
                            BaudrateToolStripMenuItem.Enabled = True
                            SelectComportToolStripMenuItem.Enabled = True
                            ButtonServoOffset.Enabled = False
                            ButtonLeg1.Enabled = False
                            ButtonLeg2.Enabled = False
                            ButtonLeg3.Enabled = False
                            ButtonLeg4.Enabled = False
                            ButtonLeg5.Enabled = False
                            ButtonLeg6.Enabled = False
                            ButtonExit.Enabled = False
                            ButtonYes.Enabled = False
                            ButtonNo.Enabled = False
                            ButtonNext.Enabled = False
                            ButtonPlus.Enabled = False
                            ButtonMinus.Enabled = False
                            ComportInfo.Text = "Comport: "
                        End If
                    End If
                    ' Advances only after the item was added, so the next entry's handler and
                    ' check mark use its own index.
                    ComportListIndex = ComportListIndex + 1
                Catch ex As Exception
                    'Do nothing
                End Try
            Next
            'If there is no hexapod connected
            If captions.Count = 0 Then
                ' With no COM devices at all the loop never runs, so this block applies the
                ' disconnected, port-less state.
                TermZeroComport_open = False
                ConnectToolStripMenuItem.Enabled = False
                DisconnectToolStripMenuItem.Enabled = False
                ResetToolStripMenuItem.Enabled = False
                BaudrateToolStripMenuItem.Enabled = True
                SelectComportToolStripMenuItem.Enabled = True
                ButtonServoOffset.Enabled = False
                ButtonLeg1.Enabled = False
                ButtonLeg2.Enabled = False
                ButtonLeg3.Enabled = False
                ButtonLeg4.Enabled = False
                ButtonLeg5.Enabled = False
                ButtonLeg6.Enabled = False
                ButtonExit.Enabled = False
                ButtonYes.Enabled = False
                ButtonNo.Enabled = False
                ButtonNext.Enabled = False
                ButtonPlus.Enabled = False
                ButtonMinus.Enabled = False
                ComportInfo.Text = "Comport: "
            End If
        Catch p As ManagementException
        End Try
    End Sub

    ''' <summary>
    ''' Shared Click handler for every port item; it moves the check mark to the clicked item and
    ''' parses the port name and device name back out of its text.
    ''' </summary>
    Private Sub ComportSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The sender's position in the menu identifies which port was clicked.
            Dim index_select_Menurow As Integer = SelectComportToolStripMenuItem.DropDownItems.IndexOf(DirectCast(sender, ToolStripItem))  'Select menu point
            ' Clear all selects
            For i As Integer = 0 To SelectComportToolStripMenuItem.DropDownItems.Count - 1
                DirectCast(SelectComportToolStripMenuItem.DropDownItems(i), ToolStripMenuItem).Checked = False
            Next
            'Set the selected comport menu point
            DirectCast(SelectComportToolStripMenuItem.DropDownItems(index_select_Menurow), ToolStripMenuItem).Checked = True
            Dim name2 As String = SelectComportToolStripMenuItem.DropDownItems(index_select_Menurow).Text   'Get the string value from the menurow
            'Extract comport
            Dim name1 As String = Trim(Mid(name2, InStr(name2, "(", CompareMethod.Text) + 1, InStr(name2, ")", CompareMethod.Text) - InStr(name2, "(", CompareMethod.Text) - 1))
            'Replace the "(" and ")" characters with empty strings "" (remove the "(" and ")" in the word (comport))
            name1 = name1.Replace("(", "").Replace(")", "")
            'Convert symbol to number
            name1 = "COM" & ConvertSymbol(name1)
            'Find only the arduino name
            name2 = Trim(Mid(name2, InStr(name2, ")", CompareMethod.Text) + 1))
            ' Example: "(COM3) USB Serial Device" gives "COM3" here and "USB Serial Device" as
            ' name2. The port is used on the next Connect, and this menu is disabled while
            ' connected.
            ComportUserSelected = name1
            ConnectToolStripMenuItem.Enabled = True
            ComportInfo.Text = "Comport: (" & ComportUserSelected & ") " & name2
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub


    ''' <summary>
    ''' Keeps only the digits of the text: "COM12" becomes "12". It returns "-1" when there are no
    ''' digits and "" if the regex throws, giving port names "COM-1" or "COM".
    ''' </summary>
    Private Function ConvertSymbol(ByVal str As String) As String
        Try
            Dim sb As New StringBuilder
            ' "[0-9]*" also matches empty strings between characters; appending those adds
            ' nothing, so the result is all the digits joined in order.
            For Each m As Match In Regex.Matches(str, "[0-9]*", RegexOptions.None)
                sb.Append(m.Value)
            Next
            ' For example, "COMX" has no digits, so the caller builds "COM-1".
            If sb.ToString().Equals("") Then Return "-1"
            Return sb.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region

End Class
