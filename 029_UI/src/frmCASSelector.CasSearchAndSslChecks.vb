' Builds the server-selection trees for the chosen server version by reading server, site and
' array entries from the directory and, for the 2013 and later versions, probing each server's
' HTTPS certificate. Setup runs the whole scan in one pass. It fills the CASs tree with site nodes
' that hold server nodes, then fills CASArraysOrNames with either 2010 array entries or one node
' per certificate subject alternative name. It records into the shared Sites, casEntries and
' sharedNames dictionaries, and finally re-syncs the exclusion list. GetSANsFromCert keeps a
' shared per-host cache in _previousSANs, so repeated probes of the same host within 30 seconds
' reuse one result. SSLOffloading reads one flag bit from the server's directory entry.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.LDAP.Common
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree

Partial Public Class frmCASSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reports progress through SetWaitText at each stage. It only re-enables the Next button after
    ''' a full, uncancelled and error-free run. Returning early on cancel leaves the Using block,
    ''' which disposes the settings object, and skips the final BeginInvoke.
    ''' </summary>
    Public Sub Setup()
#Region "Retrieve what we can from the global settings"
        Try
            SetWaitText("Connecting to Global Settings")
            Using globalSettings As New SolutionSettingsManager.SolutionSettings(_config)
                ' The product entry is looked up by the running executable's product name, so the
                ' settings read depend on which program hosts this form.
                _torradorSettings = globalSettings.Products(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
                With _torradorSettings.Settings

                End With
#End Region
                SetWaitText("Searching for CASs")
                Dim email As DirectoryEntry() = Nothing
                ' The directory lookup is picked by _exVersion with the site filter "*". Any other
                ' version throws, and the outer Catch then logs the error unless the scan was
                ' cancelled.
                If _exVersion = MigrationType.ExchangeVersion.Exchange2010 Then
                    email = LDAP.Common.Get2010CASServersForSite(_config, "*")
                ElseIf _exVersion = MigrationType.ExchangeVersion.Exchange2013 Then
                    email = LDAP.Common.Get2013CASServersForSite(_config, "*")
                ElseIf _exVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                    email = LDAP.Common.Get2016CASServersForSite(_config, "*")
                ElseIf _exVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                    email = LDAP.Common.Get2019CASServersForSite(_config, "*")
                Else
                    Throw New NotSupportedException(String.Format("Only Exchange 2010 and higher support the use of specific CAS Role Servers!  ERROR: Wrong Exchange Version [{0}]", _exVersion))
                End If

                'Get all excluded CASs
                _currentExclusions.AddRange(GetCurrentExclusions(_torradorSettings))

                SetWaitText(String.Format("Enumerating {0} servers", email.Length))
                Dim cfgCtr = 0
                For Each CAS In email
                    If _canceled Then Return
                    Dim version As String
                    Dim strTmp As String
                    cfgCtr += 1
                    SetWaitText(String.Format("Analyzing {0}, {1} of {2}", CAS.Name, cfgCtr, email.Length))
                    Dim tNode As DirectoryNode
                    ' The site DN is used as a key into Sites, so each site's DirectoryEntry is
                    ' bound once and shared by every server in that site.
                    strTmp = GetStringProp(CAS, "msExchServerSite", vbCr)
                    Dim de As DirectoryEntry
                    If Sites.ContainsKey(strTmp) Then
                        de = Sites(strTmp)
                    Else
                        de = CloneDirEntry(_config, strTmp, "")
                        Sites(strTmp) = de
                    End If

                    ' An existing site node is matched by its text against the site entry's name,
                    ' ignoring case, so servers from the same site end up under one node instead
                    ' of duplicate site nodes.
                    tNode = CType(CASs.All.Cast(Of UltraTreeNode).FirstOrDefault(Function(__) __.Text.Equals(de.Name, StringComparison.OrdinalIgnoreCase)), DirectoryNode)
                    If tNode Is Nothing Then
                        tNode = New DirectoryNode(de, CASs, False)
                    End If
                    tNode.Name = GetStringProp(de, "Name", vbCr)
                    ' The server node's name is the upper-cased FQDN from networkAddress. The
                    ' later https probe is built from this name.
                    Dim cNode As DirectoryNode = New DirectoryNode(CAS, tNode.Nodes, True)
                    Dim networkAddress = CAS.Properties("networkAddress")
                    cNode.Name = GetFQDNFromNetworkAddress(networkAddress).ToUpper
                    cNode.AdditionalStrings("site") = tNode.Name
                    version = GetStringProp(CAS, "serialNumber", vbCr)

                    cNode.AdditionalStrings("version") = version
                    cNode.AdditionalStrings("objectClass") = CAS.SchemaClassName
                    cNode.AdditionalStrings("distinguishedName") = GetStringProp(CAS, "distinguishedName", vbCr)


                    ' casEntries keeps every server by distinguished name. For the 2010 version it
                    ' is the source of the servers placed under each array node below. A repeated
                    ' DN overwrites the earlier entry.
                    casEntries(GetStringProp(CAS, "distinguishedName", vbCr)) = CAS

                    ' Certificates are probed only for these versions, and only when SSLOffloading
                    ' returns False, meaning the flag bit was not found set.
                    If _exVersion = MigrationType.ExchangeVersion.Exchange2013 OrElse _exVersion = MigrationType.ExchangeVersion.Exchange2016 OrElse _exVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                        SetWaitText(String.Format("Checking if SSL is required to access http://{0}/rpc", cNode.Text))
                        If SSLOffloading(CAS) = False Then
                            SetWaitText("SSL is required...retrieving certificate...")
                            Dim info = GetSANsFromCert(String.Format("https://{0}/rpc", cNode.Name))
                            cNode.SANinfo = info
                            ' The branches are tested in order, so a self-signed certificate that
                            ' also has an untrusted root gets only the self-signed notice. A
                            ' self-signed certificate that validates, and any certificate that
                            ' validates, get no child node. Other failures show the collected
                            ' chain errors as a multi-line child node.
                            If info.IsSelfSigned Then
                                If Not info.ValidationPassed Then
                                    Dim selfSignedDEInfo As New SelectableNode("The Self-Signed certificate for this CAS will be installed locally if used.", False, cNode.Nodes)
                                End If
                            ElseIf info.IsUntrustedRoot Then
                                Dim untrustedRootDEInfo As New SelectableNode("The certificate is from an untrusted root CA and will be installed locally if used.", False, cNode.Nodes)
                            ElseIf info.ValidationPassed Then
                            ElseIf Not info.ValidationPassed Then
                                Dim certValidationFailedDEInfo As New SelectableNode(info.ValidationFailText, False, cNode.Nodes)
                                certValidationFailedDEInfo.Override.Multiline = DefaultableBoolean.True
                            End If
                        Else
                            SetWaitText("SSL is not required...")
                        End If
                    End If
                Next
                ' For the 2010 version, arrays are found by walking config container, then
                ' organization container, then admin group container, then a fixed admin group
                ' name, then "cn=Arrays". If any level is missing, nothing is added, and the
                ' placeholder node appears only when the Arrays container itself is absent.
                Dim AdminGroupDE As DirectoryEntry = GetConfigContainer(_config, "cn=Microsoft Exchange,cn=Services")
                If _exVersion = MigrationType.ExchangeVersion.Exchange2010 Then
                    SetWaitText("Looking for CAS Arrays...")
                    Dim CASArrayFolder As DirectoryEntry = AdminGroupDE.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchOrganizationContainer", StringComparison.OrdinalIgnoreCase))
                    If CASArrayFolder IsNot Nothing Then
                        Dim orgDE As DirectoryEntry = CASArrayFolder.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchAdminGroupContainer", StringComparison.OrdinalIgnoreCase))
                        If orgDE IsNot Nothing Then
                            Dim arraysDE As DirectoryEntry = orgDE.Children.Find("cn=Exchange Administrative Group (FYDIBOHF23SPDLT)")
                            If arraysDE IsNot Nothing Then
                                arraysDE = arraysDE.Children.Find("cn=Arrays")
                                If arraysDE IsNot Nothing Then
                                    SetWaitText("Analyzing CAS Arrays...")
                                    For Each CASArray As DirectoryEntry In arraysDE.Children
                                        If _canceled Then Return
                                        Dim CASArrayFQDN = GetFQDNFromNetworkAddress(CASArray.Properties("networkAddress"))
                                        ' sharedNames is keyed by the array FQDN, so a second
                                        ' array with the same FQDN replaces the stored entry while
                                        ' its node is reused below.
                                        sharedNames(CASArrayFQDN) = CASArray
                                        SetWaitText(String.Format("Analyzing {0}...", CASArrayFQDN))
                                        Dim casArrayNode = CType(CASArraysOrNames.All.Cast(Of UltraTreeNode).FirstOrDefault(Function(__) __.Text.Equals(CASArrayFQDN, StringComparison.OrdinalIgnoreCase)), DirectoryNode)
                                        If casArrayNode Is Nothing Then
                                            casArrayNode = New DirectoryNode(CASArray, CASArraysOrNames, True)

                                            'This server may have an A record and exist at more than one site
                                        Else
                                            casArrayNode.AdditionalEntries.Add(CASArray)
                                            ' Splitting with a limit of 2 keeps only the text
                                            ' before the first comma, so "CN=Site1,CN=Sites,..."
                                            ' becomes "CN=Site1" in the appended note.
                                            casArrayNode.AdditionalStrings("site") &= " [Additional Sites: " & GetStringProp(casArrayNode.DE, "msExchServerSite", vbCr).Split(",".ToCharArray, 2)(0) & "]"
                                        End If
                                        SetWaitText("Analyzing CAS role servers related to " & CASArrayFQDN)
                                        ' Every recorded server whose msExchServerSite DN equals
                                        ' the array's, ignoring case, is added as a child of the
                                        ' array node. A server can therefore appear under several
                                        ' arrays that share a site.
                                        For Each CAS In casEntries.Values
                                            If _canceled Then Return
                                            Dim serverSiteDN = GetStringProp(CAS, "msExchServerSite", vbCr)
                                            If serverSiteDN.Equals(GetStringProp(CASArray, "msExchServerSite", vbCr), StringComparison.OrdinalIgnoreCase) Then
                                                Dim casNode = New DirectoryNode(CAS, casArrayNode.Nodes, False)
                                            End If
                                        Next
                                    Next
                                Else
                                    Dim casArrayNode = New SelectableNode("<No CAS Arrays Exist>", False, CASArraysOrNames)
                                End If
                            End If
                        End If
                    End If
                ElseIf _exVersion = MigrationType.ExchangeVersion.Exchange2013 OrElse _exVersion = MigrationType.ExchangeVersion.Exchange2016 OrElse _exVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                    SetWaitText("Analyzing CAS Certificate Names...")
                    ' certNames maps each subject alternative name to every server whose
                    ' certificate lists it, paired with that server's certificate details.
                    ' ipAddresses caches one DNS result per name, so each name is resolved only
                    ' once across all servers.
                    Dim certNames As New Dictionary(Of String, List(Of KeyValuePair(Of DirectoryEntry, SANinfo)))(StringComparer.OrdinalIgnoreCase)
                    Dim ipAddresses As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    ' This pass probes every server again regardless of SSLOffloading. Hosts
                    ' probed in the first loop within the last 30 seconds come back from the
                    ' GetSANsFromCert cache.
                    For Each CAS In email
                        Dim casFQDN = GetFQDNFromNetworkAddress(CAS)
                        SetWaitText("Retrieving Certificate from https://" & casFQDN & "/rpc...")
                        Dim info = GetSANsFromCert("https://" & casFQDN & "/rpc")
                        For Each subjectAltName In info.SANs
                            SetWaitText("Resolving name on cert, " & subjectAltName & ", from " & casFQDN & "...")
                            If Not ipAddresses.ContainsKey(subjectAltName) Then
                                Try
                                    ' Addresses are joined with ";". When resolution fails, the
                                    ' exception message is stored in place of the addresses and is
                                    ' shown as-is in the node text.
                                    ipAddresses(subjectAltName) = String.Join(";", Dns.GetHostEntry(subjectAltName).AddressList.Select(Function(__) __.ToString).ToArray)
                                Catch ex As SocketException
                                    ipAddresses(subjectAltName) = ex.Message
                                Catch ex As Exception
                                    ipAddresses(subjectAltName) = ex.Message
                                End Try
                            End If
                            If Not certNames.ContainsKey(subjectAltName) Then
                                certNames(subjectAltName) = New List(Of KeyValuePair(Of DirectoryEntry, SANinfo))
                            End If
                            certNames(subjectAltName).Add(New KeyValuePair(Of DirectoryEntry, SANinfo)(CAS, info))
                        Next
                    Next
                    ' Both dictionaries gain a key for every SAN seen, so each key here also
                    ' exists in certNames and the lookup below cannot miss.
                    For Each certName In ipAddresses
                        Dim nameNode As New SelectableNode(String.Concat(certName.Key.ToUpper, "   | IP Address(es) = ", certName.Value), True, CASArraysOrNames)
                        nameNode.Name = certName.Key.ToUpper
                        sharedNames(certName.Key) = certName
                        ' The version string is set only for the three listed versions, matching
                        ' the branch condition, so no other case is reached here.
                        Select Case _exVersion
                            Case MigrationType.ExchangeVersion.Exchange2013
                                nameNode.AdditionalStrings("version") = "Exchange 2013"
                            Case MigrationType.ExchangeVersion.Exchange2016
                                nameNode.AdditionalStrings("version") = "Exchange 2016"
                            Case MigrationType.ExchangeVersion.Exchange2019
                                nameNode.AdditionalStrings("version") = "Exchange 2019"
                        End Select
                        nameNode.AdditionalStrings("objectClass") = "subjectAlternativeName"
                        nameNode.AdditionalStrings("site") = "<All Sites>"
                        nameNode.AdditionalStrings("fqdn") = certName.Key
                        For Each entry In certNames(certName.Key)
                            Dim casNode = New DirectoryNode(entry.Key, nameNode.Nodes, False)
                            ' Child text is replaced with "CAS: " plus the upper-cased server name
                            ' so these entries read differently from the name node they sit under.
                            casNode.Text = "CAS: " & GetStringProp(casNode.DE, "name", vbCr).ToUpper
                        Next
                    Next
                End If
                'Exclude any that have been previously selected
                _currentExclusions.SyncListView(lvExcluded, email, sharedNames.Keys.ToArray)

                SetWaitText("Analysis completed")
                ' All control changes are posted with BeginInvoke, so they run on the form's
                ' thread.
                BeginInvoke(New MethodInvoker(Sub()
                                                  lblSearchingAD.Hide()
                                                  picSearchingAD.Hide()
                                                  btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
                                              End Sub))
            End Using
        Catch ex As Exception
            ' Errors are appended to a text file beside the executable with a sortable timestamp,
            ' the process name, the message and the stack trace. A fixed word in the trace is
            ' replaced case-insensitively. Nothing is written if the user cancelled.
            If Not _canceled Then
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt",
                                      String.Format("{0:s}:: {1} - Current Method: frmCASSelector.Setup{2}{3}{4}{2}{5}{2}{2}",
                                                    Now,
                                                    Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab,
                                                    ex.Message, Replace(ex.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text)))
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Follows server entry, then protocolCfgSharedServer, then the HTTP protocol container, then
    ''' the RPC virtual directory whose metabase path ends in "w3svc/1/root/rpc". It returns True
    ''' only if bit 0 of msExchRpcHttpFlags is set: flags 3 gives 3 And 1 = 1, so True, while flags
    ''' 2 gives 0, so False. Any missing level returns False.
    ''' </summary>
    Private Shared Function SSLOffloading(CAS As DirectoryEntry) As Boolean
        If CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Dim cfgSharedServerContainer = CAS.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase))
            If cfgSharedServerContainer IsNot Nothing Then
                Dim protocolCfgHTTPContainer = cfgSharedServerContainer.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase))
                If protocolCfgHTTPContainer IsNot Nothing Then
                    Dim sslAttributeEntry = protocolCfgHTTPContainer.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso GetStringProp(__, "msExchMetabasePath", vbCr).ToLower Like "*w3svc/1/root/rpc")
                    If sslAttributeEntry IsNot Nothing Then
                        ' The Integer result of the And is used directly as the If condition, so
                        ' any nonzero value counts as True.
                        If (GetInt32Prop(sslAttributeEntry, "msExchRpcHttpFlags") And 1) Then Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sends a plain http GET to the server's /rpc path. A 403 Forbidden response returns True,
    ''' while success or any other status returns False. Non-web exceptions fall through the empty
    ''' Catch, and the function then returns the default False.
    ''' </summary>
    Private Shared Function SSLRequired(Server As String) As Boolean
        Dim expectedResponse = HttpStatusCode.Forbidden
        Dim rpcURL = New Uri(String.Format("http://{0}/rpc", Server))
        Dim servicePoint = ServicePointManager.FindServicePoint(rpcURL)
        ' A fresh connection group keeps this probe off pooled connections, and the Finally block
        ' closes that group whichever way the request ends.
        Dim connectionGroupName = Guid.NewGuid.ToString

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(rpcURL), HttpWebRequest)
            request.Accept = "*/*"
            request.ConnectionGroupName = connectionGroupName
            Try
                Using response As WebResponse = request.GetResponse
                    'Shouldn't get here if SSL is required
                    Return False
                End Using
            Catch ex As WebException
                Dim httpResponse = TryCast(ex.Response, HttpWebResponse)
                If httpResponse IsNot Nothing AndAlso httpResponse.StatusCode = expectedResponse Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
            End Try
        Finally
            'Cleanup the connection group
            servicePoint.CloseConnectionGroup(connectionGroupName)
        End Try
    End Function
    ''' <summary>
    ''' Results are cached per host in the shared _previousSANs. A cached entry younger than 30
    ''' seconds is returned, and its timestamp is reset, so the window slides. For example, probes
    ''' at t=0 and t=20 both hit, and a probe at t=45 is still only 25 seconds after the refresh and
    ''' hits again.
    ''' </summary>
    Public Shared Function GetSANsFromCert(url As String) As SANinfo
        Dim rpcURL = New Uri(url)
        If _previousSANs.ContainsKey(rpcURL.Host) Then
            Dim previous = _previousSANs(rpcURL.Host)
            If Now.Subtract(previous.LastUpdate).TotalSeconds < 30 Then
                previous.LastUpdate = Now
                _previousSANs(rpcURL.Host) = previous
                Return previous
            End If
        End If

        Dim servicePoint = ServicePointManager.FindServicePoint(rpcURL)

        Dim request As HttpWebRequest = CType(WebRequest.Create(servicePoint.Address), HttpWebRequest)
        ' A new connection group forces a new connection and a full TLS handshake, so
        ' servicePoint.Certificate reflects this server now rather than a pooled connection.
        request.ConnectionGroupName = Guid.NewGuid.ToString
        Try
            Try
                ' The response and any request error are ignored because only the certificate
                ' captured during the handshake is used. If no handshake happened, Certificate is
                ' Nothing and the outer Catch returns a failed SANinfo.
                Using response As WebResponse = request.GetResponse
                End Using
            Catch ex As Exception
            End Try
            'Cleanup the connection group
            servicePoint.CloseConnectionGroup(request.ConnectionGroupName)

            Dim x = New X509Certificate2(servicePoint.Certificate.Handle)
            Dim subjectAltName As X509Extension = x.Extensions("2.5.29.17")
            If subjectAltName Is Nothing Then
                Return New SANinfo()
            End If

            ' The multi-line formatted extension has one name per line. The text after the first
            ' '=' is kept, and a line with no '=' throws into the outer Catch.
            Dim asLines = subjectAltName.Format(True).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim sans As New List(Of String)
            For Each line In asLines
                sans.Add(line.Split("="c)(1).Trim)
            Next
            Dim info As New SANinfo With {
                .LastUpdate = Now,
                .IsSelfSigned = x.Subject.Equals(x.Issuer, StringComparison.OrdinalIgnoreCase),
                .SANs = sans.ToArray,
                .ServerName = rpcURL.Host,
                .Certificate = x
            }
            Try
                ' Verify validates the certificate chain. On failure, a separate chain build
                ' collects each status into ValidationFailText, one "Status: information" line per
                ' problem, and flags an untrusted root.
                info.ValidationPassed = x.Verify
                If Not info.ValidationPassed Then
                    Dim certChain = New X509Chain
                    certChain.Build(x)
                    For Each chainStatus As X509ChainStatus In certChain.ChainStatus
                        If chainStatus.Status = X509ChainStatusFlags.UntrustedRoot Then
                            info.IsUntrustedRoot = True
                        End If
                        info.ValidationFailText &= chainStatus.Status.ToString & ": " & chainStatus.StatusInformation & vbCrLf
                    Next
                End If
                For Each sanName In info.SANs
                    ' Names are lower-cased and compared with Like, so a wildcard SAN such as
                    ' "*.corp.local" matches host "cas1.corp.local".
                    If rpcURL.Host.ToLower Like sanName.ToLower Then
                        info.NameIsOnCert = True
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' An exception here replaces any collected chain text with its message, but the
                ' partly filled info is still cached and returned.
                info.ValidationFailText = ex.Message
            End Try
            _previousSANs(rpcURL.Host) = info
            Return info
        Catch ex As Exception
            ' Logging matches Setup's format, and the caller gets a SANinfo marked as failed with
            ' the exception message. This result is not cached, so the next call probes again.
            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt",
                                  Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetSANsFromCert" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text) & vbCrLf & vbCrLf)
            Return New SANinfo() With {
                .ValidationPassed = False,
                .ValidationFailText = ex.Message
                }
        End Try

    End Function
End Class
