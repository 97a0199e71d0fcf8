Imports System.Data.SQLite

Public Class m_users
    ' データベース名
    Public Const DBNAME As String = "m_users"

    Private clsSQLite As SQLiteManager.SQLite = SQLiteManager.SQLite.GetInstance()

    Public Property UserId As String
    ''' <summary>Nothing when the password is not to be saved; it is stored as ''.</summary>
    Public Property Passwd As String

    ''' <summary>True when a user with this ID is registered.</summary>
    Public Shared Function checkRegistedUserId(userId As String, db As SQLiteManager.SQLite) As Boolean
        Dim dt As DataTable = db.ExecuteQuery("SELECT id FROM m_users WHERE user_id = @user_id",
                                              New SQLiteParameter("@user_id", userId))
        Return dt.Rows.Count > 0
    End Function

    ' 追加・更新
    ''' <summary>
    ''' Updates the password of a registered user, or adds the user after the last one in sort
    ''' order.
    ''' </summary>
    Public Function regist() As Boolean
        Dim passwd As String = If(Me._Passwd, String.Empty)
        Dim rslt As Integer = clsSQLite.ExecuteNonQuery("UPDATE m_users SET passwd = @passwd WHERE user_id = @user_id",
                                                        New SQLiteParameter("@passwd", passwd),
                                                        New SQLiteParameter("@user_id", Me._UserId))
        If rslt = 0 Then
            rslt = clsSQLite.ExecuteNonQuery("INSERT INTO m_users (user_id, passwd, sort) " &
                                             "VALUES (@user_id, @passwd, (SELECT IFNULL(MAX(sort), 0) + 1 FROM m_users))",
                                             New SQLiteParameter("@user_id", Me._UserId),
                                             New SQLiteParameter("@passwd", passwd))
        End If
        Return rslt > 0
    End Function

    ' 削除
    Public Function delete() As Boolean
        Dim rslt As Integer = clsSQLite.ExecuteNonQuery("DELETE FROM m_users WHERE user_id = @user_id",
                                                        New SQLiteParameter("@user_id", Me._UserId))
        Return rslt > 0
    End Function
End Class
