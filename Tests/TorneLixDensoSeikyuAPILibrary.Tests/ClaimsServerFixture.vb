Imports System.IO
Imports System.Text

''' <summary>
''' The claims server stand-in (stubs/ClaimsServer), started in the test process on the port of the
''' library's ServerURL setting (so a stand-in started by hand on that port must be stopped first), with
''' a data folder that the tests of the "ClaimsServer" collection empty and seed.
''' </summary>
Public Class ClaimsServerFixture
    Implements IDisposable

    Private ReadOnly server As ClaimsServer.Server

    Public Sub New()
        server = ClaimsServer.Server.Start(New Uri(ConstNetwork.URL).Port, Path.Combine(Path.GetTempPath(), "ClaimsServerTests_" & Guid.NewGuid.ToString("N")))
    End Sub

    Public ReadOnly Property DataFolder As String
        Get
            Return server.Records.Folder
        End Get
    End Property

    ''' <summary>Empties the data folder.</summary>
    Public Sub Reset()
        For Each entry In New DirectoryInfo(DataFolder).GetFileSystemInfos()
            If TypeOf entry Is DirectoryInfo Then CType(entry, DirectoryInfo).Delete(True) Else entry.Delete()
        Next
    End Sub

    ''' <summary>Writes a record file: the column line, then one tab-separated line per row.</summary>
    Public Sub Seed(ByVal kind As String, ByVal ParamArray rows As String()())
        Dim lines As New List(Of String) From {String.Join(vbTab, ClaimsServer.Records.Layout(kind))}
        lines.AddRange(rows.Select(Function(r) String.Join(vbTab, r)))
        File.WriteAllLines(Path.Combine(DataFolder, kind & ".tsv"), lines, New UTF8Encoding(False))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Dispose()
        Directory.Delete(DataFolder, True)
    End Sub

End Class

<CollectionDefinition("ClaimsServer")>
Public Class ClaimsServerCollection
    Implements ICollectionFixture(Of ClaimsServerFixture)
End Class
