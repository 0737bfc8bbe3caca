' Downloads a URL to a file and, for the text variant, returns the file's contents before deleting
' it. With isTimeout, DownloadFile uses a 10-second download and rethrows WebException.
' GetDownloadFileText answers that by retrying once through the proxy-less WebClient path.
Imports System.Net
Imports System.IO

Public Class WebFileUtil

    Public Shared Function GetDownloadFileText(ByVal strWebUrl As String, ByVal isTimeout As Boolean) As String
        Return GetDownloadFileText(strWebUrl, Application.StartupPath & "\prirorel.txt", isTimeout)
    End Function

    Private Shared Function GetDownloadFileText(ByVal strWebUrl As String, ByVal strLocalFilePath As String, ByVal isTimeout As Boolean) As String

        Try
            Dim isSuccess As Boolean = DownloadFile(strWebUrl, strLocalFilePath, isTimeout)
            If Not isSuccess Then
                Return Nothing
            End If

        Catch ex As WebException
            ' Retries without the timeout; in that mode DownloadFile reports failure as False
            ' instead of throwing.
            Dim isSuccess As Boolean = DownloadFile(strWebUrl, strLocalFilePath, False)
            If Not isSuccess Then
                Return Nothing
            End If

        End Try

        Dim strReadData As String
        strReadData = IO.File.ReadAllText(strLocalFilePath)

        Try
            Return strReadData
        Catch ex As Exception
            Return Nothing
        Finally
            ' Removes the downloaded copy once its text is in memory.
            File.Delete(strLocalFilePath)
        End Try

    End Function

    Public Shared Function DownloadFile(ByVal strWebUrl As String, ByVal strLocalFilePath As String, ByVal isTimeout As Boolean) As Boolean

        Try
            ' Clears any earlier copy first, so a leftover file is not read as this download's
            ' result.
            File.Delete(strLocalFilePath)
            Application.DoEvents()

            If Not isTimeout Then
                ' Clears the process-wide default proxy, which also affects every later WebRequest
                ' in this process.
                System.Net.WebRequest.DefaultWebProxy = Nothing
                Application.DoEvents()

                Using wc As New System.Net.WebClient
                    Application.DoEvents()

                    wc.Proxy = Nothing
                    Application.DoEvents()

                    wc.DownloadFile(strWebUrl, strLocalFilePath)
                    Application.DoEvents()

                End Using
            Else
                ' Empty credentials, no progress UI, a 10000 ms timeout and overwrite allowed.
                My.Computer.Network.DownloadFile(strWebUrl, strLocalFilePath, "", "", False, 10000, True)
            End If

            Application.DoEvents()
            Return True
        Catch ex As WebException When isTimeout
            Throw
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
