' Gathers machine details and prepares the registry for an embedded browser control. GetMacAddress
' queries WMI for adapter MAC addresses. IsDevelopmentPC compares the user domain name against
' fixed host names. SetReg writes a browser emulation value for this executable under the current
' user, and also writes it for the .vshost.exe name when IsDevelopmentPC is true.
Imports Microsoft.Win32

Public Class SystemUtil

    Friend Shared Function GetMacAddress() As String

        Try
            Dim scope As System.Management.ManagementScope = New System.Management.ManagementScope()
            scope.Connect()

            Dim query As System.Management.ObjectQuery = New System.Management.ObjectQuery("select MACAddress from Win32_NetworkAdapter where AdapterTypeID=0")
            Dim searcher As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher(scope, query)
            Dim queryCollection As System.Management.ManagementObjectCollection = searcher.Get()
            Dim sb As New System.Text.StringBuilder

            For Each m As System.Management.ManagementObject In queryCollection
                ' An adapter without a MAC address appends nothing but a space, so inner double
                ' spaces can appear; Trim removes only the outer ones.
                sb.Append(m.GetPropertyValue("MACAddress")).Append(" ")
            Next

            Return sb.ToString.Trim

        Catch ex As Exception
            ' Any WMI failure yields Nothing, while no matching adapter yields an empty string.
            Return Nothing
        End Try

    End Function

    Public Shared Function IsDevelopmentPC() As Boolean
        Return IsDevelopmentPC(System.Environment.UserDomainName)
    End Function

    Friend Shared Function IsDevelopmentPC(ByVal ninsyouPCName As String) As Boolean
        ' String equality here is case-sensitive, so each accepted spelling must be listed
        ' exactly.
        Return ninsyouPCName = "devhost1" OrElse ninsyouPCName = "devhost2" OrElse ninsyouPCName = "DEV-HOST2"
    End Function

    Public Shared Function SetReg(Optional ByVal value As Integer = 11000) As Boolean

        Dim key As String

        Try

            'キーを開く
            key = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION\"
            Dim regkey As RegistryKey = Registry.CurrentUser.CreateSubKey(key)

            '実行ファイル名
            Dim ApplicationName As String
            ApplicationName = Application.ExecutablePath

            ' Keeps only the file name, e.g. C:\Tools\app.exe becomes app.exe, since the value
            ' name is the bare executable name.
            ApplicationName = ApplicationName.Substring(ApplicationName.LastIndexOf("\") + 1)

            '値を設定する
            regkey.SetValue(ApplicationName, value)
            If IsDevelopmentPC() Then
                ' Lowercasing .EXE first lets one Replace build the hosting name, e.g. app.EXE
                ' becomes app.vshost.exe; other casings such as .Exe pass through unchanged.
                ApplicationName = ApplicationName.Replace(".EXE", ".exe").Replace(".exe", ".vshost.exe")
                regkey.SetValue(ApplicationName, value)
            End If

            'キーを閉じる
            regkey.Close()
            Application.DoEvents()
            Return True
        Catch ex As System.Exception
            DebugUtil.CatchException(ex, False)
            Return False
        End Try

    End Function

End Class
