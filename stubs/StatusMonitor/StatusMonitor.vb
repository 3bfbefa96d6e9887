' Stand-in for the printer maker's status monitor library, which reads a printer's status
' over its port. Here the stand-in printer keeps its status byte as a number in the text
' file <printer name>.status in the system's temp folder (stubs/ap3-printer.sh writes AP3.status).
Public Class StatusMonitor
    Private StatusFile As String
    Private StopWatching As ManualResetEvent

    ' Fails when the printer has no status file.
    Public Function Open(ByVal printerName As String) As Boolean
        Dim statusPath As String = Path.Combine(Path.GetTempPath(), printerName & ".status")
        If Not File.Exists(statusPath) Then Return False
        StatusFile = statusPath
        Return True
    End Function

    Public Function GetStatus() As Integer
        Return Integer.Parse(File.ReadAllText(StatusFile).Trim())
    End Function

    ' Looks at the file a few times a second and calls statusBack, from its own thread,
    ' with the new status each time it changes, until Close.
    Public Sub SetStatusBackFunction(ByVal statusBack As Func(Of Integer, Integer))
        Dim stopped As New ManualResetEvent(False)
        Dim watchedFile As String = StatusFile
        Dim last As Integer = GetStatus()
        StopWatching = stopped
        Dim watcher As New Thread(
            Sub()
                While Not stopped.WaitOne(250)
                    Dim status As Integer
                    Try
                        ' A file caught half written is read again at the next look.
                        If Not Integer.TryParse(File.ReadAllText(watchedFile).Trim(), status) Then Continue While
                    Catch ex As IOException
                        Continue While
                    End Try
                    If status <> last Then
                        last = status
                        statusBack(status)
                    End If
                End While
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    Public Sub Close()
        If StopWatching IsNot Nothing Then StopWatching.Set()
        StopWatching = Nothing
        StatusFile = Nothing
    End Sub
End Class
