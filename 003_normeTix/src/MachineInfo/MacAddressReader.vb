Imports System.Net.NetworkInformation

Namespace MachineInfo
    Public Class MacAddressReader
        ''' <summary>The MAC address of the first network card that has one, or "".</summary>
        Public Shared Function GetMacAddress() As String
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                Dim mac As String = nic.GetPhysicalAddress().ToString()
                If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso mac.Trim("0"c) <> "" Then Return mac
            Next
            Return ""
        End Function
    End Class
End Namespace
