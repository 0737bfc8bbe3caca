' Stand-in for Internet Explorer's DOM interop (mshtml): only the members WebUtil.SetWebBrowserIFrameNothing
' calls, so that it builds. There is no browser engine here, so nothing ever hands out these objects.

Public Interface IHTMLElementCollection
    Inherits IEnumerable
End Interface

Public Class HTMLDocument

    Public Function getElementsByTagName(ByVal tagName As String) As IHTMLElementCollection
        Throw New NotSupportedException("mshtml stand-in: no browser engine")
    End Function

End Class

Public Interface IHTMLFrameBase

    Property src As String

End Interface
