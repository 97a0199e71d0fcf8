''' <summary>
''' m_users, m_jigyoshos and m_common_settings against the program's own drasatra.db.
''' </summary>
Public Class TableTests
    ''' <summary>
    ''' Shared instance; it must not be opened before the current folder is switched.
    ''' </summary>
    Private ReadOnly db As SQLite

    Public Sub New()
        ' Touching WorkFolder.Path runs the module's initializer, so the current folder changes
        ' before GetInstance opens the database.
        Assert.NotNull(WorkFolder.Path)
        db = SQLite.GetInstance()
    End Sub

    ''' <summary>
    ''' Filters the whole sorted table in memory with DataTable.Select; returns an empty array when
    ''' no row matches.
    ''' </summary>
    Private Function UserRow(userId As String) As DataRow()
        Return db.ExecuteQuery("SELECT * FROM m_users ORDER BY sort").Select(String.Format("user_id = '{0}'", userId))
    End Function

    <Fact>
    Public Sub NewUsersGoLastAndResavingUpdatesThePassword()
        Dim first As New m_users With {.UserId = "KJ000000000001"}
        Dim second As New m_users With {.UserId = "HD0000000002", .Passwd = "secret"}
        ' Both inserts run in one transaction, committed by EndTransaction.
        WorkFolder.InTransaction(Sub()
                                     Assert.True(first.regist())
                                     ' A query in the same transaction sees the write before the commit.
                                     Assert.True(m_users.checkRegistedUserId("KJ000000000001", db))
                                     Assert.True(second.regist())
                                 End Sub)

        ' An unsaved password is stored as '', which frmMain shows as a label text.
        Assert.Equal("", UserRow("KJ000000000001")(0)("passwd"))
        ' New users are appended: the second one's sort is one above the first's.
        Dim firstSort As Integer = CInt(UserRow("KJ000000000001")(0)("sort"))
        Assert.Equal(firstSort + 1, CInt(UserRow("HD0000000002")(0)("sort")))
        Assert.True(m_users.checkRegistedUserId("HD0000000002", db))
        Assert.False(m_users.checkRegistedUserId("HD9999999999", db))

        ' Re-registering the same ID updates in place: still one row, new password, same sort.
        first.Passwd = "changed"
        WorkFolder.InTransaction(Sub() Assert.True(first.regist()))
        Dim rows As DataRow() = UserRow("KJ000000000001")
        Assert.Single(rows)
        Assert.Equal("changed", rows(0)("passwd"))
        Assert.Equal(firstSort, CInt(rows(0)("sort")))
    End Sub

    <Fact>
    Public Sub DeletingAUserTakesHisOfficesAlong()
        Const userId As String = "HD0000000003"
        WorkFolder.InTransaction(Sub()
                                     Assert.True(New m_users With {.UserId = userId}.regist())
                                     ' Two offices with sorts "1" and "2", read back in that order
                                     ' below.
                                     Assert.True(New m_jigyoshos With {.UserId = userId, .Code = "1312345678", .Sort = "1"}.insert())
                                     Assert.True(New m_jigyoshos With {.UserId = userId, .Code = "1398765432", .Sort = "2"}.insert())
                                 End Sub)
        Assert.Equal(2, m_jigyoshos.getCountByUserId(userId, db))
        Dim offices As DataTable = db.ExecuteQuery("SELECT * FROM m_jigyoshos ORDER BY sort")
        ' Column index 2 of m_jigyoshos holds the office code.
        Assert.Equal({"1312345678", "1398765432"}, offices.Select(String.Format("user_id = '{0}'", userId)).Select(Function(r) CStr(r(2))))

        ' The order of frmJigyoshoSetup.jigyosho_delete.
        WorkFolder.InTransaction(Sub()
                                     Assert.True(New m_users With {.UserId = userId}.delete())
                                     ' Offices are removed by user ID after the user row, in one
                                     ' transaction.
                                     Assert.True(m_jigyoshos.deleteByUserId(userId, db))
                                 End Sub)
        Assert.False(m_users.checkRegistedUserId(userId, db))
        Assert.Equal(0, m_jigyoshos.getCountByUserId(userId, db))
        ' Both deletes report False once nothing matches.
        Assert.False(New m_users With {.UserId = userId}.delete())
        Assert.False(m_jigyoshos.deleteByUserId(userId, db))
    End Sub

    <Fact>
    Public Sub CommonSettingsAreAddedThenUpdatedByName()
        Dim settings As New m_common_settings
        ' An unknown name gives "" rather than Nothing.
        Assert.Equal("", settings.getByName("PROXY_USERID", db))

        settings.Name = "PROXY_USERID"
        settings.Data = "proxy1"
        WorkFolder.InTransaction(Sub() Assert.True(settings.regist()))
        settings.Data = "proxy2"
        ' The second regist under the same name updates the row, so only one PROXY_USERID row
        ' remains.
        WorkFolder.InTransaction(Sub() Assert.True(settings.regist()))

        Assert.Equal("proxy2", settings.getByName("PROXY_USERID", db))
        Assert.Equal(1, db.ExecuteQuery("SELECT * FROM m_common_settings").Select("name = 'PROXY_USERID'").Length)
    End Sub
End Class
