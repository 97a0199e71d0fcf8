Imports System.IO
Imports System.Text

''' <summary>
''' The program's log: one file a day, Logs\denso.MMdd.log under the program's folder. The name
''' comes round again after a year, so frmMain deletes tomorrow's file at each start. It depends on
''' nothing else, so SQLite's shared initialiser can write through it.
''' </summary>
Public Class MyLogger
    Private Shared ReadOnly lockObject As New Object

    Public Shared Sub Info(msg As String)
        Write("INFO", msg)
    End Sub

    Public Shared Sub Debug(msg As String)
        Write("DEBUG", msg)
    End Sub

    Private Shared Sub Write(level As String, msg As String)
        Try
            Dim now As DateTime = DateTime.Now
            Dim logDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
            Dim logPath As String = Path.Combine(logDir, String.Format("denso.{0}.log", now.ToString("MMdd", Globalization.CultureInfo.InvariantCulture)))
            SyncLock lockObject
                Directory.CreateDirectory(logDir)
                File.AppendAllText(logPath, String.Format("{0:yyyy/MM/dd HH:mm:ss.fff} [{1}] {2}{3}", now, level, msg, Environment.NewLine), Encoding.UTF8)
            End SyncLock
        Catch ex As Exception
            ' A log that cannot be written does not stop the program.
        End Try
    End Sub
End Class
