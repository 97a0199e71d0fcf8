' Holds one process-wide SQLite connection and exposes it through a single shared instance,
' created when the class's shared fields are initialized. Constructing that instance opens the
' database file, builds the initial tables when the file is new, and applies the settings-table
' upgrade on every start. Callers get the instance from GetInstance and then run parameterized
' queries or statements on the shared connection. Transactions are kept on a shared command object
' between the Begin, Rollback and End calls.
Imports System.Data
Imports System.Data.SQLite

Namespace SQLiteManager
Public Class SQLite
    Implements IDisposable

    ''' <summary>
    ''' Shared initializers run in declaration order, so this Nothing is assigned before the
    ''' instance below opens the connection; declaring the instance first would let this line
    ''' overwrite the opened connection.
    ''' </summary>
    Private Shared _conn As SQLiteConnection = Nothing
    Private Shared _cmd As SQLiteCommand = New SQLiteCommand
    Private Shared _sqlite As SQLite = New SQLite()

    ''' <summary>
    ''' Instance property initializers run before the constructor body, so ConnectionOpen already
    ''' sees these values; a relative path resolves against the process working directory.
    ''' </summary>
    Property DBPATH As String = "drasatra.db"
    Property DBVER As String = "3"

    Private Sub New()
        ConnectionOpen()
    End Sub

    Public Shared Function GetInstance() As SQLite
        Return _sqlite
    End Function

    ''' <summary>
    ''' The statement runs twice: first through a reader that is closed without being read, then
    ''' through a data adapter that is given the same parameters and fills the returned table.
    ''' SQLite errors are rethrown as a plain Exception that keeps only the message.
    ''' </summary>
    Friend Function ExecuteQuery(strSql As String, ParamArray parameters() As SQLiteParameter) As DataTable
        Try
            Dim dt As New DataTable
            Dim da As SQLiteDataAdapter
            Dim cmd As SQLiteCommand = _conn.CreateCommand

            cmd.CommandText = strSql
            cmd.Parameters.AddRange(parameters)

            Dim dr As SQLiteDataReader = cmd.ExecuteReader
            dr.Close()
            cmd.Dispose()
            da = New SQLiteDataAdapter(strSql, _conn)
            da.SelectCommand.Parameters.AddRange(parameters)
            da.Fill(dt)
            da.Dispose()
            Return dt
        Catch ex As SQLiteException
            Throw New Exception(ex.Message)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected row count, or -1 without running anything when the connection is not
    ''' open; any exception is rethrown as a plain Exception that keeps only the message.
    ''' </summary>
    Friend Function ExecuteNonQuery(strSql As String, ParamArray parameters() As SQLiteParameter) As Integer
        Dim rowCount As Integer = -1
        Try
            If Not (_conn.State = ConnectionState.Open) Then
                Return rowCount
            End If
            Dim cmd As SQLiteCommand = _conn.CreateCommand
            cmd.CommandText = strSql
            cmd.Parameters.AddRange(parameters)
            rowCount = cmd.ExecuteNonQuery()
        Catch ex As SQLiteException
            Throw New Exception(ex.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return rowCount
    End Function

    ''' <summary>
    ''' Only a closed connection is rejected up front; the new transaction is stored on the shared
    ''' command so that Rollback and EndTransaction can reach it. Errors go to debug output and
    ''' return False.
    ''' </summary>
    Friend Function BeginTransaction() As Boolean
        Try
            If _conn.State = ConnectionState.Closed Then
                Return False
            End If

            _cmd.Transaction = _conn.BeginTransaction()
            Return True
        Catch ex As SQLiteException
            Debug.WriteLine(ex.Message)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        Return False
    End Function

    Friend Function Rollback() As Boolean
        Try
            ' If no transaction was begun, the property is Nothing and the resulting exception is
            ' caught, so the method returns False instead of throwing.
            _cmd.Transaction.Rollback()
            Return True 'rollback
        Catch ex As SQLiteException
            Debug.WriteLine(ex.Message)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        Return False
    End Function


    Friend Function EndTransaction() As Boolean 'commit
        Try
            ' Any failure, including the case where no transaction exists, is written to debug
            ' output and returns False.
            _cmd.Transaction.Commit()
            Return True
        Catch ex As SQLiteException
            Debug.WriteLine(ex.Message)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Return False
    End Function

    Friend Sub ConnectionClose()
        If (_conn.State = ConnectionState.Open) Then
            _conn.Close()
        End If
    End Sub

    Private Sub ConnectionOpen()
        ' The existence check must come before opening, because opening a missing file creates it.
        ' Tables are built only for a new file, since plain CREATE TABLE fails on tables that
        ' already exist.
        If (Not System.IO.File.Exists(DBPATH)) Then
            setConnection()
            createTable()
        Else
            setConnection()
        End If
        ' Runs on every start; IF NOT EXISTS makes it do nothing once m_common_settings exists.
        dbVersionUp_110()
    End Sub

    Private Sub setConnection()
        _conn = New SQLiteConnection
        ' With the defaults this gives "Data Source=drasatra.db;Version=3;".
        _conn.ConnectionString = String.Format("Data Source={0};Version={1};", DBPATH, DBVER)
        _conn.Open()
        MyLogger.Debug("ConnectionOpen")
    End Sub

    Private Sub dbVersionUp_110()
        Dim cmd As SQLiteCommand = _conn.CreateCommand
        Dim sql As String = String.Empty
        sql = "CREATE TABLE IF NOT EXISTS m_common_settings(" &
            "  id INTEGER PRIMARY KEY AUTOINCREMENT" &
            "  ,name VARCHAR(100)" &
            "  ,data VARCHAR(100)" &
            "  ,sort INTEGER DEFAULT 0" &
            "  ,last_time default CURRENT_TIMESTAMP" &
            "  ) "

        cmd.CommandText = sql
        cmd.ExecuteNonQuery()

        MyLogger.Debug("m_common_settings create")
    End Sub

    ''' <summary>
    ''' If one statement fails, the tables already created remain and the exception propagates out
    ''' of the constructor.
    ''' </summary>
    Private Sub createTable()
        Dim cmd As SQLiteCommand = _conn.CreateCommand
        Dim sql As String = String.Empty
        sql = "CREATE TABLE m_jigyoshos(" &
            "  id INTEGER PRIMARY KEY AUTOINCREMENT" &
            "  ,user_id VARCHAR(100)" &
            "  ,code VARCHAR(100)" &
            "  ,name VARCHAR(100)" &
            "  ,sort INTEGER DEFAULT 0" &
            "  ,last_time default CURRENT_TIMESTAMP" &
            "  ,etc1 VARCHAR(200)" &
            "  ,etc2 VARCHAR(200)" &
            "  ,etc3 VARCHAR(200)" &
            "  ,etc4 VARCHAR(200)" &
            "  ,etc5 VARCHAR(200)" &
            "  ) "

        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        MyLogger.Debug("m_jigyoshos create")

        sql = "CREATE TABLE m_users (" &
            "  id INTEGER primary key AUTOINCREMENT" &
            " ,user_id VARCHAR(100)" &
            "  ,passwd VARCHAR(100)" &
            "  ,name VARCHAR(100)" &
            "  ,msg_dsp_flg INTEGER" &
            "  ,sort INTEGER" &
            "  ,last_time default CURRENT_TIMESTAMP" &
            "  ,etc1 VARCHAR(200)" &
            "  ,etc2 VARCHAR(200)" &
            "  ,etc3 VARCHAR(200)" &
            "  ,etc4 VARCHAR(200)" &
            "  ,etc5 VARCHAR(200)" &
            "  )"

        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        MyLogger.Debug("m_users create")

        sql = "CREATE TABLE m_systems (" &
            "  id INTEGER primary key AUTOINCREMENT" &
            " ,db_ver VARCHAR(100)" &
            "  ,db_ver_updated VARCHAR(100)" &
            "  ,last_time default CURRENT_TIMESTAMP" &
            "  ,etc1 VARCHAR(200)" &
            "  ,etc2 VARCHAR(200)" &
            "  ,etc3 VARCHAR(200)" &
            "  ,etc4 VARCHAR(200)" &
            "  ,etc5 VARCHAR(200)" &
            "  )"
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        MyLogger.Debug("m_systems create")
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only sets the flag; the shared connection stays open until ConnectionClose is called.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
End Namespace
