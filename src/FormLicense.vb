''' <summary>
''' Stores the trimmed key typed into TextBoxCode in Settings.Code when OK is pressed, then closes
''' the form.
''' </summary>
Public Class FormLicense

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Settings.Code = TextBoxCode.Text.Trim
        Me.Close()
    End Sub

End Class
