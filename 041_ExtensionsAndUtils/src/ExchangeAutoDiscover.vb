' ExchangeAutoDiscover: autodiscover of an Office 365 mailbox for the wizard's service (jump) mailbox, answered by the MAPI stand-in's autodiscover.
Imports System.Net

Namespace ExchangeAutoDiscover.Ellerix.Exchange
    Public Class AutoDiscoverHelper
        Public Enum Mode
            OnPremises
            Office365
        End Enum

        <Serializable>
        Public Class CasInfo
            ''' <summary>
            ''' Fields default to empty strings and "Basic"; GetOffice365CasInfo sets all of them
            ''' except the authentication mode.
            ''' </summary>
            Public RPCoverHTTPExchangeProxyServer As String = "", RPCoverHTTPProxyAuthticationMode As String = "Basic", ServerName As String = "", UserDN As String = ""
        End Class

        Private ReadOnly _Creds As NetworkCredential
        ''' <summary>
        ''' Autodiscover response from the last ResolveUser call, reused by GetOffice365CasInfo.
        ''' </summary>
        Private _Xml As String

        Public Sub New(Token As Object)
        End Sub

        Public Sub New(Creds As NetworkCredential, Optional AdMode As Mode = Mode.Office365)
            _Creds = Creds
        End Sub

        Public Sub ResolveUser(Address As String, IsOffice365 As Boolean)
            ' Fetches and stores the autodiscover XML for the address, using the credentials given
            ' to the constructor.
            _Xml = Mapi.NET.AutoDiscoverUtils.GetO365AutodiscoverXML(Address, _Creds, IsOffice365)
        End Sub

        Public Function GetOffice365CasInfo(Upn As String) As CasInfo
            ' Resolves only when nothing is cached, so XML from an earlier ResolveUser for another
            ' address is reused as is.
            If _Xml Is Nothing Then ResolveUser(Upn, True)
            ' Proxy server and server name come from the cached XML through the library helpers;
            ' First raises an exception when the response has no LegacyDN element.
            Return New CasInfo With {.RPCoverHTTPExchangeProxyServer = Mapi.NET.AutoDiscoverUtils.ServerExprFromADXml(_Xml), .ServerName = Mapi.NET.AutoDiscoverUtils.ServerFromADXml(_Xml),
                .UserDN = Xml.Linq.XElement.Parse(_Xml).Descendants("LegacyDN").First().Value}
        End Function
    End Class
End Namespace
