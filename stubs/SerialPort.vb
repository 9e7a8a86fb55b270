' Stand-in for System.IO.Ports.SerialPort, built in where the build is not on Windows (Mono's does
' not work with the pseudo-terminal of the device stand-in). Open opens PortName as a path, such
' as ./COM3; RTS and DTR have no line on a pseudo-terminal, so only their values are kept.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Component

        Private port As FileStream
        Private ReadOnly received As New List(Of Byte)

        Public Property Encoding As Encoding = New ASCIIEncoding()
        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property ReadBufferSize As Integer = 4096
        Public Property DataBits As Integer = 8
        Public Property Parity As Parity = Parity.None
        Public Property StopBits As StopBits = StopBits.One
        Public Property ReceivedBytesThreshold As Integer = 1
        Public Property ReadTimeout As Integer = -1
        Public Property WriteTimeout As Integer = -1
        Public Property RtsEnable As Boolean
        Public Property DtrEnable As Boolean

        ''' <summary>
        ''' Raised on the reader thread when bytes have arrived.
        ''' </summary>
        Public Event DataReceived As SerialDataReceivedEventHandler

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return port IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            port = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim reader As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
            reader.Start(port)
        End Sub

        Public Sub Close()
            If port Is Nothing Then Return
            port.Close()
            port = Nothing
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                OpenPort()
                SyncLock received
                    Return received.Count
                End SyncLock
            End Get
        End Property

        Public Function Read(buffer As Byte(), offset As Integer, count As Integer) As Integer
            OpenPort()
            SyncLock received
                count = Math.Min(count, received.Count)
                received.CopyTo(0, buffer, offset, count)
                received.RemoveRange(0, count)
            End SyncLock
            Return count
        End Function

        Public Sub Write(text As String)
            Dim bytes As Byte() = Encoding.GetBytes(text)
            OpenPort().Write(bytes, 0, bytes.Length)
            port.Flush()
        End Sub

        Public Sub DiscardInBuffer()
            OpenPort()
            SyncLock received
                received.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Every Write is flushed at once, so nothing waits to be sent.
        ''' </summary>
        Public Sub DiscardOutBuffer()
            OpenPort()
        End Sub

        Private Function OpenPort() As FileStream
            If port Is Nothing Then Throw New InvalidOperationException("The port is closed.")
            Return port
        End Function

        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public Revents As Short
        End Structure

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function poll(fds As PollFd(), count As UInteger, timeout As Integer) As Integer
        End Function

        ''' <summary>
        ''' Waits with poll rather than a blocking read, so that a closed port's thread ends instead
        ''' of taking the bytes meant for the next Open.
        ''' </summary>
        Private Sub ReadLoop(state As Object)
            Dim stream As FileStream = DirectCast(state, FileStream)
            Dim chunk(ReadBufferSize - 1) As Byte
            Dim fds() As PollFd = {New PollFd With {.Fd = stream.SafeFileHandle.DangerousGetHandle().ToInt32(), .Events = 1}}
            Try
                Do While port Is stream
                    If poll(fds, 1, 100) > 0 AndAlso port Is stream Then
                        Dim count As Integer = stream.Read(chunk, 0, chunk.Length)
                        If count = 0 Then Exit Do
                        SyncLock received
                            received.AddRange(chunk.Take(count))
                        End SyncLock
                        RaiseEvent DataReceived(Me, CType(Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {SerialData.Chars}, Nothing), SerialDataReceivedEventArgs))
                    End If
                Loop
            Catch ex As Exception
                ' The port was closed, or the device went away; Write then fails.
            End Try
        End Sub
    End Class

End Namespace
