' Stand-in for the WMI classes of System.Management that FormMain calls, built in where the build
' is not on Windows (WMI is a Windows service). The serial ports present are the entries named
' COM<number> in the working folder, each with the Caption "Serial Device (COMn)".
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.System.Management

    Public Class ManagementException
        Inherits Exception
    End Class

    Public Class ManagementBaseObject
        Private ReadOnly properties As Dictionary(Of String, Object)

        Friend Sub New(properties As Dictionary(Of String, Object))
            Me.properties = properties
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return properties(propertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly queryString As String

        Public Sub New(scope As String, queryString As String)
            Me.queryString = queryString
        End Sub

        ''' <summary>
        ''' The serial ports present whose property matches the query's "WHERE property LIKE
        ''' 'pattern'" (% any text, _ one character, case ignored as in WQL).
        ''' </summary>
        Public Function [Get]() As List(Of ManagementBaseObject)
            Dim found As New List(Of ManagementBaseObject)
            Dim where As Match = Regex.Match(queryString, "WHERE\s+(\w+)\s+LIKE\s+'([^']*)'", RegexOptions.IgnoreCase)
            Dim pattern As String = "^" & Regex.Escape(where.Groups(2).Value).Replace("%", ".*").Replace("_", ".") & "$"
            For Each port As String In SerialPortNames()
                Dim properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                properties("Caption") = "Serial Device (" & port & ")"
                If Not where.Success OrElse Regex.IsMatch(CStr(properties(where.Groups(1).Value)), pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    found.Add(New ManagementBaseObject(properties))
                End If
            Next
            Return found
        End Function

        Friend Shared Function SerialPortNames() As List(Of String)
            Dim names As New List(Of String)
            For Each entry As String In Directory.GetFileSystemEntries(Environment.CurrentDirectory)
                Dim name As String = Path.GetFileName(entry)
                ' A link whose device has gone is not a port that is present.
                If IsSerialPortName(name) AndAlso File.Exists(entry) Then names.Add(name)
            Next
            Return names
        End Function

        Friend Shared Function IsSerialPortName(name As String) As Boolean
            Return Regex.IsMatch(name, "^COM[0-9]+$")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class WqlEventQuery
        Public Sub New(queryString As String)
        End Sub
    End Class

    Public Class EventArrivedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Raises EventArrived when a serial port appears in the working folder or goes from it.
    ''' </summary>
    Public Class ManagementEventWatcher
        Private ReadOnly folderWatcher As New FileSystemWatcher()

        Public Event EventArrived(sender As Object, e As EventArrivedEventArgs)

        Public Sub New(query As WqlEventQuery)
            AddHandler folderWatcher.Created, AddressOf FolderChanged
            AddHandler folderWatcher.Deleted, AddressOf FolderChanged
        End Sub

        Private Sub FolderChanged(sender As Object, e As FileSystemEventArgs)
            If ManagementObjectSearcher.IsSerialPortName(e.Name) Then RaiseEvent EventArrived(Me, New EventArrivedEventArgs())
        End Sub

        Public Sub Start()
            folderWatcher.Path = Environment.CurrentDirectory
            folderWatcher.EnableRaisingEvents = True
        End Sub

        Public Sub [Stop]()
            folderWatcher.EnableRaisingEvents = False
        End Sub
    End Class

End Namespace
