Imports System.Data.SQLite

Public Class m_common_settings
    ' データベース名
    Public Const DBNAME As String = "m_common_settings"

    Private clsSQLite As SQLiteManager.SQLite = SQLiteManager.SQLite.GetInstance()

    Public Property Name As String
    Public Property Data As String

    ''' <summary>The value stored under a name, or "" when there is none.</summary>
    Public Function getByName(name As String, db As SQLiteManager.SQLite) As String
        Dim dt As DataTable = db.ExecuteQuery("SELECT data FROM m_common_settings WHERE name = @name",
                                              New SQLiteParameter("@name", name))
        If dt.Rows.Count = 0 Then
            Return String.Empty
        End If
        Return Convert.ToString(dt.Rows(0)("data"))
    End Function

    ' 追加・更新
    ''' <summary>Updates the value stored under Name, or adds it.</summary>
    Public Function regist() As Boolean
        Dim rslt As Integer = clsSQLite.ExecuteNonQuery("UPDATE m_common_settings SET data = @data WHERE name = @name",
                                                        New SQLiteParameter("@data", Me._Data),
                                                        New SQLiteParameter("@name", Me._Name))
        If rslt = 0 Then
            rslt = clsSQLite.ExecuteNonQuery("INSERT INTO m_common_settings (name, data) VALUES (@name, @data)",
                                             New SQLiteParameter("@name", Me._Name),
                                             New SQLiteParameter("@data", Me._Data))
        End If
        Return rslt > 0
    End Function
End Class
