''' <summary>
''' Bundles a launched process with the list index, start time and info text it was started with,
''' all as public fields set by the constructor.
''' </summary>
Public Class ProcessEx

    Public process As System.Diagnostics.Process
    Public UrlListCurrentIndex As Integer
    Public StartDate As Date
    Public ProcessInfo As String

    Public Sub New(ByVal _process As System.Diagnostics.Process, ByVal _UrlListCurrentIndex As Integer, ByVal _StartDate As Date, ByVal _ProcessInfo As String)
        process = _process
        UrlListCurrentIndex = _UrlListCurrentIndex
        StartDate = _StartDate
        ProcessInfo = _ProcessInfo
    End Sub

End Class
