''' <summary>
''' Checks that text is an integer within an inclusive range. On the first failed check it shows a
''' Japanese warning naming the field and returns False. intValue receives the parsed number, or 0
''' when parsing fails.
''' </summary>
Public Class ValidateUtil

    Public Shared Function CheckInteger(ByVal strLabel As String, ByVal strValue As String, ByRef intValue As Integer, _
                                        Optional ByVal maxValue As Integer = Integer.MaxValue, Optional ByVal minValue As Integer = 1) As Boolean

        Dim IsNumeric As Boolean = Integer.TryParse(strValue, intValue)

        If Not IsNumeric Then
            DebugUtil.ShowMessageWarning(strLabel & "は数字で入力してください")
            Return False
        End If

        If intValue > maxValue Then
            DebugUtil.ShowMessageWarning(strLabel & "は" & maxValue & "以下の値を入力してください")
            Return False
        End If

        ' minValue defaults to 1, so "0" fails here under the default bounds.
        If intValue < minValue Then
            DebugUtil.ShowMessageWarning(strLabel & "は" & minValue & "以上の値を入力してください")
            Return False
        End If

        Return IsNumeric

    End Function

End Class
