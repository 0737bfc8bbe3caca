Imports System.Text

''' <summary>
''' Gates application startup on a license key. InitNinsyou checks a helper DLL against a
''' server-published minimum version, sets the key used for encryption, then runs Ninsyou2, which
''' repeats NinsyouCheck while prompting the user for a key. NinsyouCheck builds a machine
''' fingerprint from environment values, encrypts it and the saved code with that key, and
''' CheckLicenseServer verifies the pair first against an HTTP auth table and then against FTP
''' accounts. Failed startups advance a launch counter kept as an enum member name in
''' Settings.KKType; at 10 the app exits, and trial runs are limited through Ninsyou5. The shared
''' fields _AN_VALUE2, _IS_SIYOU, _IS_NINSYOU_KAIJYO and isNinsyouSuccess carry state between calls,
''' so Init must run before any NinsyouCheck.
''' </summary>
Public Class NinsyouUtil

    ''' <summary>試用版かどうか保持</summary>
    Private Shared _IS_SIYOU As Boolean = True

    ''' <summary>認証解除済み</summary>
    Private Shared _IS_NINSYOU_KAIJYO As Boolean = False

    ''' <summary>認証成功したかどうか</summary>
    Private Shared isNinsyouSuccess As Boolean = False

    ''' <summary>ドメイン</summary>
    Private Const DOMAIN_SAKURA As String = "http://license-admin.example/"

    ''' <summary>ドメイン</summary>
    Private Const DOMAIN_SAKURA_MANAGE As String = "http://license-admin.example/manage/"

    ''' <summary>FTP情報暗号化する際に使用するハッシュキー</summary>
    Private Const FTP_HASH_KEY_VALUE As String = "<FTP_HASH_KEY>"

    ''' <summary>
    ''' Encryption key used by NinsyouCheck for both the fingerprint and the license code. It stays
    ''' Nothing until Init runs, so NinsyouCheck depends on InitNinsyou having been called first.
    ''' </summary>
    Private Shared _AN_VALUE2 As String

    ''' <param name="KEY_VALUE">キーパラメータ</param>
    ''' <param name="IS_SIYOU">試用版）なのかを指定</param>
    Public Shared Function InitNinsyou(ByVal KEY_VALUE As String, ByVal IS_SIYOU As Boolean, length As Long) As Boolean

        'dllバージョンチェック
        If Not CheckDllVersion() Then Return False

        '設定ファイルが存在しない場合にはエラーとして終了
        If Settings._settings Is Nothing Then Return False

        '認証キーがない場合（おかしい）
        If String.IsNullOrEmpty(KEY_VALUE) Then Return False

        'キーパラメータを初期化
        Init(KEY_VALUE, IS_SIYOU)

        '認証処理
        If Not Ninsyou2() Then
            ' Returning here skips the auto-start change below. Ninsyou2 may already have closed
            ' the main form or called Application.Exit on this path.
            Return False
        End If

        '自動起動フラグをオフ
        If GetKKType() >= 10 Then
            ' Reached when the last failed startup pushed the counter to the limit. Example:
            ' KKType holds fjoejwfj (9), the key fails, AddKKType stores uefnenn, GetKKType now
            ' returns 10, and auto-start is switched off. A successful check clears KKType, which
            ' gives 0.
            Settings.AutoKidou = False
        End If

        Return True
    End Function

    Private Shared Sub Init(ByVal KEY_VALUE As String, ByVal IS_SIYOU As Boolean)
        ' The encryption key is a fixed prefix plus the caller's key. Changing either one changes
        ' every encrypted code and fingerprint sent to the servers. The release flag is reset on
        ' every initialisation.
        _AN_VALUE2 = "Open_Key_Normal_051" & KEY_VALUE
        _IS_SIYOU = IS_SIYOU
        _IS_NINSYOU_KAIJYO = False
    End Sub

    Private Shared Function CheckDllVersion() As Boolean
        ' A missing DLL fails the whole initialisation before any network access.
        If Not System.IO.File.Exists(Application.StartupPath & "\ixdefen.dll") Then Return False
        Dim strExpansionBefore As String = GetVersionConpareText(GetTargetVersion())
        ' If the server's version text cannot be fetched or is blank, the check passes.
        If String.IsNullOrWhiteSpace(strExpansionBefore) Then Return True
        Dim strExpansionCurrent As String = GetVersionConpareText(FileVersionInfo.GetVersionInfo(Application.StartupPath & "\ixdefen.dll").FileVersion)
        If String.IsNullOrWhiteSpace(strExpansionCurrent) Then
            DebugUtil.ShowMessageWarning("ixdefen.dll 取得処理に失敗しました")
            Return False
        End If
        ' Both versions are compared as padded strings. Example: server "1.2.3" gives "001002003"
        ' and local "1.2.10" gives "001002010"; the server string is not greater, so startup
        ' continues.
        If strExpansionBefore > strExpansionCurrent Then
            DebugUtil.ShowMessageWarning("ixdefen.dll のバージョンが更新されています。" & vbNewLine &
                                         "ツールの開発元に問い合わせの上、ツールを最新版に更新してください。")
            Return False
        End If
        Return True
    End Function
    Private Shared Function GetTargetVersion() As String
        Try
            Dim strText As String = WebFileUtil.GetDownloadFileText(DOMAIN_SAKURA_MANAGE & "version.txt", True)
            ' Trimmed so that a trailing newline in the text file does not alter the padded
            ' comparison string.
            If strText Is Nothing Then Return String.Empty Else Return strText.Trim
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Each dot-separated segment is left-padded to three characters, so "4.0.12" becomes
    ''' "004000012". A segment longer than three digits stays longer, so the comparison lines up
    ''' only when both versions have the same number of segments of at most three digits.
    ''' </summary>
    Private Shared Function GetVersionConpareText(ByVal strVersion As String) As String
        If String.IsNullOrWhiteSpace(strVersion) Then Return String.Empty
        Dim versionArray As String() = strVersion.Split(New Char() {"."c})
        Dim sb As New StringBuilder
        For Each version1 As String In versionArray
            sb.Append(version1.PadLeft(3, "0"c))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Downloads a date page, takes the text of the first &lt;td&gt; after the era-date label, and
    ''' parses it as a date. It returns False when that date is later than checkDate. Any exception,
    ''' including a failed parse, also gives False.
    ''' </summary>
    Public Shared Function SiyouDateCheck(ByVal checkDate As DateTime) As Boolean
        Try
            Dim strHTML As String = WebFileUtil.GetDownloadFileText("http://date-info.example/kyouha_heisei_nannen/", False)
            Dim pos1 As Integer = strHTML.IndexOf("日付(和暦)", StringComparison.CurrentCultureIgnoreCase)
            Dim str1 As String = strHTML.Substring(pos1 + 1)
            pos1 = str1.IndexOf("<td>", StringComparison.CurrentCultureIgnoreCase)
            Dim str2 As String = str1.Substring(pos1 + 4)
            pos1 = str2.IndexOf("</td>", StringComparison.CurrentCultureIgnoreCase)
            Dim str3 As String = str2.Substring(0, pos1)
            If DateTime.Parse(str3) > checkDate Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 認証キーとキーの一致確認処理
    ''' </summary>
    ''' <returns>キーの一致</returns>
    Public Shared Function NinsyouCheck() As Boolean

        ' Without a saved code the check fails without any network access.
        If String.IsNullOrWhiteSpace(Settings.Code) Then Return False

        Dim YYYYMMDDHHMI As DateTime = DateTime.Now
        Dim strUserDomainName As String = Environment.UserDomainName
        ' ReplaceCheckName normalises the value in place (ByRef), so the normalised form is what
        ' enters the fingerprint.
        If Not ReplaceCheckName(strUserDomainName, "PC名") Then Return False
        WriteNinsyouKey(strUserDomainName)
        Dim strUserName As String = Environment.UserName
        If Not ReplaceCheckName(strUserName, "PCユーザー名") Then Return False
        Dim strOSVersion As String = Environment.OSVersion.VersionString
        If Not ReplaceCheckName(strOSVersion, "OSバージョン") Then Return False
        Dim strMacAddress As String = SystemUtil.GetMacAddress()
        If Not ReplaceCheckName(strMacAddress, "MACアドレス") Then Return False
        Dim strProcessorCountOld As String = CStr(Environment.ProcessorCount)
        Dim strProcessorCount As String = Environment.GetEnvironmentVariable("NUMBER_OF_PROCESSORS")
        Dim strProcessor1 As String = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
        Dim strProcessor2 As String = Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER")
        Dim strCPUInfo As String = strProcessorCount & strProcessor1 & strProcessor2
        ' The results for CPU info and startup path are ignored, so an empty value only shows a
        ' warning and does not abort. The value then enters the fingerprint unnormalised.
        ReplaceCheckName(strCPUInfo, "CPU情報")
        Dim strStartupPath As String = Application.StartupPath
        ReplaceCheckName(strStartupPath, "StartupPath")

        ' The order of concatenation matters. The startup path is included, so moving the install
        ' folder changes the fingerprint; the server messages about folder paths depend on this.
        Dim PCCheckName As String = strUserDomainName & strUserName & strOSVersion & strMacAddress & strCPUInfo & strStartupPath
        ' The ciphertext is stripped of path and URL characters because it becomes part of server
        ' URLs and file names.
        PCCheckName = EncryptUtil.EncryptString(_AN_VALUE2, PCCheckName)
        PCCheckName = ReplaceFileNameForPCCheckName(PCCheckName)
        Dim targetFileName As String = Settings.Code
        ' The license code is encrypted with the same key. The server-side table name therefore
        ' depends on both the code and _AN_VALUE2.
        targetFileName = EncryptUtil.EncryptString(_AN_VALUE2, targetFileName)
        targetFileName = ReplaceFileName(targetFileName)
        Return CheckLicenseServer(targetFileName, PCCheckName)
    End Function

    ''' <summary>
    ''' Warns and returns False for a null or empty value. Otherwise it lowercases the value and
    ''' removes spaces, '-', ':', '\' and '/'. Example: "AA-BB:CC" becomes "aabbcc".
    ''' </summary>
    Private Shared Function ReplaceCheckName(ByRef str As String, ByVal strName As String) As Boolean
        If String.IsNullOrEmpty(str) Then
            DebugUtil.ShowMessageWarning(strName & "の取得に失敗しました。")
            Return False
        End If
        str = str.ToLower.Replace(" ", "").Replace("-", "").Replace(":", "").Replace("\", "").Replace("/", "")
        Return True
    End Function

    ''' <summary>
    ''' ライセンスキー用に使用できない文字を除去
    ''' 　暗号化されたキーになっても、一応、ここで変換をしておく
    ''' </summary>
    ''' <param name="targetFileName"></param>
    ''' <returns></returns>
    Private Shared Function ReplaceFileName(ByVal targetFileName As String) As String
        ' Removes characters that are illegal in file names or unsafe in URLs, then lowercases the
        ' result. Example: "Ab+/c=" becomes "abc". Distinct encrypted values can therefore map to
        ' the same name.
        Return targetFileName.Replace("\", "").Replace("/", "").Replace(":", "").Replace("*", "").Replace("?", "").Replace("""", "").Replace("<", "").Replace(">", "").Replace("|", "").Replace("+", "").Replace("-", "").Replace("_", "").Replace("=", "").ToLower
    End Function

    ''' <summary>
    ''' Commas are also removed from the fingerprint because the auth table lines and the FTP
    ''' account entries are split on commas.
    ''' </summary>
    Private Shared Function ReplaceFileNameForPCCheckName(ByVal targetFileName As String) As String
        Return ReplaceFileName(targetFileName).Replace(",", "")
    End Function


    ''' <summary>
    ''' The member names, not the numbers, are stored in Settings.KKType. GetKKType maps a name to 0
    ''' to 10, and AddKKType advances it by one step.
    ''' </summary>
    Private Enum KidouKaisuuType
        efwjlkwej = 0
        gjgvrjljls = 1
        vwreoijwer = 2
        iewfwernvfknvk = 3
        vcnoerwvnoewrho = 4
        wenjfnhwoefn = 5
        werjlwerj = 6
        efwenflew = 7
        uierfknkn = 8
        fjoejwfj = 9
        uefnenn = 10
    End Enum

    ''' <summary>
    ''' Repeats NinsyouCheck until it passes or three prompts have failed. Trace: the first failure
    ''' sets cnt to 1 and prompts with "1回目"; after the third prompt fails, cnt becomes 4 and the
    ''' loop ends. That gives at most four checks, each of which may contact the servers.
    ''' </summary>
    Private Shared Function Ninsyou2() As Boolean
        Try

            Dim cnt = 0
            Dim ninsyouBool = True
            While Not NinsyouCheck()
                ' Reset on each pass so that only the exit paths below leave it False.
                ninsyouBool = True
                cnt += 1
                If cnt > 3 Then
                    ninsyouBool = False
                    Exit While
                End If
                Using frm = New FormLicense
                    frm.LabelText.Text = "ライセンスキーを入力してください。[ " & cnt & "回目]"
                    frm.ShowDialog()
                End Using
                ' Settings.Code is read again after the dialog closes. An empty code ends the loop
                ' as a failure with no further checks.
                If String.IsNullOrEmpty(Settings.Code) Then
                    ninsyouBool = False
                    Exit While
                End If
            End While
            If Not ninsyouBool Then
                ' At the limit the app exits whether or not it is a trial build.
                If GetKKType() >= 10 Then
                    MessageBox.Show("ライセンスキーが違います。起動回数の上限に達しましたので終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If MainClass._FormMain IsNot Nothing Then
                        MainClass._FormMain.Close()
                    Else
                        Application.Exit()
                    End If
                    Return False
                Else
                    ' The counter advances once per failed startup, before the trial or non-trial
                    ' branch. Non-trial failures therefore count too.
                    AddKKType()
                    If _IS_SIYOU Then
                        MessageBox.Show("ライセンスキーが違います。試用版として起動します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' This title marker is what Ninsyou5Sub reads later to refuse runs past
                        ' index 9.
                        If MainClass._FormMain IsNot Nothing Then MainClass._FormMain.Text += " 【試用版】"
                    Else
                        MessageBox.Show("ライセンスキーが違います。終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If MainClass._FormMain IsNot Nothing Then
                            MainClass._FormMain.Close()
                        Else
                            Application.Exit()
                        End If
                        Return False
                    End If
                End If
            Else
                '正しいライセンスキーが入力された場合
                Settings.KKType = ""
            End If
            ' Settings are saved on the success and trial paths only. The paths above that return
            ' False do not save.
            My.Settings.Save()
            Return True
        Catch ex As Exception
            ' Any exception during startup shows the message and exits the application.
            MessageBox.Show("起動処理でエラーが発生しました。アプリケーションを終了します。" & vbNewLine & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns quietly when the check passes, or when a code is saved and this session has already
    ''' succeeded or the release flag is set. Otherwise it stops the browsers and blocks on
    ''' FormLicenseSleep. All exceptions are swallowed.
    ''' </summary>
    Private Shared Sub Ninsyou3()
        Try
            If NinsyouCheck() Then Exit Sub
            If Not String.IsNullOrEmpty(Settings.Code) Then
                If isNinsyouSuccess OrElse _IS_NINSYOU_KAIJYO Then Exit Sub
            End If
            WebBrowserStop()
            Using f As New FormLicenseSleep
                f.ShowDialog()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks the license. On failure it stops the browsers, reports that the trial limit has
    ''' been reached and exits. An exception also exits and returns False.
    ''' </summary>
    Private Shared Function Ninsyou4() As Boolean
        Try
            If NinsyouCheck() Then Return True
            WebBrowserStop()
            MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Application.Exit()
            Return False
        Catch ex As Exception
            Application.Exit()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Called with a running index. Ninsyou5Sub refuses certain indexes; otherwise Ninsyou3 runs on
    ''' every call. Example: index 10 while the title contains "【試用版】" stops the browsers and closes
    ''' the main form.
    ''' </summary>
    Public Shared Function Ninsyou5(ByVal currentIndex As Integer) As Boolean
        If Not Ninsyou5Sub(currentIndex) Then
            WebBrowserStop()
            MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            MainClass._FormMain.Close()
            Return False
        End If
        Call Ninsyou3()
        Return True
    End Function
    Private Shared Function Ninsyou5Sub(ByVal currentIndex As Integer) As Boolean
        ' Only at exactly 9 is a full check forced. Ninsyou4 already exits the application when
        ' that check fails.
        If currentIndex = 9 AndAlso Not Ninsyou4() Then Return False
        ' Past 9, only the trial marker in the form title blocks the run. A licensed title passes
        ' without any server check here.
        If currentIndex > 9 AndAlso MainClass._FormMain IsNot Nothing AndAlso MainClass._FormMain.Text.Contains("【試用版】") Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Looks up controls named WebBrowser1 to WebBrowser50 anywhere in the main form and stops the
    ''' first gap in numbering. Example: if WebBrowser1 and WebBrowser2 exist but WebBrowser3 does
    ''' not, WebBrowser4 is never stopped.
    ''' </summary>
    Private Shared Sub WebBrowserStop()
        If MainClass._FormMain IsNot Nothing Then
            For i = 1 To 50
                Try
                    Dim browser = MainClass._FormMain.Controls.Find("WebBrowser" & i, True)
                    If browser.Length = 0 Then Exit For
                    For Each ctrl In browser
                        If ctrl.IsDisposed Then Continue For
                        ' Exact type comparison, so controls of a class derived from WebBrowser
                        ' are skipped.
                        If ctrl.GetType.Equals(GetType(WebBrowser)) Then
                            CType(ctrl, WebBrowser).Stop()
                        End If
                    Next

                Catch ex As Exception
                End Try
            Next

        End If
    End Sub

    Private Shared Function CheckLicenseServer(ByVal targetFileName As String, ByVal pcCheckName As String) As Boolean
        '外部接続プロキシ設定クリア
        System.Net.WebRequest.DefaultWebProxy = Nothing
        '外部接続IP設定クリア
        IPUtil.SetIPAddress("")
        '無料版チェック
        If IsFreeLicense() Then Return True
        ' Builds the folder name from the executable. Example: "C:\Tools\MyTool.EXE" with startup
        ' path "C:\Tools" gives "\MyTool.EXE", then "mytool" after lowercasing and removing '\'
        ' and ".exe".
        Dim strAppName As String = Application.ExecutablePath.Replace(Application.StartupPath, "").ToLower.Replace("\", "").Replace(".exe", "")
        ' Up to five HTTP attempts, each followed by about 500 ms of pauses that pump messages so
        ' the UI stays responsive.
        For count = 1 To 5
            '外部接続失敗した場合を考慮して繰り返し処理
            Application.DoEvents()
            ' Success is remembered for the whole process. Ninsyou3 and the FTP error handlers
            ' rely on it.
            If CheckLicenseServerSakura(targetFileName, pcCheckName, strAppName) Then
                isNinsyouSuccess = True
                Return True
            End If
            ' The HTTP check clears the code when the user declines a transfer or a conflict
            ' occurs. Retrying stops then, and the FTP fallback is skipped.
            If Settings.Code = "" Then
                Return False
            End If
            For sub1 = 1 To 5
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()
            Next
        Next
        ' The FTP fallback runs only after all five HTTP attempts have failed.
        If CheckLicenseServerFC2(targetFileName, pcCheckName, strAppName) Then
            isNinsyouSuccess = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only the trimmed text "1" counts as free. A missing file or any error gives False. The free
    ''' path returns before isNinsyouSuccess is set.
    ''' </summary>
    Private Shared Function IsFreeLicense() As Boolean
        Try
            Dim strText As String = WebFileUtil.GetDownloadFileText("http://license-admin.example/manage/free.txt", True)
            If strText IsNot Nothing AndAlso strText.Trim = "1" Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' A per-code text file decides the result. Nothing (not fetched) fails, so the caller retries.
    ''' An empty file means the code is unbound: this PC is registered through the apply URL and the
    ''' check passes. Otherwise the first comma field of the last line is compared with the
    ''' fingerprint.
    ''' </summary>
    Private Shared Function CheckLicenseServerSakura(ByVal targetFileName As String, ByVal pcCheckName As String, ByVal strAppName As String) As Boolean

        Dim strUrl As String = "http://license-auth.example/authtable/" & strAppName & "/" & targetFileName & ".txt"
        Dim strUrlApply As String = "http://license-auth.example/authtable/" & strAppName & "/check.cgi/" & targetFileName & "/" & pcCheckName & "/"
        Try
            Dim s As String = WebFileUtil.GetDownloadFileText(strUrl, False)
            If s Is Nothing Then Return False
            If s = "" Then
                '認証許可
                WebFileUtil.GetDownloadFileText(strUrlApply, True)
                Return True
            End If
            ' Lines split on LF with empty entries dropped, so only the final non-empty line is
            ' compared and earlier lines are ignored.
            Dim lineArray() As String = s.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim lastLineArray() As String = lineArray(lineArray.Length - 1).Split(","c)
            If lastLineArray(0) = pcCheckName Then
                Return True
            Else
                ' The first conflict in a session asks whether to move the license, with No as the
                ' default; Yes falls through to registration for this PC. A conflict after this
                ' session has already succeeded switches to trial mode and clears the code, the
                ' counter and the success flag.
                If Not isNinsyouSuccess Then
                    If MessageBox.Show("入力されたライセンスキーは、すでに他のＰＣもしくは他のフォルダパスで使われています。" & vbCrLf &
                                        "ライセンス対象のＰＣのフォルダパスを、使用しているＰＣのフォルダパスに書き換えますか？", "ライセンスキー確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Settings.Code = ""
                        Return False
                    End If
                Else
                    MessageBox.Show("入力されたライセンスキーは、すでに他のＰＣもしくは他のフォルダパスで使われています。" & vbCrLf &
                                    "ツールの動作モードを試用版に切り替えます。", "ライセンスエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Settings.Code = ""
                    Settings.KKType = ""
                    isNinsyouSuccess = False
                    Return False
                End If
            End If
            '認証許可
            WebFileUtil.GetDownloadFileText(strUrlApply, True)
            Return True
        Catch ex As Exception
            ' Network and parse exceptions give False, which lets CheckLicenseServer retry.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Downloads the account list, decrypts it with FTP_HASH_KEY_VALUE and splits it into entries.
    ''' If the text is blank or an error occurs, the built-in list is used. Each entry is
    ''' "user,password".
    ''' </summary>
    Private Shared Function GetFTPLoginDataList() As String()
        Try
            Dim strText As String = WebFileUtil.GetDownloadFileText("http://license-admin.example/manage/manage2.txt", True)
            If Not String.IsNullOrWhiteSpace(strText) Then
                Return MainUtil.SplitText(EncryptUtil.DecryptString(strText, FTP_HASH_KEY_VALUE))
            End If
        Catch ex As Exception
        End Try
        Return MainUtil.SplitText(GetFFTPLoginText())
    End Function

    Private Shared Function GetFFTPLoginText() As String
        Dim sb As New StringBuilder
        sb.AppendLine("<FTP_USER_1>,<FTP_PASSWORD_1>")
        sb.AppendLine("<FTP_USER_2>,<FTP_PASSWORD_2>")
        sb.AppendLine("<FTP_USER_3>,<FTP_PASSWORD_3>")
        Return sb.ToString
    End Function

    Private Shared Sub CreateFTPHash()
    End Sub


    ''' <summary>
    ''' フリーでは FTP認証 が、有料は HTTP認証 と、２種類のユーザーが存在する。
    ''' 管理元（自分）はFTPしか存在しないため、FTP（共有）認証とHTTP（有料）認証があわさる場合にはFTP認証を優先する。
    ''' </summary>
    ''' <param name="targetFileName"></param>
    ''' <param name="pcCheckName"></param>
    ''' <returns></returns>
    Private Shared Function CheckLicenseServerFC2(ByVal targetFileName As String, ByVal pcCheckName As String, ByVal strAppName As String) As Boolean
        ' For each account, an HTTP probe of the per-PC page runs first, then an FTP listing. An
        ' exact file for this code and fingerprint passes. Otherwise an older file for the code is
        ' renamed to this fingerprint, which moves the license to this PC.
        Dim strFTPAccountList() As String = GetFTPLoginDataList()
        For cnt = 0 To strFTPAccountList.Length - 1
            Dim strFTPAccountArray() As String = strFTPAccountList(cnt).Split(","c)
            ' Entries without a comma are skipped.
            If strFTPAccountArray.Length < 2 Then Continue For
            Dim strUser As String = strFTPAccountArray(0)
            Dim strPass As String = strFTPAccountArray(1)
            Dim strUrl As String = "http://" & strUser & ".web.fc2.com/authtable/" & strAppName & "/" & targetFileName & "_" & pcCheckName & ".html"
            Try
                Dim s As String = WebFileUtil.GetDownloadFileText(strUrl, True)
                '認証ファイル存在の場合には、キーの取得と比較（自動切り替え）を試みる
                If s IsNot Nothing Then
                    ' The returned page is judged only by marker text. A served page passes the
                    ' check, while a redirect page moves on to the next account without trying
                    ' FTP.
                    If s.Contains("inserted by FC2") Then Return True
                    If s.Contains("Moved Permanently") Then Continue For
                End If
            Catch ex As Exception
            End Try

            'FTP認証処理を続行
            Dim strPath As String = ""
            Try
                Dim wc As System.Net.WebClient = Nothing
                Dim ftpReq As System.Net.FtpWebRequest = Nothing
                Try
                    wc = New System.Net.WebClient
                    wc.Proxy = Nothing
                    wc.Credentials = New System.Net.NetworkCredential(strUser, strPass)
                    strPath = "ftp://" & strUser & ".web.fc2.com/authtable/" & strAppName & "/"

                    Dim dirList As New ArrayList
                    ' Parses the detailed listing lines. Entries starting with "d" (directories)
                    ' are skipped, and the name is taken after the last space. Example:
                    ' "-rw-r--r-- 1 u g 120 Jan 1 00:00 abc_xyz.html" gives "abc_xyz.html".
                    CreateFtpReq(ftpReq, wc, strPath, System.Net.WebRequestMethods.Ftp.ListDirectoryDetails)
                    Using ftpRes As System.Net.FtpWebResponse = CType(ftpReq.GetResponse(), System.Net.FtpWebResponse)
                        Using responseStream As System.IO.StreamReader = New System.IO.StreamReader(ftpRes.GetResponseStream())
                            Dim currentLine As String
                            Do
                                currentLine = responseStream.ReadLine()
                                'フォルダの場合と、染まっているhtmlファイルの場合にはディレクトリリストに含めない
                                If currentLine IsNot Nothing Then
                                    ' Continue For targets the account loop, so a listing line
                                    ' containing "HTML" abandons this account and runs the Finally
                                    ' block.
                                    If currentLine.Contains("HTML") Then Continue For
                                    If Not currentLine.StartsWith("d") Then
                                        dirList.Add(currentLine.Substring(currentLine.LastIndexOf(" ") + 1))
                                    End If
                                End If
                            Loop Until currentLine Is Nothing
                        End Using
                    End Using
                    Dim isExistTargetFile As Boolean = False
                    ' A file already named code_fingerprint.html means this PC is registered.
                    Dim targetPCCheckName As String = targetFileName & "_" & pcCheckName & ".html"
                    For Each dirName As String In dirList
                        If dirName = targetPCCheckName Then
                            '認証済み
                            Return True
                        End If
                    Next
                    '存在しない場合
                    Dim pcCheckNameOld = ""
                    isExistTargetFile = False
                    ' Otherwise the first file in listing order that starts with "code_" is taken
                    ' as bound to another PC. Failing that, a bare "code.html" is taken as
                    ' unbound. If neither exists, the code is cleared.
                    targetPCCheckName = targetFileName & "_"
                    For Each dirName As String In dirList
                        If dirName.StartsWith(targetPCCheckName) Then
                            pcCheckNameOld = dirName
                            isExistTargetFile = True
                            Exit For
                        End If
                    Next
                    If Not isExistTargetFile Then
                        targetPCCheckName = targetFileName & ".html"
                        For Each dirName As String In dirList
                            If dirName = targetPCCheckName Then
                                pcCheckNameOld = dirName
                                isExistTargetFile = True
                                Exit For
                            End If
                        Next
                        If Not isExistTargetFile Then
                            '存在しないファイルだった場合にはエラーとして処理。ライセンスキーをブランクにする
                            Settings.Code = ""
                            isNinsyouSuccess = False
                            Return False
                        End If
                    End If
                    Dim currentFTPPath As String = strPath & "/" & pcCheckNameOld
                    Dim newFileName As String = targetFileName & "_" & pcCheckName & ".html"
                    wc.Proxy = Nothing
                    ' The rename binds the license to this PC. Example: code "abc", fingerprint
                    ' "xyz" and old file "abc_old.html" become "abc_xyz.html". Only FileActionOK
                    ' counts as success.
                    CreateFtpReq(ftpReq, wc, currentFTPPath, System.Net.WebRequestMethods.Ftp.Rename)
                    ftpReq.RenameTo = newFileName
                    Using ftpRes As System.Net.FtpWebResponse = CType(ftpReq.GetResponse(), System.Net.FtpWebResponse)
                        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)
                        '認証OK
                        If ftpRes.StatusCode = System.Net.FtpStatusCode.FileActionOK Then
                            Return True
                        Else
                            MessageBox.Show(ftpRes.StatusCode & ": " & ftpRes.StatusDescription, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    End Using
                Catch ex As System.Net.WebException
                    '自動 or 手動で生成されたキーならば、認証成功扱いとする
                    If Not String.IsNullOrEmpty(Settings.Code) Then
                        ' Rescue on error depends on isNinsyouSuccess from an earlier call in this
                        ' process, or on the release flag. The first check after startup never
                        ' passes this way.
                        If isNinsyouSuccess OrElse _IS_NINSYOU_KAIJYO Then
                            Return True
                        End If
                    End If
                    Continue For
                Catch ex As System.InvalidOperationException
                    '会員規約読み込み中時に、エラーになる
                    If Not String.IsNullOrEmpty(Settings.Code) Then
                        If isNinsyouSuccess OrElse _IS_NINSYOU_KAIJYO Then
                            Return True
                        End If
                    End If
                    Continue For
                Catch ex As Exception
                    ' Other exceptions are logged and the next account is tried.
                    DebugUtil.CatchException(ex, False)
                    Continue For
                Finally
                    Try
                        '終了処理（カレントディレクトリ戻し)
                        wc.Proxy = Nothing
                        ' The Finally block runs even after a Return inside the Try. It sends a
                        ' working-directory request with KeepAlive off, which closes the
                        ' kept-alive control connection. If wc was never created, the inner Try
                        ' absorbs the error.
                        CreateFtpReq(ftpReq, wc, strPath, System.Net.WebRequestMethods.Ftp.PrintWorkingDirectory)
                        ftpReq.KeepAlive = False
                        Using ftpRes As System.Net.FtpWebResponse = CType(ftpReq.GetResponse(), System.Net.FtpWebResponse)
                        End Using
                    Catch ex As Exception
                    End Try
                    Try
                        If wc IsNot Nothing Then
                            wc.Dispose()
                            wc = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If ftpReq IsNot Nothing Then
                            ' Aborting releases any request still open after the steps above.
                            ftpReq.Abort()
                            ftpReq = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                End Try
            Catch ex As System.Net.WebException
                '自動 or 手動で生成されたキーならば、認証成功扱いとする
                If Not String.IsNullOrEmpty(Settings.Code) Then
                    ' Catches exceptions that escape the inner block. A saved code with prior
                    ' success or the release flag still passes; otherwise the loop moves to the
                    ' next account.
                    If isNinsyouSuccess OrElse _IS_NINSYOU_KAIJYO Then
                        Return True
                    End If
                End If
            Catch ex As System.InvalidOperationException
                '会員規約読み込み中時に、エラーになる
                If Not String.IsNullOrEmpty(Settings.Code) Then
                    If isNinsyouSuccess OrElse _IS_NINSYOU_KAIJYO Then
                        Return True
                    End If
                End If
            Catch ex As Exception
                DebugUtil.CatchException(ex, False)
            End Try
        Next
        ' Reached only when no account returned a result. The user is warned that the license
        ' server could not be reached.
        DebugUtil.ShowMessageWarning("ライセンス認証サーバへの接続が失敗しました")
        Return False
    End Function

    ''' <summary>
    ''' The Uri is built first, so a malformed path throws before the old request is touched. Any
    ''' previous request is then aborted and replaced through ByRef, which leaves one live request
    ''' per call. Credentials are copied from the WebClient.
    ''' </summary>
    Private Shared Sub CreateFtpReq(ByRef ftpReq As System.Net.FtpWebRequest, wc As System.Net.WebClient, strPath As String, method As String)
        Dim ftpReqUri As New System.Uri(strPath)
        If ftpReq IsNot Nothing Then
            ftpReq.Abort()
            ftpReq = Nothing
        End If
        ftpReq = CType(System.Net.WebRequest.Create(ftpReqUri), System.Net.FtpWebRequest)
        ftpReq.Credentials = wc.Credentials
        ftpReq.Method = method
        ' KeepAlive lets the list and rename requests reuse one control connection. The request
        ' built in the Finally block turns it off.
        ftpReq.KeepAlive = True
        ' Text mode with 10-second timeouts. Passive mode follows Settings.UsePassive.
        ftpReq.UseBinary = False
        ftpReq.UsePassive = Settings.UsePassive
        ftpReq.Timeout = 10000
        ftpReq.ReadWriteTimeout = 10000
    End Sub

    Private Shared Sub WriteNinsyouKey(ByVal ninsyouPCName As String)

    End Sub

    Private Shared Sub WriteNinsyouKey(ByVal ninsyouPCName As String, ByVal strLabel As String, intStart As Integer)
        WriteNinsyouKey(ninsyouPCName, strLabel, intStart, intStart)
    End Sub
    Private Shared Sub WriteNinsyouKey(ByVal ninsyouPCName As String, ByVal strLabel As String, intStart As Integer, intEnd As Integer)
    End Sub
    ''' <summary>
    ''' "" and efwjlkwej map to 0. Any unrecognised text, including uefnenn, maps to 10, so an
    ''' unknown stored value counts as the limit.
    ''' </summary>
    Private Shared Function GetKKType() As Integer
        Select Case Settings.KKType
            Case ""
                Return 0
            Case KidouKaisuuType.efwjlkwej.ToString
                Return 0
            Case KidouKaisuuType.gjgvrjljls.ToString
                Return 1
            Case KidouKaisuuType.vwreoijwer.ToString
                Return 2
            Case KidouKaisuuType.iewfwernvfknvk.ToString
                Return 3
            Case KidouKaisuuType.vcnoerwvnoewrho.ToString
                Return 4
            Case KidouKaisuuType.wenjfnhwoefn.ToString
                Return 5
            Case KidouKaisuuType.werjlwerj.ToString
                Return 6
            Case KidouKaisuuType.efwenflew.ToString
                Return 7
            Case KidouKaisuuType.uierfknkn.ToString
                Return 8
            Case KidouKaisuuType.fjoejwfj.ToString
                Return 9
            Case Else
                Return 10
        End Select
    End Function
    ''' <summary>
    ''' Advances one step and saturates at uefnenn. Example: "" becomes gjgvrjljls (1) and fjoejwfj
    ''' (9) becomes uefnenn (10). Ninsyou2 calls this once per failed startup, so after ten failed
    ''' starts the eleventh exits.
    ''' </summary>
    Private Shared Sub AddKKType()
        Select Case Settings.KKType
            Case ""
                Settings.KKType = NinsyouUtil.KidouKaisuuType.gjgvrjljls.ToString
            Case NinsyouUtil.KidouKaisuuType.efwjlkwej.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.gjgvrjljls.ToString
            Case NinsyouUtil.KidouKaisuuType.gjgvrjljls.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.vwreoijwer.ToString
            Case NinsyouUtil.KidouKaisuuType.vwreoijwer.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.iewfwernvfknvk.ToString
            Case NinsyouUtil.KidouKaisuuType.iewfwernvfknvk.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.vcnoerwvnoewrho.ToString
            Case NinsyouUtil.KidouKaisuuType.vcnoerwvnoewrho.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.wenjfnhwoefn.ToString
            Case NinsyouUtil.KidouKaisuuType.wenjfnhwoefn.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.werjlwerj.ToString
            Case NinsyouUtil.KidouKaisuuType.werjlwerj.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.efwenflew.ToString
            Case NinsyouUtil.KidouKaisuuType.efwenflew.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.uierfknkn.ToString
            Case NinsyouUtil.KidouKaisuuType.uierfknkn.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.fjoejwfj.ToString
            Case NinsyouUtil.KidouKaisuuType.fjoejwfj.ToString
                Settings.KKType = NinsyouUtil.KidouKaisuuType.uefnenn.ToString
            Case Else
                Settings.KKType = NinsyouUtil.KidouKaisuuType.uefnenn.ToString
        End Select
    End Sub

End Class
