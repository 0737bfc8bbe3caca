' Stand-in for WMI (System.Management), which Mono leaves unimplemented: only what
' SystemUtil.GetMacAddress calls. It answers the Win32_NetworkAdapter query for Ethernet adapters
' (AdapterTypeID=0) from this machine's network interfaces; any other query throws.
Imports System.Net.NetworkInformation

Public Class ManagementScope

    Public Sub Connect()
    End Sub

End Class

Public Class ObjectQuery

    Public ReadOnly QueryString As String

    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub

End Class

Public Class ManagementObject

    Private ReadOnly _properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal name As String, ByVal value As Object)
        _properties(name) = value
    End Sub

    Public Function GetPropertyValue(ByVal propertyName As String) As Object
        Return _properties(propertyName)
    End Function

End Class

Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
End Class

Public Class ManagementObjectSearcher

    Private Const NETWORK_ADAPTER_QUERY As String = "select MACAddress from Win32_NetworkAdapter where AdapterTypeID=0"

    Private ReadOnly _query As ObjectQuery

    Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        _query = query
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        If Not String.Equals(_query.QueryString, NETWORK_ADAPTER_QUERY, StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("WMI stand-in answers only: " & NETWORK_ADAPTER_QUERY)
        End If
        Dim result As New ManagementObjectCollection
        For Each adapter As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If adapter.NetworkInterfaceType <> NetworkInterfaceType.Ethernet Then Continue For
            ' WMI writes the address as six upper-case hex pairs joined by ':'.
            Dim pairs = adapter.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2"))
            result.Add(New ManagementObject("MACAddress", String.Join(":", pairs)))
        Next
        Return result
    End Function

End Class
