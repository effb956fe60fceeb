Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Identifies this machine to the licensing service.
''' </summary>
Public Module LicHelper

    ''' <summary>
    ''' A hash of the machine name and the physical addresses of its network adapters, so it stays
    ''' the same from run to run on one machine.
    ''' </summary>
    Public Function GetCurrentHardwareId() As String
        Dim sb As New StringBuilder(Environment.MachineName)
        For Each nic In NetworkInterface.GetAllNetworkInterfaces().OrderBy(Function(n) n.Id)
            If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then sb.Append(nic.GetPhysicalAddress().ToString())
        Next
        Using sha As SHA256 = SHA256.Create()
            Dim hash = sha.ComputeHash(Encoding.UTF8.GetBytes(sb.ToString()))
            Return BitConverter.ToString(hash, 0, 12).Replace("-", "")
        End Using
    End Function
End Module
