Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' ライセンス認証
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub WrongCodeIsRefused()
        SilentModeManager.EnableSilentMode("password")
        ' The fifth argument is the licence code under test; only the message ID S1DSM3015E is
        ' checked, not the result code.
        Dim result = SendShomeiLogic.SendShomeiJohoHaveCliantInfo("1234567890", "13", "claim.csv", "1.0.0-0", "wrong code", "user1")
        Assert.Equal("S1DSM3015E", result.messageId)
    End Sub

End Class
