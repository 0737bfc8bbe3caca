' Adds or removes the running executable's path in a shared tool list, one path per line. The
' list's location comes from a registry value under the current user, and nothing is written when
' that value is empty.
Imports Microsoft.Win32

Public Class ToolListUtil

    Public Shared Sub WriteToolListFilePath(ByVal flg As Boolean)

        Try
            Dim strToolListFilePath As String = GetToolListFilePath()

            If Not String.IsNullOrEmpty(strToolListFilePath) Then
                Dim strFileData As String = ""
                If IO.File.Exists(strToolListFilePath) Then
                    ' Trim plus CRLF makes every entry, the last included, end with CRLF, so the
                    ' whole-line removal below also matches a final entry.
                    strFileData = IO.File.ReadAllText(strToolListFilePath, MainClass.TEXT_ENCODING).Trim & vbCrLf
                End If

                If strFileData.Contains(Application.ExecutablePath & vbCrLf) Then
                    strFileData = strFileData.Replace(Application.ExecutablePath & vbCrLf, "")
                End If

                If flg Then
                    ' Appending after the removal keeps the path listed once; Trim drops the
                    ' leading CRLF left when the list was empty.
                    strFileData &= Application.ExecutablePath
                    strFileData = strFileData.Trim & vbCrLf
                End If

                IO.File.WriteAllText(strToolListFilePath, strFileData, MainClass.TEXT_ENCODING)
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

    End Sub

    Private Shared Function GetToolListFilePath() As String

        Try
            Dim key As String
            key = "Software\PriroRel\"
            Dim regkey As RegistryKey = Registry.CurrentUser.CreateSubKey(key)
            ' CreateSubKey creates the key if it is absent, and the "" default turns a missing
            ' value into an empty path.
            Dim val As Object = regkey.GetValue("ToolListFilePath", "")
            regkey.Close()
            Return val.ToString
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
            Return ""
        End Try

    End Function

End Class
