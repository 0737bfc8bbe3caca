' Helpers for an embedded WebBrowser control: finding an e-mail address in text, setting the user
' agent that urlmon sends for this process, and clearing the source of each iframe in the loaded
' document. Each method passes exceptions to DebugUtil.CatchException and does not rethrow.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class WebUtil

    ''' <summary>
    ''' No return type is declared, so the Boolean result comes back as Object.
    ''' </summary>
    Public Shared Function IsContainMailAddress(ByVal strValue As String)

        Try
            Dim rg As New Regex("\b[A-Z0-9._%+-]+@[A-Z0-9.-]+\.[A-Z]{2,4}\b", RegexOptions.IgnoreCase)
            Return rg.Match(strValue).Success

        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
            Return False
        End Try

    End Function

    Public Shared Sub SetUserAgent(ByVal isChangeUA As Boolean)

        Try
            Dim strUserAgent As String

            ' True selects a mobile browser string and False a desktop Internet Explorer string.
            If isChangeUA Then
                strUserAgent = "Mozilla/5.0 (iPhone; U; CPU iPhone OS 2_0 like Mac OS X; ja-jp) AppleWebKit/525.18.1 (KHTML, like Gecko) Version/3.1.1 Mobile/5A345 Safari/525.20"
            Else
                strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 5.1; Trident/4.0; .NET CLR 2.0.50727; .NET CLR 3.0.04506.30; .NET CLR 3.0.04506.648)"
            End If

            SetUserAgent(strUserAgent)

        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

    End Sub

    <DllImport("urlmon.dll", _
      CharSet:=CharSet.Ansi)> _
    Private Shared Function UrlMkSetSessionOption( _
      ByVal dwOption As Integer, ByVal str As String, _
      ByVal nLength As Integer, ByVal dwReserved As Integer) _
      As Integer
    End Function

    Public Shared Sub SetUserAgent(ByVal strUserAgent As String)

        Const URLMON_OPTION_USERAGENT As Integer = &H10000001

        Try
            ' Passes the character count, which equals the ANSI byte count only for ASCII input; a
            ' Nothing argument fails at .Length and is caught.
            UrlMkSetSessionOption(URLMON_OPTION_USERAGENT, strUserAgent, strUserAgent.Length, 0)
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

    End Sub

    Public Shared Sub SetWebBrowserIFrameNothing(ByVal WebBrowser1 As WebBrowser)

        Try
            Dim htmlIFrames As mshtml.IHTMLElementCollection = Nothing

            ' Fails and is caught when no document is loaded or when the DOM is not an MSHTML
            ' document.
            Dim HtmlDoc As mshtml.HTMLDocument = DirectCast(WebBrowser1.Document.DomDocument, mshtml.HTMLDocument)

            Application.DoEvents()
            htmlIFrames = HtmlDoc.getElementsByTagName("iframe")

            Dim oFrame As mshtml.IHTMLFrameBase
            For Each oFrame In htmlIFrames
                ' Only non-empty sources are cleared; frames already blank are left alone.
                If oFrame.src <> "" Then
                    oFrame.src = ""
                    Application.DoEvents()
                End If
            Next

        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

    End Sub

End Class
