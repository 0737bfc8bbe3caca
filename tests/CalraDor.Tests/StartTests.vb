Imports System.Reflection

''' <summary>The start (MainClass.Main) and its licence check at start (NinsyouUtil.InitNinsyou).</summary>
Public Class StartTests
    Inherits ProgramTest

    ''' <summary>
    ''' Shown when the key is refused and the start goes on as a trial.
    ''' </summary>
    Private Const TRIAL_MESSAGE As String = "ライセンスキーが違います。試用版として起動します。"

    ''' <summary>The name that NinsyouUtil stores in KKType for the given start count.</summary>
    Private Shared Function KKTypeName(ByVal count As Integer) As String
        ' KidouKaisuuType is private to NinsyouUtil, so reflection maps the count to its member
        ' name, which is what KKType stores.
        Return [Enum].GetName(GetType(NinsyouUtil).GetNestedType("KidouKaisuuType", BindingFlags.NonPublic), count)
    End Function

    <Fact>
    Public Sub StartWithoutKeyOpensTrialWindowAndCountsTheStart()
        ' An empty key and no stored count make this the first trial start.
        Settings.Code = ""
        Settings.KKType = ""

        Dim texts = Dialogs.Run(AddressOf MainClass.Main)

        ' Dialogs answer in this order: the licence form with an empty key, the wrong-key notice,
        ' then the trial main window.
        Assert.Equal({"ライセンス認証", TRIAL_MESSAGE, "CalraDor 【試用版】"}, texts)
        Assert.Equal(KKTypeName(1), Settings.KKType)
        ' A fresh MySettings reads the saved file, so this checks that the count was saved and not
        ' only set.
        Assert.Equal(KKTypeName(1), New Global.CalraDor.My.MySettings().KKType)
        ' SetReg, called at start, wrote 11000 as the emulation value for this executable.
        Assert.Equal(11000, ReadValue(EMULATION_KEY, ExeName))
    End Sub

    <Fact>
    Public Sub TenthStartTurnsAutoKidouOffAndTheNextEndsTheTool()
        Settings.Code = ""
        ' A stored count of 9 makes this start the tenth.
        Settings.KKType = KKTypeName(9)
        Settings.AutoKidou = True

        Dim texts = Dialogs.Run(AddressOf MainClass.Main)
        Assert.Equal({"ライセンス認証", TRIAL_MESSAGE, "CalraDor 【試用版】"}, texts)
        Assert.False(Settings.AutoKidou)

        texts = Dialogs.Run(AddressOf MainClass.Main)
        ' The next start reaches the start limit and ends after the licence form, so no main
        ' window opens.
        Assert.Equal({"ライセンス認証", "ライセンスキーが違います。起動回数の上限に達しましたので終了します。"}, texts)
    End Sub

    <Fact>
    Public Sub StartWithoutIxdefenDllEnds()
        Dim dll As String = IO.Path.Combine(Application.StartupPath, "ixdefen.dll")
        ' The DLL is moved aside and put back in Finally, so later tests still find it.
        IO.File.Move(dll, dll & ".away")
        Try
            Assert.False(NinsyouUtil.InitNinsyou("CalraDor", True, 0))
        Finally
            IO.File.Move(dll & ".away", dll)
        End Try
    End Sub

    <Fact>
    Public Sub NewerIxdefenOnTheServerEndsTheStartAndTheSameGoesOn()
        Settings.Code = ""
        StubServer.Server.Start()
        Try
            ' The server now reports a version newer than the installed DLL, so the start ends
            ' before any licence form.
            StubServer.Server.Version = "1.0.0.1"
            Dim result As Boolean
            Dim texts = Dialogs.Run(Sub() result = NinsyouUtil.InitNinsyou("CalraDor", True, 0))
            Assert.False(result)
            Assert.Equal({"ixdefen.dll のバージョンが更新されています。" & vbNewLine & "ツールの開発元に問い合わせの上、ツールを最新版に更新してください。"}, texts)

            ' With the versions matching again, the start goes on to the licence form and the
            ' trial notice.
            StubServer.Server.Version = "1.0.0.0"
            texts = Dialogs.Run(Sub() result = NinsyouUtil.InitNinsyou("CalraDor", True, 0))
            Assert.True(result)
            Assert.Equal({"ライセンス認証", TRIAL_MESSAGE}, texts)
        Finally
            StubServer.Server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TypedKeyIsCheckedWithTheServerThreeTimesThenTrialStart()
        Settings.Code = ""
        Settings.KKType = ""
        StubServer.Server.Start()
        Try
            ' Each licence form that opens gets TEST-KEY typed in and OK pressed.
            Dim texts = Dialogs.Run(AddressOf MainClass.Main, "TEST-KEY")

            Const REFUSED As String = "ライセンス認証サーバへの接続が失敗しました"
            ' The stub answers 404 to licence requests, so the key is tried three times, each
            ' attempt failing as a connection error, before the trial start.
            Assert.Equal(3, texts.Where(Function(t) t = "ライセンス認証").Count)
            Assert.Equal(3, texts.Where(Function(t) t = REFUSED).Count)
            Assert.DoesNotContain("MACアドレスの取得に失敗しました。", texts)
            Assert.Equal({TRIAL_MESSAGE, "CalraDor 【試用版】"}, texts.Skip(texts.Count - 2))
            ' The refused key stays stored, so a later check sends it again.
            Assert.Equal("TEST-KEY", Settings.Code)

            Dim result As Boolean = True
            ' A later check with the stored key fails in the same way and still keeps the key.
            texts = Dialogs.Run(Sub() result = NinsyouUtil.NinsyouCheck())
            Assert.False(result)
            Assert.Contains(REFUSED, texts)
            Assert.Equal("TEST-KEY", Settings.Code)
        Finally
            StubServer.Server.Stop()
        End Try
    End Sub

End Class
