' Stand-in for WMI (System.Management), which Mono leaves unimplemented: a search answers as the query
' SELECT * FROM Win32_NetworkAdapter would, with this machine's real network adapters (System.Net.NetworkInformation),
' loopback and adapters with no MAC address left out as WMI's software adapters are.
Imports System.Collections.ObjectModel
Imports System.Net.NetworkInformation

Namespace System.Management
    Public Class ManagementObjectSearcher
        Public Sub New(ByVal queryString As String)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim adapters As New ManagementObjectCollection
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                Dim mac() As Byte = nic.GetPhysicalAddress().GetAddressBytes()
                If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso mac.Length > 0 Then
                    adapters.Add(New ManagementObject(New Dictionary(Of String, Object) From {
                        {"AdapterType", nic.NetworkInterfaceType.ToString()}, {"Description", nic.Description}, {"GUID", nic.Id},
                        {"MACAddress", String.Join(":", mac.Select(Function(b) b.ToString("X2")))}, {"PNPDeviceID", nic.Name}}))
                End If
            Next
            Return adapters
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits Collection(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Private mProperties As Dictionary(Of String, Object)

        Public Sub New(ByVal properties As Dictionary(Of String, Object))
            mProperties = properties
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return mProperties(propertyName)
            End Get
        End Property
    End Class
End Namespace
