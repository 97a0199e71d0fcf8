Imports System.IO

''' <summary>
''' The program keeps drasatra.db and looks for Setting.xml in the current folder: the tests run
''' in a fresh one, entered before SQLite's shared instance first opens the file.
''' </summary>
Friend Module WorkFolder
    Friend ReadOnly Path As String = Enter()

    Private Function Enter() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "kaigodenso.Tests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Return folder
    End Function

    ''' <summary>Runs the writes in one transaction, as the setup forms do.</summary>
    Friend Sub InTransaction(writes As Action)
        Dim db As SQLite = SQLite.GetInstance()
        db.BeginTransaction()
        writes()
        db.EndTransaction()
    End Sub
End Module
