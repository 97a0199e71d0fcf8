Imports System.Data.SQLite

Public Class m_jigyoshos
    ' データベース名
    Public Const DBNAME As String = "m_jigyoshos"

    Private clsSQLite As SQLiteManager.SQLite = SQLiteManager.SQLite.GetInstance()

    Public Property UserId As String
    Public Property Code As String
    Public Property Sort As Integer

    ''' <summary>Number of offices registered for a user.</summary>
    Public Shared Function getCountByUserId(userId As String, db As SQLiteManager.SQLite) As Integer
        Dim dt As DataTable = db.ExecuteQuery("SELECT COUNT(*) FROM m_jigyoshos WHERE user_id = @user_id",
                                              New SQLiteParameter("@user_id", userId))
        Return Convert.ToInt32(dt.Rows(0)(0))
    End Function

    ''' <summary>Deletes every office of a user; False when there was none.</summary>
    Public Shared Function deleteByUserId(userId As String, db As SQLiteManager.SQLite) As Boolean
        Dim rslt As Integer = db.ExecuteNonQuery("DELETE FROM m_jigyoshos WHERE user_id = @user_id",
                                                 New SQLiteParameter("@user_id", userId))
        Return rslt > 0
    End Function

    ' 追加
    Public Function insert() As Boolean
        Dim rslt As Integer = clsSQLite.ExecuteNonQuery("INSERT INTO m_jigyoshos (user_id, code, sort) VALUES (@user_id, @code, @sort)",
                                                        New SQLiteParameter("@user_id", Me._UserId),
                                                        New SQLiteParameter("@code", Me._Code),
                                                        New SQLiteParameter("@sort", Me._Sort))
        Return rslt > 0
    End Function
End Class
