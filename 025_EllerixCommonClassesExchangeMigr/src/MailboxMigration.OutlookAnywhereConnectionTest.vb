' Runs a one-shot MAPI connectivity test against an Exchange mailbox database. It reads the
' database's directory entry to find its owning server and a system mailbox linked to it, builds a
' temporary MAPI profile for that mailbox with Outlook Anywhere settings, then logs on and opens
' the default store. For servers whose version string matches version 15, the profile comes from
' Autodiscover XML and may use MAPI over HTTP, in which case the proxy host is taken from the
' mailbox URL. With a DNS shim, each IPv4 address of the CAS host is pinned in turn to the proxy
' name, and the first address that works is returned through the ByRef parameters. The MAPI
' utilities are initialized before the profile work and uninitialized last, and the profile is
' deleted on exit unless a marker file exists.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Mapi.NET
Imports Ellerix.CommonClasses.Exchange
Imports Ellerix.CommonClasses.Exception

Imports System.DirectoryServices

Partial Public Class MailboxMigration : Implements IDisposable

	''' <summary>
	''' Tests connection to the exchange server and mailbox specified
	''' by the parameters.  Designed to be run as a separate process
	''' using Easy Hook.  It serves as a proof of concept for Outlook
	''' Anywhere connectivity.
	''' </summary>
	''' <param name="homeMdb">HomeMDB Directory Entry</param>
	''' <param name="CASHostname">Name of the proxy server (CAS)</param>
	''' <param name="ExchangeServerHostname">Name of the Exchange server</param>
	''' <param name="OutlookAnywhereProxyServer">Name of that Exchange server in the certificate passed in the ROH_SERVERNAME flag setting</param>
	''' <param name="OutlookAnywherePrincipalName">Name of the server in the certificate</param>
	''' <param name="OutlookAnywhereAuthType">ROH Auth Type (Basic, Kerb)</param>
	''' <param name="UseSSL">If true use use HTTPS</param>
	''' <param name="shim">Shim to replace the DNS resolution for the CAS server
	''' with an ip address to bypass the load balancer</param>
	''' <param name="InlineCreds">Optional credentials to pass in instead of interactive mode.
	''' This is to differentiate across forests when the current context isn't using the
	''' account that the shadow has access to.</param>
	Public Shared Function MapiConnectionTestOutlookAnywhere(homeMdb As DirectoryEntry, _
														   CASHostname As String, _
														   ExchangeServerHostname As String, _
														   OutlookAnywhereProxyServer As String, _
														   OutlookAnywherePrincipalName As String, _
														   OutlookAnywhereAuthType As ROHAuthMode, _
														   UseSSL As Boolean, _
														   shim As DnsShim, _
														   Optional ByRef HijackedIP As IPAddress = Nothing, _
														   Optional InlineCreds As System.Net.NetworkCredential = Nothing, _
														   Optional ByRef HijackedName As String = "") As Boolean
		Const logfilename As String = "MapiConnectionTestOutlookAnywhere.txt"
		' Diagnostics go only to the debug output, and each line is prefixed with the current
		' local time.
		Dim printDebugInfo = Sub(text As String)
								 Dim msg As String = String.Format("{0}: {1}", System.DateTime.Now, text)
								 Debug.WriteLine(msg)
							 End Sub

		Dim logFilePath As String = Path.Combine(Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName), logfilename)
		' Three stamped empty lines separate this run from earlier debug output.
		printDebugInfo("")
		printDebugInfo("")
		printDebugInfo("")

		printDebugInfo(String.Format("homeMDB = {0}", homeMdb.Name))
		Using exConfig = LDAP.Common.GetConfigContainer(homeMdb, "cn=Microsoft Exchange,cn=Services")
			printDebugInfo(String.Format("exConfig = {0}", exConfig.Name))

			' The owning server entry is opened through CloneDirEntry with the DN stored in the
			' database's msExchOwningServer. Its legacyExchangeDN and serialNumber drive the
			' profile setup below.
			Using exOwningServer = LDAP.Common.CloneDirEntry(homeMdb, LDAP.Common.GetStringProp(homeMdb, "msExchOwningServer"), "")
				printDebugInfo(String.Format("exOwningServer = {0}", exOwningServer.Name))

				Dim exOwningServerFQDN = LDAP.Common.GetFQDNFromNetworkAddress(exOwningServer)
				printDebugInfo(String.Format("exOwningServerFQDN = {0}", exOwningServerFQDN))

				Dim exOwningServerLegDN = LDAP.Common.GetStringProp(exOwningServer, "legacyExchangeDN")
				printDebugInfo(String.Format("exOwningServerLegDN = {0}", exOwningServerLegDN))

				' The database objectGuid is turned into a lowercase GUID string so that it can be
				' matched against backlink DNs by the regexes below.
				Dim homeMdbGuid As String = New Guid(LDAP.Common.GetBinaryProp(homeMdb, "objectGuid", True)).ToString().ToLower()
				printDebugInfo(String.Format("homeMdbGuid = {0}", homeMdbGuid))

				Dim sysMbxDN As String = ""
				Dim triedLegacy As Boolean = False
				' triedLegacy limits this loop to a single pass, because the first pass sets it
				' and any second check exits.
				While String.IsNullOrEmpty(sysMbxDN)
					If triedLegacy = True Then Exit While
					triedLegacy = True
					' Takes the first homeMdbBL backlink matching EllerixSystemMailbox, then any
					' characters, then the database GUID, ignoring case.
					sysMbxDN = LDAP.Common.GetFirstMatchFromMultiValueString(homeMdb, "homeMdbBL", String.Format("EllerixSystemMailbox.*{0}", homeMdbGuid), RegexOptions.IgnoreCase)
					If Not String.IsNullOrEmpty(sysMbxDN) Then Exit While
				End While
				' The Ellerix-named system mailbox is preferred. Any backlink containing the
				' database GUID is accepted as a fallback.
				If String.IsNullOrEmpty(sysMbxDN) Then sysMbxDN = LDAP.Common.GetFirstMatchFromMultiValueString(homeMdb, "homeMdbBL", homeMdbGuid, RegexOptions.IgnoreCase)
				' If sysMbxDN is still empty, the whole test is skipped and the function ends
				' without an explicit Return, which yields the Boolean default False.
				printDebugInfo(String.Format("sysMbxDN = {0}", sysMbxDN))
				'If our current account has access to lookup this DiscoveryMailbox, so will the target.
				If Not String.IsNullOrEmpty(sysMbxDN) Then
					Using sysMbx As DirectoryEntry = LDAP.Common.CloneDirEntry(homeMdb, sysMbxDN, "")
						printDebugInfo(String.Format("sysMbx = {0}", sysMbx.Name))

						Dim sysMbxLegDN = LDAP.Common.GetStringProp(sysMbx, "legacyExchangeDN")
						printDebugInfo(String.Format("sysMbxLegDN = {0}", sysMbxLegDN))

						Dim sysMbxMbxGuid As String = New Guid(LDAP.Common.GetBinaryProp(sysMbx, "msExchMailboxGuid", True)).ToString()
						printDebugInfo(String.Format("sysMbxMbxGuid = {0}", sysMbxMbxGuid))

						Dim sysMbxSMTP = LDAP.Common.GetStringProp(sysMbx, "mail")
						printDebugInfo(String.Format("sysMbxSmtp = {0}", sysMbxSMTP))

						Dim rohflags As New Mapi.Net.Profiles.OutlookAnywereSettings()
						' The flags are combined bitwise, so adding SSL further down keeps these
						' three set.
						rohflags.Flags = Flags.PR_ROH_FLAGS.PR_ROH_ENABLE_NEGOTIATE _
							Or Flags.PR_ROH_FLAGS.PR_ROH_SEND_RPC_DIR _
							Or Flags.PR_ROH_FLAGS.PR_ROH_SKIP_DNS_LOOKUP
						rohflags.AuthenticationType = OutlookAnywhereAuthType
						rohflags.ServerName = OutlookAnywhereProxyServer
						If Not String.IsNullOrEmpty(OutlookAnywherePrincipalName) Then
							rohflags.UseCertificatePrincipalName = True
							' Ensures the principal name carries exactly one msstd: prefix,
							' compared without regard to case. For example, "server1" becomes
							' "msstd:server1", while "MSSTD:server1" is left as it is.
							If Not (OutlookAnywherePrincipalName.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase)) Then OutlookAnywherePrincipalName = String.Format("msstd:{0}", OutlookAnywherePrincipalName)
							rohflags.CertificatePrincipalName = OutlookAnywherePrincipalName
						Else
							rohflags.UseCertificatePrincipalName = False
						End If
						If (UseSSL) Then
							rohflags.Flags = rohflags.Flags Or Flags.PR_ROH_FLAGS.PR_ROH_USE_SSL
						End If

						Dim pid = Process.GetCurrentProcess().Id
						printDebugInfo(String.Format("PID = {0}", pid))

						' This is paired with Uninitialize in the outer Finally, so every later
						' exit path runs it, including Returns and rethrown exceptions.
						Utils.Utils.Initialize(True)
						Try
							' The PID and hex ticks keep concurrent or repeated runs from sharing a
							' profile name, for example "EllerixTestProfile-4120-" followed by the
							' ticks.
							Dim profName As String = String.Format("EllerixTestProfile-{0}-{1:X}", pid, DateTime.Now.Ticks)
							printDebugInfo(String.Format("profName = {0}", profName))

							' A leftover profile with the same name, matched ignoring case, is
							' removed first so that CreateProfile starts fresh.
							If Profiles.Profiles.ProfileNames.Contains(profName, StringComparer.OrdinalIgnoreCase) Then Profiles.Profiles.DeleteProfile(profName)
							Dim prof As Profiles.Profile = Profiles.Profiles.CreateProfile(profName)
							Try
								' If CreateProfile returns Nothing, only a debug line is written
								' and the function returns the default False.
								If prof IsNot Nothing Then
									Dim profAddMbxSuccess As Boolean

									' The serialNumber text selects the profile path by substring.
									' A value containing "ersion 15" goes through Autodiscover,
									' while the other listed versions call AddExchangeMailbox
									' directly. A value matching none adds no mailbox, but the
									' logon attempts below still run.
									Dim VersionStringProp = LDAP.Common.GetStringProp(exOwningServer, "serialNumber")
									printDebugInfo(String.Format("versionString = {0}", VersionStringProp))

									If VersionStringProp.Contains("ersion 6") Then
										'Exchange 2000/2003
										profAddMbxSuccess = prof.AddExchangeMailbox(ExchangeServerHostname, exOwningServerLegDN, sysMbxLegDN, rohflags) IsNot Nothing
									ElseIf VersionStringProp.Contains("ersion 8") Then
										'Exchange 2007
										profAddMbxSuccess = prof.AddExchangeMailbox(ExchangeServerHostname, exOwningServerLegDN, sysMbxLegDN, rohflags) IsNot Nothing
									ElseIf VersionStringProp.Contains("ersion 14") Then
										'Exchange 2010
										profAddMbxSuccess = prof.AddExchangeMailbox(ExchangeServerHostname, exOwningServerLegDN, sysMbxLegDN, rohflags) IsNot Nothing
									ElseIf VersionStringProp.Contains("ersion 15") Then
										'Exchange 2013+
										Dim strAutoDiscoverXml As String = LDAP.Utilities.GetSystemMailboxAutoDisoverXml(sysMbx, CASHostname, InlineCreds)
										' Autodiscover failures come back as text starting with
										' AUTODISCOVER ERROR rather than as an exception. The
										' Finally blocks still delete the profile and uninitialize
										' MAPI.
										If strAutoDiscoverXml.StartsWith("AUTODISCOVER ERROR", StringComparison.OrdinalIgnoreCase) Then
											printDebugInfo(String.Format("AutoDiscover Failure: {0}", strAutoDiscoverXml))
											Return False
										End If

										' The XML is parsed against the system mailbox's mail
										' address.
										Dim adi As AutoDiscoverUtils.AutoDiscoverInfo = AutoDiscoverUtils.AutoDiscoverInfo.FromXML(strAutoDiscoverXml, LDAP.Common.GetStringProp(sysMbx, "mail"), Nothing)
										' MAPI over HTTP is used only when both the Autodiscover
										' response and the local client support it. Otherwise the
										' RPC over HTTP profile is built from the legacy DNs.
										If adi.IsMapiHttp AndAlso Mapi.Net.AutoDiscoverUtils.OutlookSupportsMapiHttp Then
											' The XML is logged with each of its lines
											' tab-indented under the label.
											printDebugInfo(String.Format("adxml = {0}{1}{2}", System.Environment.NewLine, vbTab, strAutoDiscoverXml.Replace(Environment.NewLine, Environment.NewLine + vbTab)))
											profAddMbxSuccess = prof.AddExchangeMailboxFromADXInfo(adi, CASHostname, sysMbxSMTP, True, "", rohflags, "", Nothing, InlineCreds)
											printDebugInfo(String.Format("profAddMbxSuccess = {0}", profAddMbxSuccess))

											printDebugInfo("ExchangeSupportsMapiHttp = True")
											printDebugInfo("OutlookSupportsMapiHttp = True")

											' Only the first mapiHTTP entry is read. Its internal
											' mailbox URL is preferred, and the external one is
											' used when the internal one is empty.
											Dim storeUrl As String = adi.mapiHTTP(0).MapiHttpInternalMailboxUrl.ToString()
											printDebugInfo(String.Format("InternalMailStoreMapiHttpUrl = {0}", storeUrl))

											If String.IsNullOrEmpty(storeUrl) Then
												storeUrl = adi.mapiHTTP(0).MapiHttpExternalMailboxUrl.ToString()
												printDebugInfo(String.Format("ExternalMailStoreMapiHttpUrl = {0}", storeUrl))
											End If
											Dim match As String = Text.RegularExpressions.Regex.Match(storeUrl, "(?<=//)[^/:]+").Value
											OutlookAnywhereProxyServer = match
											printDebugInfo(String.Format("OutlookAnyhwereProxyServer = {0}", OutlookAnywhereProxyServer))
										Else
											printDebugInfo("Creating OutlookAnywhere Profile...")
											profAddMbxSuccess = prof.AddExchangeMailbox(ExchangeServerHostname, exOwningServerLegDN, sysMbxLegDN, rohflags) IsNot Nothing
										End If
									End If

									Dim shimTestMarkerPath As String = String.Format("{0}.proftest.stop", Process.GetCurrentProcess().MainModule.FileName)
									If File.Exists(shimTestMarkerPath) Then
									End If

									' Without a shim, a single logon is made using normal name
									' resolution.
									If shim IsNot Nothing Then
										shim.Replacements.Clear()

										Dim hostIPArray = System.Net.Dns.GetHostAddresses(CASHostname)
										If hostIPArray IsNot Nothing AndAlso hostIPArray.Length > 0 Then
											printDebugInfo(String.Format("IP Addresses for {0} = {1}", CASHostname, String.Join("; ", hostIPArray.Select(Function(__) __.ToString()).ToArray())))
											' Only IPv4 addresses are tried, in the order DNS
											' returned them. The first one for which both the
											' logon and the store open succeed ends the function
											' with True.
											For Each hostIP In hostIPArray.Where(Function(__) __.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
												shim.Replacements.Clear()
												' Clearing the replacements first means each attempt
												' maps only the proxy host name to the current
												' address, so an earlier mapping cannot carry over.
												shim.Replacements(OutlookAnywhereProxyServer) = hostIP
												' The shim is active only while a logon attempt is
												' in flight, and it is suspended again before the
												' next address.
												shim.Suspended = False
												printDebugInfo(String.Format("Testing Mapi Connect to {0}", hostIP))
												Try
													Using sess As Mapi.NET.Session = prof.CreateSession
														sess.LogonCredentials = InlineCreds
														' MAPI_EXPLICIT_PROFILE and MAPI_NEW_SESSION make
														' this logon use the session created from the test
														' profile rather than a shared one.
														Dim hRes = sess.Logon(Flags.MapiLogonFlags.MAPI_EXPLICIT_PROFILE Or
																			  Flags.MapiLogonFlags.MAPI_EXTENDED Or
																			  Flags.MapiLogonFlags.MAPI_NEW_SESSION Or
																			  Flags.MapiLogonFlags.MAPI_NO_MAIL Or
																			  Flags.MapiLogonFlags.MAPI_ALLOW_OTHERS)
														' A failed logon only logs the MAPI last error, and
														' the loop then moves on to the next address.
														If hRes.Success Then
															printDebugInfo("----Connection successful")

															Try
																' A successful logon alone is not accepted: the
																' default store must also open and return its
																' display name.
																Using store As Store = sess.OpenDefaultStore()
																	Dim name As String = store.DisplayName
																End Using
																' The working address and proxy name are handed back
																' through the ByRef parameters before returning.
																HijackedIP = hostIP
																HijackedName = OutlookAnywhereProxyServer
																Return True
															Catch ex As System.Exception
																printDebugInfo(String.Format("----Failed when validating store open on connection.{0}", ex))
																' A store-open failure returns False at once, so the
																' remaining addresses are not tried.
																Return False
															Finally
																' Logoff runs before Using disposes the session, on
																' both the success path and the failure path.
																sess.Logoff()
															End Try
														Else
															printDebugInfo(String.Format("Failed to make mapi connection: {0}", hRes.Exception(AddressOf sess.IMapiSession.GETLASTERROR, "")))
														End If
													End Using
												Catch ex As System.Exception
													Throw
												End Try
												shim.Suspended = True
											Next

										Else
											' When no addresses resolve, no logon is attempted and
											' the function ends with the default False.
											printDebugInfo(String.Format("No IP addresses were resolved for {0}", CASHostname))
										End If
									Else
										Try
											' Performs the same logon and store-open check as the
											' shim loop, but only once and without setting the
											' ByRef outputs.
											Using sess As Mapi.NET.Session = prof.CreateSession
												sess.LogonCredentials = InlineCreds
												Dim hRes = sess.Logon(Flags.MapiLogonFlags.MAPI_EXPLICIT_PROFILE Or
																	  Flags.MapiLogonFlags.MAPI_EXTENDED Or
																	  Flags.MapiLogonFlags.MAPI_NEW_SESSION Or
																	  Flags.MapiLogonFlags.MAPI_NO_MAIL Or
																	  Flags.MapiLogonFlags.MAPI_ALLOW_OTHERS)
												If hRes.Success Then
													printDebugInfo("----Connection successful")

													Try
														Using store As Store = sess.OpenDefaultStore()
															Dim name As String = store.DisplayName
														End Using

														Return True
													Catch ex As System.Exception
														printDebugInfo(String.Format("----Failed when validating store open on connection.{0}", ex))
														Return False
													Finally
														sess.Logoff()
													End Try
												Else
													' A logon failure here falls through to the end of
													' the function, which returns the default False.
													printDebugInfo(String.Format("Failed to make mapi connection: {0}", hRes.Exception(AddressOf sess.IMapiSession.GETLASTERROR, "")))
												End If
											End Using
										Catch ex As System.Exception
											Throw
										End Try
									End If

								Else
									printDebugInfo("Profile.Create failed!")
								End If

							Finally
								' The profile is kept for inspection when KeepTestProfile.log
								' exists. The file name is appended directly to BaseDirectory.
								If Not File.Exists(String.Format("{0}KeepTestProfile.log", AppDomain.CurrentDomain.BaseDirectory)) Then _
												Profiles.Profiles.DeleteProfile(profName)
							End Try

						Finally
							' Runs after the profile cleanup above, so the profile is deleted
							' while the MAPI utilities are still initialized.
							Utils.Utils.Uninitialize()
						End Try
					End Using

				End If
			End Using
		End Using
	End Function

End Class
