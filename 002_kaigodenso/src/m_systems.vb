''' <summary>
''' Saves a system version record: callers set DbVer and DbVerUpdated, then regist delegates to
''' insert, which builds an INSERT for m_systems and runs it through the shared SQLite instance.
''' </summary>
Public Class m_systems
  ' データベース名
  Public Const DBNAME As String = "m_systems"

  Private clsSQLite As SQLiteManager.SQLite = SQLiteManager.SQLite.GetInstance()

  Public Property Id As Integer
  Public Property DbVer As String
  Public Property DbVerUpdated As String

  ' 追加
  Public Function regist() As Boolean
    Return insert()
  End Function

  Private Function insert() As Boolean
    Dim strSQL = New System.Text.StringBuilder
    strSQL.Append("INSERT INTO m_systems ( ")
    strSQL.Append("db_ver")
    strSQL.Append(",db_ver_updated")
    strSQL.Append(" ) VALUES ( ")
    ' Quotes are doubled so that each value stays inside its SQL literal, and Id is not written.
    strSQL.Append(String.Format("'{0}'", Replace(Me._DbVer, "'", "''")))
    strSQL.Append(String.Format(",'{0}'", Replace(Me._DbVerUpdated, "'", "''")))
    strSQL.Append(" ) ")

    Console.WriteLine(strSQL.ToString)

    Dim rslt As Integer = clsSQLite.ExecuteNonQuery(strSQL.ToString)
    Console.WriteLine(rslt)
    ' Success means at least one row was affected.
    If rslt > 0 Then
      Return True
    Else
      Return False
    End If
  End Function


End Class
