' Stand-in for the servers that NinsyouUtil names, reached through the /etc/hosts line
' "127.0.0.1 license-admin.example license-auth.example date-info.example". It serves the newest
' ixdefen.dll version and the date page; every other request, the licence files among them, gets 404:
' this stand-in never lets a licence key pass.
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class Server

    ''' <summary>The newest ixdefen.dll version that license-admin.example/manage/version.txt serves.</summary>
    Public Shared Version As String = "1.0.0.0"

    Private Shared _listener As HttpListener

    ''' <summary>Usage: StubServer.exe [ixdefen version]; serves on port 80 until it is ended.</summary>
    Public Shared Sub Main(ByVal args As String())
        If args.Length > 0 Then Version = args(0)
        Start()
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Starts serving on port 80 on a background thread.</summary>
    Public Shared Sub Start()
        _listener = New HttpListener
        _listener.Prefixes.Add("http://*:80/")
        _listener.Start()
        Dim listener As HttpListener = _listener
        Dim worker As New Thread(Sub() Serve(listener)) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Shared Sub [Stop]()
        _listener.Close()
    End Sub

    Private Shared Sub Serve(ByVal listener As HttpListener)
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim body As String = Answer(context.Request.Url.Host & context.Request.Url.AbsolutePath)
            If body Is Nothing Then
                context.Response.StatusCode = 404
            Else
                Dim data As Byte() = Encoding.UTF8.GetBytes(body)
                context.Response.ContentType = "text/html; charset=utf-8"
                context.Response.OutputStream.Write(data, 0, data.Length)
            End If
            context.Response.Close()
        End While
    End Sub

    Private Shared Function Answer(ByVal hostAndPath As String) As String
        Select Case hostAndPath.ToLowerInvariant()
            Case "license-admin.example/manage/version.txt"
                Return Version
            Case "date-info.example/kyouha_heisei_nannen/"
                Return "<html><body><table><tr><th>日付(和暦)</th><td>" & DateTime.Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "</td></tr></table></body></html>"
            Case Else
                Return Nothing
        End Select
    End Function

End Class
