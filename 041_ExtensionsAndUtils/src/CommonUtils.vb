' CommonUtils: addresses of this machine's network interfaces.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Namespace CommonUtils
    Public Module CommonUtils
        ''' <summary>
        ''' Only interfaces that are up are searched; loopback addresses are dropped unless
        ''' includeLoopback is set, and non-IPv4 addresses unless includeIPv6 is set, while IPv4
        ''' addresses always pass.
        ''' </summary>
        Public Function LocalIPs(includeLoopback As Boolean, includeIPv6 As Boolean) As List(Of IPAddress)
            Return NetworkInterface.GetAllNetworkInterfaces.
                Where(Function(n) n.OperationalStatus = OperationalStatus.Up).
                SelectMany(Function(n) n.GetIPProperties.UnicastAddresses.Select(Function(u) u.Address)).
                Where(Function(a) (includeLoopback OrElse Not IPAddress.IsLoopback(a)) AndAlso (includeIPv6 OrElse a.AddressFamily = AddressFamily.InterNetwork)).ToList
        End Function
    End Module
End Namespace
