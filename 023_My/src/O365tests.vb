' ellerix.office365 endpoint tests: TCP-pings each address of the Office 365 service host on port 443 and groups the hosts by the DNS name they resolve to.
Imports System.Net
Imports System.Net.Sockets

Namespace ellerix.office365
    ''' <summary>
    ''' Holds one IPv4 address of the resolved host. HostName is the address text and HostAName is
    ''' the DNS name.
    ''' </summary>
    Public Class Office365HostInfo
        Public HostName As String
        Public HostAName As String
        Public HostReachable As Boolean
        ''' <summary>
        ''' Gets one entry in milliseconds per successful connect. Timed-out or failed attempts add
        ''' nothing.
        ''' </summary>
        Public HostTCPPingResponceTimes As New List(Of Double)
    End Class

    ''' <summary>
    ''' The key is the resolved DNS host name, and the value is that host's per-address results.
    ''' </summary>
    Public Class ClsOffice365DataCenters
        Inherits Dictionary(Of String, List(Of Office365HostInfo))
    End Class

    Public Class O365tests
        Public Event ProcessCompleted()
        Public Event StatusChanged(Status As String)
        Private ReadOnly _dataCenters As New ClsOffice365DataCenters
        Private ReadOnly _log As New Text.StringBuilder

        ''' <summary>
        ''' The credentials are accepted but neither stored nor used.
        ''' </summary>
        Public Sub New(UserName As String, Password As String)
        End Sub

        Public ReadOnly Property Logs As String
            Get
                Return _log.ToString
            End Get
        End Property

        Public Function GetOffice365DataCenters() As ClsOffice365DataCenters
            Return _dataCenters
        End Function

        ''' <summary>
        ''' Runs on the caller's thread. With 4 addresses and 3 pings each, and nothing answering,
        ''' it blocks for about 24 seconds. A PingsPerHost of zero or less reports every address
        ''' unreachable with no times.
        ''' </summary>
        Public Sub RunEndpointTests(PingsPerHost As Integer)
            Try
                RaiseEvent StatusChanged("Testing Office 365 endpoints....")
                Dim entry As IPHostEntry = Dns.GetHostEntry("outlook.office365.com")
                Dim hosts As New List(Of Office365HostInfo)
                ' IPv6 addresses are skipped.
                For Each addr As IPAddress In entry.AddressList.Where(Function(a) a.AddressFamily = AddressFamily.InterNetwork)
                    Dim host As New Office365HostInfo With {.HostName = addr.ToString, .HostAName = entry.HostName}
                    For i As Integer = 1 To PingsPerHost
                        Dim watch As Stopwatch = Stopwatch.StartNew
                        Try
                            Using client As New TcpClient
                                ' Wait returns False after 2000 ms, leaving the attempt
                                ' unrecorded. A refused connection makes Wait throw, and the empty
                                ' Catch below ignores it.
                                If client.ConnectAsync(addr, 443).Wait(2000) Then
                                    host.HostReachable = True
                                    host.HostTCPPingResponceTimes.Add(watch.Elapsed.TotalMilliseconds)
                                End If
                            End Using
                        Catch
                        End Try
                    Next
                    _log.AppendLine(String.Format("{0} {1} reachable={2} ms={3}", host.HostAName, host.HostName, host.HostReachable, String.Join(",", host.HostTCPPingResponceTimes)))
                    hosts.Add(host)
                Next
                ' A second run replaces the list for the same host name rather than adding to it.
                _dataCenters(entry.HostName) = hosts
            Catch ex As Exception
                ' A DNS failure logs only its message. ProcessCompleted is still raised after it.
                _log.AppendLine(ex.Message)
            End Try
            RaiseEvent ProcessCompleted()
        End Sub
    End Class
End Namespace
