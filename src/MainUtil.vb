Public Class MainUtil

    ''' <summary>Returns the non-empty lines of the text.</summary>
    Public Shared Function SplitText(ByVal text As String) As String()
        Return text.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

End Class
