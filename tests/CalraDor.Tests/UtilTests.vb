''' <summary>The utilities: tool list, registry, MAC addresses, input check, downloads, mail address, encryption.</summary>
Public Class UtilTests
    Inherits ProgramTest

    <Fact>
    Public Sub ToolListMovesThisProgramToTheEndOrRemovesIt()
        Dim exe As String = Application.ExecutablePath
        Dim list As String = IO.Path.GetTempFileName()
        Try
            ' The list is written in Shift_JIS with this program in the middle.
            IO.File.WriteAllText(list, "C:\ツール\first.exe" & vbCrLf & exe & vbCrLf & "C:\last.exe", MainClass.TEXT_ENCODING)
            WriteValue(TOOL_LIST_KEY, "ToolListFilePath", list)

            ' True moves this program to the end, and every line ends with CRLF.
            ToolListUtil.WriteToolListFilePath(True)
            Assert.Equal("C:\ツール\first.exe" & vbCrLf & "C:\last.exe" & vbCrLf & exe & vbCrLf, IO.File.ReadAllText(list, MainClass.TEXT_ENCODING))

            ' False removes this program's line and leaves the others in order.
            ToolListUtil.WriteToolListFilePath(False)
            Assert.Equal("C:\ツール\first.exe" & vbCrLf & "C:\last.exe" & vbCrLf, IO.File.ReadAllText(list, MainClass.TEXT_ENCODING))

            ' With the registry value deleted there is no list path, so the file is left alone and
            ' the program is not added.
            WriteValue(TOOL_LIST_KEY, "ToolListFilePath", Nothing)
            ToolListUtil.WriteToolListFilePath(True)
            Assert.DoesNotContain(exe, IO.File.ReadAllText(list, MainClass.TEXT_ENCODING))
        Finally
            IO.File.Delete(list)
        End Try
    End Sub

    <Fact>
    Public Sub SetRegWritesBrowserEmulationAndDevelopmentPCsAreListed()
        ' Deleting the value first makes SetReg write it again rather than find it already there.
        WriteValue(EMULATION_KEY, ExeName, Nothing)
        Assert.True(SystemUtil.SetReg())
        Assert.Equal(11000, ReadValue(EMULATION_KEY, ExeName))

        ' IsDevelopmentPC decides from the host name alone.
        Assert.True(SystemUtil.IsDevelopmentPC("devhost1"))
        Assert.False(SystemUtil.IsDevelopmentPC("userhost"))
    End Sub

    <Fact>
    Public Sub GetMacAddressGivesThisMachinesEthernetAddresses()
        Dim expected = IO.Directory.GetDirectories("/sys/class/net").
            Where(Function(d) IO.File.ReadAllText(d & "/type").Trim = "1").
            Select(Function(d) IO.File.ReadAllText(d & "/address").Trim.ToUpperInvariant).OrderBy(Function(a) a)
        ' At least one Ethernet interface is required, or the comparison below would prove
        ' nothing.
        Assert.NotEmpty(expected)
        ' GetMacAddress joins the addresses with spaces; both sides are sorted so order does not
        ' matter.
        Assert.Equal(expected, SystemUtil.GetMacAddress().Split(" "c).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub CheckIntegerWarnsOnTextAndOutOfRange()
        Dim value As Integer
        Dim result As Boolean = True
        Dim texts = Dialogs.Run(
            Sub()
                ' OrElse stops at the first true, so all three calls run only because each fails;
                ' the lower bound defaults to 1, and 10 is given as the upper.
                result = ValidateUtil.CheckInteger("件数", "abc", value) OrElse
                         ValidateUtil.CheckInteger("件数", "11", value, 10) OrElse
                         ValidateUtil.CheckInteger("件数", "0", value)
            End Sub)
        Assert.False(result)
        Assert.Equal({"件数は数字で入力してください", "件数は10以下の値を入力してください", "件数は1以上の値を入力してください"}, texts)

        ' 10 equals the upper bound, so it passes and the parsed value is written back.
        Assert.True(ValidateUtil.CheckInteger("件数", "10", value, 10))
        Assert.Equal(10, value)
    End Sub

    <Fact>
    Public Sub DownloadReadsServedFilesWithAndWithoutTimeout()
        StubServer.Server.Start()
        StubServer.Server.Version = "2.3.4.5"
        Try
            For Each isTimeout In {True, False}
                ' A served file gives its text, and a 404 gives Nothing, with or without the
                ' timeout.
                Assert.Equal("2.3.4.5", WebFileUtil.GetDownloadFileText("http://license-admin.example/manage/version.txt", isTimeout))
                Assert.Null(WebFileUtil.GetDownloadFileText("http://license-admin.example/manage/free.txt", isTimeout))
            Next
            ' Downloading leaves no prirorel.txt beside the program.
            Assert.False(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "prirorel.txt")))

            ' A proxy that does not answer fails the timed download; it is tried again directly.
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
            ' The unanswering proxy only fails the first, timed attempt; the direct retry still
            ' reads the file.
            Assert.Equal("2.3.4.5", WebFileUtil.GetDownloadFileText("http://license-admin.example/manage/version.txt", True))
        Finally
            StubServer.Server.Stop()
            ' The default version is restored so the start tests see matching versions.
            StubServer.Server.Version = "1.0.0.0"
        End Try
    End Sub

    <Fact>
    Public Sub IsContainMailAddressFindsAnAddressInText()
        ' An address inside other text is found; without an @ it is not.
        Assert.True(WebUtil.IsContainMailAddress("連絡先: info@example.co.jp まで"))
        Assert.False(WebUtil.IsContainMailAddress("連絡先: info at example"))
    End Sub

    <Fact>
    Public Sub EncryptedTextComesBackOnlyWithTheSameKey()
        Dim encrypted As String = EncryptUtil.EncryptString("key1", "ライセンス,user")
        Assert.Equal("ライセンス,user", EncryptUtil.DecryptString(encrypted, "key1"))
        Dim other As String = Nothing
        Try
            ' A wrong key may fail the padding check and throw, or decrypt to other bytes; either
            ' way the plain text must not come back.
            other = EncryptUtil.DecryptString(encrypted, "key2")
        Catch ex As Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("ライセンス,user", other)

        ' Splitting drops the blank line and the trailing line break, leaving only the two lines
        ' with text.
        Assert.Equal({"a,b", "c,d"}, MainUtil.SplitText("a,b" & vbCrLf & vbCrLf & "c,d" & vbCrLf))
    End Sub

End Class
