''' <summary>The per-item trial limit and the trial expiry date check.</summary>
Public Class NinsyouTests
    Inherits ProgramTest

    <Fact>
    Public Sub TrialItemsWaitThenTheNinthEndsAndLaterAreRefused()
        Const LIMIT_MESSAGE As String = "試用版の使用回数制限に達しました。処理を終了します。"
        ' An empty key puts Ninsyou5 on the trial path, and the form carries the trial title.
        Settings.Code = ""
        MainClass._FormMain = New Form With {.Text = "CalraDor 【試用版】"}
        MainClass._FormMain.Show()
        Dim result As Boolean

        ' Three items stay under the limit, so the only dialog is the trial notice.
        Dim texts = Dialogs.Run(Sub() result = NinsyouUtil.Ninsyou5(3))
        Assert.True(result)
        Assert.Equal({"試用版"}, texts)

        ' Nine items reach the limit: the limit message shows, the result is false and the main
        ' form is disposed.
        texts = Dialogs.Run(Sub() result = NinsyouUtil.Ninsyou5(9))
        Assert.False(result)
        Assert.Equal(LIMIT_MESSAGE, texts.First())
        Assert.True(MainClass._FormMain.IsDisposed)

        ' A new form replaces the disposed one; ten items are refused, and the limit message is
        ' the only dialog.
        MainClass._FormMain = New Form With {.Text = "CalraDor 【試用版】"}
        texts = Dialogs.Run(Sub() result = NinsyouUtil.Ninsyou5(10))
        Assert.False(result)
        Assert.Equal({LIMIT_MESSAGE}, texts)
    End Sub

    <Fact>
    Public Sub SiyouDateCheckComparesWithTheDateServer()
        ' The stub's date page gives today, so a later expiry passes and an earlier one fails.
        StubServer.Server.Start()
        Try
            Assert.True(NinsyouUtil.SiyouDateCheck(DateTime.Today.AddDays(1)))
            Assert.False(NinsyouUtil.SiyouDateCheck(DateTime.Today.AddDays(-1)))
        Finally
            StubServer.Server.Stop()
        End Try
        ' With no server to answer, even a future expiry fails.
        Assert.False(NinsyouUtil.SiyouDateCheck(DateTime.Today.AddDays(1)))
    End Sub

End Class
