''' <summary>
''' Closes itself on the first tick of TimerClose, stopping the timer first so it cannot fire again.
''' </summary>
Public Class FormLicenseSleep

    Private Sub TimerClose_Tick(sender As Object, e As EventArgs) Handles TimerClose.Tick
        TimerClose.Stop()
        Me.Close()
    End Sub

End Class
