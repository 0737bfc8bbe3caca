Public Class DebugUtil

    ''' <summary>
    ''' Appends the time and the exception to a log file beside the program when IsWriteLog2 is set,
    ''' and shows the message when isShowMessage or ShowErrorMessage is set; never throws.
    ''' </summary>
    Public Shared Sub CatchException(ByVal ex As Exception, ByVal isShowMessage As Boolean)

        Try
            If Settings.IsWriteLog2 Then
                IO.File.AppendAllText(Application.StartupPath & "\error.log", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & ex.ToString & vbCrLf)
            End If
            If isShowMessage OrElse Settings.ShowErrorMessage Then
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
        End Try

    End Sub

    Public Shared Sub ShowMessageWarning(ByVal message As String)
        MessageBox.Show(message, "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

End Class
