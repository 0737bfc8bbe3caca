''' <summary>
''' Starts the program in a fixed order: it binds the settings, writes the browser emulation value,
''' creates the main form, runs the licence check, records the tool list and runs the form's message
''' loop. A failed licence check returns before the tool list is written or any window is run.
''' </summary>
Public Class MainClass

    ''' <summary>メイン画面</summary>
    Friend Shared _FormMain As Form

    ''' <summary>ツールリストファイルの文字コード</summary>
    Friend Shared ReadOnly TEXT_ENCODING As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>認証処理のキーパラメータ（ライセンスキーではない）</summary>
    Private Const KEY_VALUE As String = "CalraDor"

    <STAThread()>
    Public Shared Sub Main()

        '設定ファイルを割り当て（Settingsのsetterより前）
        Settings._settings = My.Settings

        'ブラウザのエミュレーション設定（ブラウザ生成より前）
        SystemUtil.SetReg()

        _FormMain = New Form With {.Text = "CalraDor"}

        '認証処理
        If Not NinsyouUtil.InitNinsyou(KEY_VALUE, True, 0) Then Return

        ToolListUtil.WriteToolListFilePath(True)

        Application.Run(_FormMain)

    End Sub

End Class
