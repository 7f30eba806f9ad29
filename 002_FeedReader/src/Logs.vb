' Appends timestamped messages to a per-day text file when logging is enabled. Every Logs instance
' shares one single-slot Semaphore, so writes from this class happen one at a time. A message is
' dropped silently when the slot cannot be had or the write fails.
Imports System.Threading
Public Class Logs
    Private Shared logsSemaphore As Semaphore = New Semaphore(1, "Logs parser")
    Private logsFolder As String
    Private activateLogs As Boolean

    Public Sub New(ByVal logsPath As String, ByVal activate As Boolean)
        logsFolder = logsPath
        activateLogs = activate
    End Sub

    Public Sub WriteLogs(ByVal text As String)
        If activateLogs Then
            Dim logFile As String
            Dim currentDate As DateTime = DateTime.Now
            ' The folder is joined with no separator, so logsPath must end with one. Month and day
            ' are not padded; for example, the 5th gives "_5", not "_05".
            logFile = logsFolder & currentDate.Year.ToString & "_" & currentDate.Month.ToString & "_" & currentDate.Day.ToString & "_parser.txt"
            Dim acquired As Boolean = False
            Try
                ' This is 1000 polling attempts a millisecond apart, about a second. If the slot is
                ' not obtained, the message is dropped.
                acquired = logsSemaphore.Acquire(1000)
                If acquired Then
                    Using sw As IO.StreamWriter = IO.File.AppendText(logFile)
                        sw.WriteLine(Now.ToLongTimeString)
                        sw.WriteLine(text)
                        sw.WriteLine()
                        sw.Flush()
                        sw.Close()
                    End Using
                End If
            Catch ex As Exception
            Finally
                ' The slot is released only if it was taken, so a timed-out call never raises the
                ' count.
                If acquired Then logsSemaphore.Release()
            End Try
        End If
    End Sub
End Class
