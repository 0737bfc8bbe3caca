''' <summary>
''' Holds one shared local IP address string, which SetIPAddress overwrites with whatever it is
''' given.
''' </summary>
Public Class IPUtil

    ''' <summary>外部接続に使用するローカルIPアドレス（空文字は指定なし）</summary>
    Friend Shared IPAddress As String = ""

    Public Shared Sub SetIPAddress(ByVal address As String)
        IPAddress = address
    End Sub

End Class
