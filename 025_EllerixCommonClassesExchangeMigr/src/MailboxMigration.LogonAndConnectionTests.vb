' Connects and checks MAPI sessions for a mailbox migration. Logon creates the source and target
' sessions and logs each on, in sequence, while holding a mutex named after that profile, then
' stores the final result in loggedOn. MailboxMatchesIPMEntryID opens a mailbox store through
' targetSession and compares its IPM subtree EntryID with a given value. The three shared
' connection tests each initialize Mapi.NET, build a temporary profile with a unique name, log on
' with no dialogs, and open the default store as the probe. Each then removes the profile, unless
' KeepTestProfile.log exists in the application base directory, and uninitializes Mapi.NET.
Imports System.Text
Imports System.DirectoryServices
Imports System.IO
Imports System.Net

Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.LDAP
Imports Mapi.NET
Imports Mapi.NET.Flags
Imports Mapi.NET.Profiles.Profiles
Imports Mapi.NET.AutoDiscoverUtils

Partial Public Class MailboxMigration
    Implements IDisposable


    ''' <summary>
    ''' Runs four steps in order: create the source session, create the target session, log on to
    ''' the source, then log on to the target. Each step holds a EllerixMutex named after its
    ''' profile, so sourceProfile and targetProfile must be set first. A cancel before any of the
    ''' steps returns a failed result naming that step. Any exception is appended to
    ''' UnhandledExceptions.txt and rethrown.
    ''' </summary>
    Public Function Logon(Optional ByVal sourceCreds As NetworkCredential = Nothing, Optional ByVal targetCreds As NetworkCredential = Nothing) As OperationResult
        ' Every step overwrites this one result. Its final value is both returned and copied into
        ' loggedOn, and each If tests it directly as a condition.
        Dim globalResult As OperationResult = Nothing

        Try
            ' Disposing the mutex ends the Using block, so it is disposed even when CreateSession
            ' throws and the Catch below logs and rethrows.
            Using sourceMutex As New EllerixMutex(sourceProfile.Name)
                If Not CancelOperations Then
                    ' RaiseErrorEvent gets the result whether or not it succeeded. Only a
                    ' successful result also raises the SourceSessionCreated status event.
                    globalResult = CreateSession(sourceProfile, sourceSession)
                    RaiseErrorEvent(globalResult)
                    If globalResult Then
                        DoStatusEvent(EventTypes.SourceSessionCreated, String.Format("{0}: {1}", EventTypes.SourceSessionCreated, globalResult.ResultMessage), CancelOperations)
                    End If

                Else
                    Return New OperationResult(False, "Logon@CreateSourceSession", "Migration was canceled.", Nothing)

                End If
            End Using

        Catch ex As Exception
            ' Each entry is the sortable timestamp, the process name, a step tag naming the failed
            ' stage, then a newline, a tab and the full exception text. The bare Throw then passes
            ' the original exception on to the caller.
            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.Logon@CreateSourceSession{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.ToString, vbNewLine, vbNewLine, vbNewLine))
            Throw
        End Try


        ' This step is not gated on the source session result. A failed source session still leads
        ' here, and globalResult is replaced by the target session result.
        Try
            Using targetMutex As New EllerixMutex(targetProfile.Name)
                If Not CancelOperations Then
                    ' Same pattern as the source step, applied to targetProfile and targetSession,
                    ' under a mutex named after the target profile.
                    globalResult = CreateSession(targetProfile, targetSession)
                    RaiseErrorEvent(globalResult)
                    If globalResult Then
                        DoStatusEvent(EventTypes.TargetSessionCreated, String.Format("{0}: {1}", EventTypes.TargetSessionCreated, globalResult.ResultMessage), CancelOperations)
                    End If

                Else
                    Return New OperationResult(False, "Logon@CreateTargetSession", "Migration was canceled.", Nothing)

                End If
            End Using

        Catch ex As Exception
            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.Logon@CreateTargetSession{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.ToString, vbNewLine, vbNewLine, vbNewLine))
            Throw
        End Try


        ' Runs even when creating the target session failed. The source logon result replaces
        ' globalResult, so a session-creation failure is not what gets returned.
        Try
            Using sourceMutex As New EllerixMutex(sourceProfile.Name)
                If Not CancelOperations Then
                    globalResult = SessionLogon(sourceSession, False, sourceCreds)
                    RaiseErrorEvent(globalResult)

                Else
                    Return New OperationResult(False, "Logon@LogonSourceProfile", "Migration was canceled.", Nothing)

                End If
                ' Reached only after the logon call, since the cancel branch has already returned.
                ' The tag tells callers which stage the returned result came from.
                globalResult.Tag = "SourceLogon"
                If globalResult Then
                    DoStatusEvent(EventTypes.SourceExchangeLoggedOn, String.Format("{0}: {1}", EventTypes.SourceExchangeLoggedOn, globalResult.ResultMessage), CancelOperations)
                End If

            End Using

        Catch ex As Exception
            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.Logon@LogonSourceProfile{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.ToString, vbNewLine, vbNewLine, vbNewLine))
            Throw

        End Try

        Try
            ' The target logon is tried only when the source logon succeeded. Otherwise the failed
            ' source logon result, tagged "SourceLogon", is what gets returned.
            If globalResult Then
                Using targetMutex As New EllerixMutex(targetProfile.Name)
                    If Not CancelOperations Then
                        globalResult = SessionLogon(targetSession, False, targetCreds)
                        RaiseErrorEvent(globalResult)
                    Else
                        Return New OperationResult(False, "Logon@LogonTargetProfile", "Migration was canceled.", Nothing)
                    End If
                    ' Tagging after the call means a failed target logon comes back marked
                    ' "TargetLogon". Callers can tell it apart from a failed source logon.
                    globalResult.Tag = "TargetLogon"
                    If globalResult Then
                        DoStatusEvent(EventTypes.TargetExchangeLoggedOn, String.Format("{0}: {1}", EventTypes.TargetExchangeLoggedOn, globalResult.ResultMessage), CancelOperations)
                    End If
                End Using
            End If
        Catch ex As Exception
            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.Logon@LogonTargetProfile{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.ToString, vbNewLine, vbNewLine, vbNewLine))
            Throw

        End Try


        ' True only when the source logon and then the target logon both succeeded. A failed
        ' source logon skips the target step and leaves False.
        Me.loggedOn = globalResult.Success

        Return globalResult

    End Function


    ''' <summary>
    ''' Opens the mailbox store through targetSession and compares the EntryID of its IPM subtree
    ''' folder with IPMEntryIDToCheck. Returns False when the conversion or the comparison throws,
    ''' because the empty Catch lets control fall to the end of the function.
    ''' </summary>
    Public Function MailboxMatchesIPMEntryID(ByVal mbx As Mailbox, ByVal ExchangeServer As String, ByVal ExchangeServerDN As String, ByVal SysMbxDN As String, ByVal IPMEntryIDToCheck As String, ByVal UseSourceROHSettings As Boolean, ByVal UseTargetROHSettings As Boolean) As Boolean
        ' Expected to be filled by GetMailboxStore. The Using below disposes whatever store object
        ' that call leaves in this variable.
        Dim mbxStore As Store
        ' The three nested handlers wrap failures in layers. A failure opening the IPM subtree
        ' comes out as "CreateSession:…", whose inner exception is "OpenStore:…", whose inner
        ' exception is "GetRootFolder:…", and then the original exception.
        Try
            Try

                GetMailboxStore(targetSession, mbx, mbxStore, True)
                Using mbxStore
                    Try
                        ' Disposed when the comparison returns, before the store itself is
                        ' disposed by the outer Using.
                        Using mbxIPMSubTree = mbxStore.GetIPMSubtreeFolder(0)
                            Try
                                ' The string is turned into a Mapi.NET.EntryID with CType before
                                ' the equality check. Any exception here is swallowed, so a bad
                                ' EntryID string yields False rather than an error.
                                Return mbxIPMSubTree.EntryID = CType(IPMEntryIDToCheck, Mapi.NET.EntryID)
                            Catch ex As Exception
                                'If we fail to get an EntryID, then we definitely cannot use it for the merge
                            End Try
                        End Using

                    Catch ex As Exception
                        Throw New Exception("GetRootFolder: Could not open the root folder of the store", ex)

                    End Try
                End Using
            Catch ex As Exception
                Throw New Exception("OpenStore: Could not open the mailbox store", ex)

            End Try
        Catch ex As Exception
            Throw New Exception("CreateSession: Failed to create a MAPI session for the mailbox", ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the system mailbox logon succeeds and the default store opens. A
    ''' failed logon, a failed store open, a missing system mailbox, or a serial number matching no
    ''' branch all yield False. Known newer versions throw NotSupportedException.
    ''' </summary>
    Public Shared Function MapiConnectionTest2007AndEarlier(ByVal homeMdb As DirectoryEntry, Optional ByVal InlineCreds As NetworkCredential = Nothing) As Boolean

        ' ConnectionTestLog is shared and cleared on every call, so after a call it holds only
        ' that call's trace.
        ConnectionTestLog.Length = 0
        Dim logConnectionDetails As Boolean = False
        ' Detailed tracing is turned on only by the presence of LogConnectionDetails.tag.
        ' BaseDirectory normally ends with a path separator, which is why no backslash is inserted
        ' here.
        If File.Exists(String.Format("{0}LogConnectionDetails.tag", AppDomain.CurrentDomain.BaseDirectory)) Then
            logConnectionDetails = True
        End If

        If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Testing connection for homeMDB: {0}", homeMdb.Properties("distinguishedName").Value))

        '''Get the exchange server of the database from the user object in LDAP directly
        If logConnectionDetails Then ConnectionTestLog.AppendLine("Getting connection to Configuration partition from LDAP...")
        Using configContainer = Common.GetConfigContainer(homeMdb, "cn=Microsoft Exchange,cn=Services")
            If logConnectionDetails Then ConnectionTestLog.AppendLine("Configuration connected...getting owning server from database")
            ' Binds to the server object named by the database's msExchOwningServer value. The
            ' FQDN, the legacyExchangeDN and the serialNumber below are all read from this entry.
            Using exServerContainer = Common.CloneDirEntry(homeMdb, Common.GetStringProp(homeMdb, "msExchOwningServer", vbCr), "")
                Dim dbGuid As String
                If logConnectionDetails Then ConnectionTestLog.AppendLine("Owning server retrieved...getting FQDN of server...")
                Dim exServerFqdn As String = Common.GetFQDNFromNetworkAddress(exServerContainer)
                If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("FQDN = {0}...getting legacyExchangeDN of server...", exServerFqdn))
                Dim ExServerDN As String = Common.GetStringProp(exServerContainer, "legacyExchangeDN", vbCr)
                If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("legacyExchangeDN of server is: {0}...getting database GUID...", ExServerDN))
                ' The objectGuid bytes become the standard hyphenated GUID text. The system
                ' mailbox is recognized by a back-link DN ending in this text, compared with
                ' OrdinalIgnoreCase.
                dbGuid = New Guid(Common.GetBinaryProp(homeMdb, "objectGuid", True)).ToString()
                If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Database GUID={0}...looking for SystemMailbox...", dbGuid))
                Dim sysMbx As String = ""
                ' Back-links are read with ranged retrieval in pages of 100: the first request is
                ' range=0-99, then 100-199, and so on.
                Dim rangeIndex As Integer = 100
                Dim homeMdbBL As String()
                Do
                    homeMdbBL = Common.GetStringArray(homeMdb, String.Format("homeMdbBL;range={0}-{1}", rangeIndex - 100, rangeIndex - 1))
                    sysMbx = (From mbx As String In homeMdbBL Where mbx.EndsWith(dbGuid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                    ' Paging stops on a match or on a short page. For example, 250 back-links and
                    ' no match read 0-99 (100 entries), 100-199 (100 entries), then 200-299 (50
                    ' entries), and the short page ends the loop.
                    If String.IsNullOrEmpty(sysMbx) AndAlso homeMdbBL.Length = 100 Then
                        rangeIndex += 100
                    Else
                        Exit Do

                    End If

                Loop

                ' sysMbx is Nothing when FirstOrDefault found no match, and IsNullOrEmpty treats
                ' that as not found. That case goes to the Else branch, which logs it and returns
                ' False.
                If Not String.IsNullOrEmpty(sysMbx) Then
                    If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("SystemMailbox DN found: {0}...connecting to the object...", sysMbx))
                    Using sysMbxEntry = Common.CloneDirEntry(homeMdb, sysMbx, "")
                        If logConnectionDetails Then ConnectionTestLog.AppendLine("Retrieved the SystemMailbox object from LDAP...getting legacyExchangeDN...")
                        Dim legDn As String = Common.GetStringProp(sysMbxEntry, "legacyExchangeDN", vbCr)
                        If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("LegacyExchangeDN of SystemMailbox is : {0}...building mapi profile...", legDn))
                        Dim pid As Integer = Process.GetCurrentProcess.Id
                        ' Paired with Uninitialize in the outer Finally, so every path past this
                        ' point uninitializes Mapi.NET.
                        Mapi.NET.Utils.Utils.Initialize(True, False)
                        ' The process ID plus the tick count in hex keeps names distinct across
                        ' processes and calls. For example, PID 4120 with ticks 0x1A2B gives
                        ' "EllerixTestProfile-4120-1A2B". Any same-named leftover is deleted
                        ' before creation.
                        Dim profName As String = String.Format("EllerixTestProfile-{0}-{1:X}", pid, Date.Now.Ticks)
                        Try

                            ' Clears any same-named profile before CreateProfile, so creation does
                            ' not collide with a leftover.
                            If ProfileNames.Contains(profName, StringComparer.OrdinalIgnoreCase) Then DeleteProfile(profName)
                            Dim prof As Profiles.Profile = Profiles.Profiles.CreateProfile(profName)

                            ' The inner Finally deletes by prof.Name. If prof is Nothing, that
                            ' access throws inside the empty Catch, and the outer Finally still
                            ' deletes by profName when ProfileNames lists it.
                            Try
                                If prof IsNot Nothing Then
                                    If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Profile created with name '{0}...checking exchange server version...", prof.Name))

                                    ' The version is judged from substrings of the server's
                                    ' serialNumber. Leaving off the first letter lets "Version 6"
                                    ' and "version 6" both match.
                                    Dim exVersion As String = Common.GetStringProp(exServerContainer, "serialNumber", vbCr)
                                    '''Check the serial number of the exchange server for version
                                    If exVersion.Contains("ersion 6") OrElse exVersion.Contains("ersion 8") Then
                                        If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Exchange version is {0}...adding SystemMailbox to profile and attempting logon...", exVersion))
                                        ' Adds the system mailbox to the test profile, using the
                                        ' owning server's FQDN and legacyExchangeDN and the
                                        ' mailbox's own legacyExchangeDN.
                                        prof.AddExchangeMailbox(exServerFqdn, ExServerDN, legDn, Nothing, True, Nothing, True, False, True, "", "")
                                        Try
                                            '''The profile is set, so create a session and attempt logon
                                            Using testses = prof.CreateSession()
                                                ' InlineCreds may be Nothing, in which case no
                                                ' explicit credentials are set on the session.
                                                testses.LogonCredentials = InlineCreds
                                                ' The flags ask for a new session with no dialogs,
                                                ' so a failed logon comes back as a result instead
                                                ' of prompting.
                                                Dim logonResult = testses.Logon(MapiLogonFlags.DoNotNotify Or MapiLogonFlags.MultiValue Or MapiLogonFlags.DoNotShowDialog Or MapiLogonFlags.NewSession Or MapiLogonFlags.NoMail)
                                                If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Logon result is:{0}", logonResult.MapiError))
                                                If logonResult.Success Then
                                                    '''logon was successful, perform a small set of tests to ensure the logon was adequate and then return success
                                                    Try
                                                        If logConnectionDetails Then ConnectionTestLog.AppendLine("Logon Successful, attempting to open the default folders for the mailbox...")
                                                        ' Opening and at once disposing the default store is
                                                        ' the whole adequacy test. Success depends only on
                                                        ' the open not throwing.
                                                        Using teststore = testses.OpenDefaultStore(OpenMsgStoreFlags.Public Or OpenMsgStoreFlags.NoAdminAttachments Or OpenMsgStoreFlags.NoCatchup)
                                                        End Using
                                                        If logConnectionDetails Then ConnectionTestLog.AppendLine("Tests completed successfully")
                                                        Return True
                                                    Catch ex As Exception
                                                        If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Tests failed: {0}", ex))
                                                        Return False
                                                    Finally
                                                        ' Runs after the Return value is fixed, so the
                                                        ' session is logged off whether the test passed or
                                                        ' failed.
                                                        testses.Logoff(0)
                                                    End Try
                                                Else
                                                    ' A failed logon is only logged. Control leaves the
                                                    ' Using and reaches the end of the function, which
                                                    ' returns False.
                                                    If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("Logon failed: {0}", logonResult.Exception(AddressOf testses.IMapiSession.GETLASTERROR, "")))

                                                End If
                                            End Using
                                        Catch ex As Exception
                                            If logConnectionDetails Then ConnectionTestLog.AppendLine(String.Format("An error occurred during the mapi logon process: {0}", ex))
                                            ' Throw ex passes the same exception object on, with
                                            ' its stack trace now starting here. The Finally
                                            ' blocks still delete the profile and uninitialize
                                            ' Mapi.NET.
                                            Throw ex
                                        End Try
                                    ElseIf exVersion.Contains("ersion 14") Then
                                        ' Thrown inside the inner Try, so profile cleanup and
                                        ' Uninitialize both run before the exception reaches the
                                        ' caller.
                                        Throw New NotSupportedException("This method cannot be used to test Exchange 2010 connections.  Use the MapiConnectionTest2010 method")
                                    ElseIf exVersion.Contains("ersion 15.0") Then
                                        Throw New NotSupportedException("This method cannot be used to test Exchange 2013 connections.  Use the MapiConnectionTestOutlookAnywhere method")
                                    ElseIf exVersion.Contains("ersion 15.1") Then
                                        Throw New NotSupportedException("This method cannot be used to test Exchange 2016 connections.  Use the MapiConnectionTestOutlookAnywhere method")
                                    ElseIf exVersion.Contains("ersion 15.2") Then
                                        Throw New NotSupportedException("This method cannot be used to test Exchange 2019 connections.  Use the MapiConnectionTestOutlookAnywhere method")
                                    End If
                                End If
                            Finally
                                Try
                                    ' KeepTestProfile.log lets the test profile be kept for
                                    ' inspection. Failures in the delete are swallowed so they
                                    ' cannot hide the method's result or exception.
                                    If Not File.Exists(String.Format("{0}KeepTestProfile.log", AppDomain.CurrentDomain.BaseDirectory)) Then DeleteProfile(prof.Name)
                                Catch ex1 As Exception

                                End Try
                            End Try

                        Finally
                            ' A second cleanup pass that runs whether or not CreateProfile
                            ' succeeded. It deletes only when ProfileNames still lists the name.
                            If Not File.Exists(String.Format("{0}KeepTestProfile.log", AppDomain.CurrentDomain.BaseDirectory)) AndAlso ProfileNames.Contains(profName, StringComparer.OrdinalIgnoreCase) Then DeleteProfile(profName)
                            Mapi.NET.Utils.Utils.Uninitialize(False)

                        End Try

                    End Using

                Else


                    ' Logged to UnhandledExceptions.txt rather than ConnectionTestLog, so it is
                    ' written even when detailed logging is off. The method then returns False.
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MapiConnectionTest2007AndEarlier{2}{3}The SystemMailbox entry was not found in the HomeMDBBL attribute of the database.{4}{5}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, vbNewLine, vbNewLine))

                End If

            End Using

        End Using

    End Function

    ''' <summary>
    ''' Tests a logon through CASHostname for a database on an owning server whose serial number
    ''' matches "ersion 14". Returns False, without any log, when no system mailbox is found, the
    ''' logon fails or the store open fails.
    ''' </summary>
    Public Shared Function MapiConnectionTest2010(ByVal homeMdb As DirectoryEntry, ByVal CASHostname As String, Optional ByVal InlineCreds As NetworkCredential = Nothing) As Boolean

        '''Get the exchange server of the database from the user object in LDAP directly
        Using configContainer = Common.GetConfigContainer(homeMdb, "cn=Microsoft Exchange,cn=Services")
            Using exServerContainer = Common.CloneDirEntry(homeMdb, Common.GetStringProp(homeMdb, "msExchOwningServer", vbCr), "")
                Common.GetFQDNFromNetworkAddress(exServerContainer)
                Dim ExServerDN As String = Common.GetStringProp(exServerContainer, "legacyExchangeDN", vbCr)
                ' Keeps everything up to the last '=' in the server's legacyExchangeDN and puts
                ' CASHostname after it. For example, ".../cn=Servers/cn=MBX01" with "CAS01"
                ' becomes ".../cn=Servers/cn=CAS01". A DN with no '=' makes Substring throw.
                Dim ExchangeServerDN As String = String.Format("{0}={1}", ExServerDN.Substring(0, ExServerDN.LastIndexOf("="c)), CASHostname)
                Dim dbGuid As String = New Guid(Common.GetBinaryProp(homeMdb, "objectGuid", True)).ToString()
                Dim rangeIndex As Integer = 100
                Dim sysMbxSuffix As String = "EllerixSystemMailbox"
                Dim homeMdbBL As String()
                Dim sysMbx As String
                ' Two passes over homeMdbBL in pages of 100. The first pass looks for a DN ending
                ' in "EllerixSystemMailbox". If none is found, the search restarts at the first
                ' page and looks for a DN ending in the database GUID. The loop ends on a match,
                ' or on a short page during the second pass.
                Do
                    homeMdbBL = Common.GetStringArray(homeMdb, String.Format("homeMdbBL;range={0}-{1}", rangeIndex - 100, rangeIndex - 1))
                    sysMbx = (From mbx As String In homeMdbBL Where mbx.EndsWith(sysMbxSuffix, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                    If String.IsNullOrEmpty(sysMbx) AndAlso homeMdbBL.Length = 100 Then
                        rangeIndex += 100
                    ElseIf String.IsNullOrEmpty(sysMbx) AndAlso sysMbxSuffix = "EllerixSystemMailbox" Then
                        rangeIndex = 100
                        sysMbxSuffix = dbGuid.ToString
                    Else
                        Exit Do

                    End If

                Loop

                If Not String.IsNullOrEmpty(sysMbx) Then
                    Using sysMbxEntry = Common.CloneDirEntry(homeMdb, sysMbx, "")
                        Dim legDn As String = Common.GetStringProp(sysMbxEntry, "legacyExchangeDN", vbCr)
                        ' The mailbox's mail attribute is passed as the last AddExchangeMailbox
                        ' argument, where the 2007 test passes an empty string.
                        Dim mail As String = Common.GetStringProp(sysMbxEntry, "mail", vbCr)
                        Dim pid As Integer = Process.GetCurrentProcess.Id
                        Mapi.NET.Utils.Utils.Initialize(True, False)
                        Dim profName As String = String.Format("EllerixTestProfile-{0}-{1:X}", pid, Date.Now.Ticks)
                        Try

                            ' Same leftover-profile guard as the 2007 test. The Finally below
                            ' deletes by profName without checking ProfileNames.
                            If ProfileNames.Contains(profName, StringComparer.OrdinalIgnoreCase) Then DeleteProfile(profName)
                            Dim prof As Profiles.Profile = Profiles.Profiles.CreateProfile(profName)

                            ' A profile that could not be created skips every branch, and the
                            ' method returns False.
                            If prof IsNot Nothing Then
                                Dim exVersion As String = Common.GetStringProp(exServerContainer, "serialNumber", vbCr)
                                If exVersion.Contains("ersion 6") OrElse exVersion.Contains("ersion 8") Then
                                    Throw New NotSupportedException("This version of the method is not for Exchange 2007 or earlier.  Use the MapiConnectionTest2007AndEarlier method.")

                                ElseIf exVersion.Contains("ersion 14") Then
                                    'New Exchange 2010 version
                                    prof.AddExchangeMailbox(CASHostname, ExchangeServerDN, legDn, Nothing, True, Nothing, True, False, True, "", mail)
                                    Try
                                        '''The profile is set, so create a session and attempt logon
                                        Dim testResult As Boolean = False
                                        Using testses = prof.CreateSession()
                                            ' Any exception during logon or the store test is
                                            ' swallowed here. It logs off only if the session
                                            ' reports LoggedOn, and testResult stays False.
                                            Try
                                                testses.LogonCredentials = InlineCreds
                                                Dim logonresult = testses.Logon(MapiLogonFlags.DoNotNotify Or MapiLogonFlags.MultiValue Or MapiLogonFlags.DoNotShowDialog Or MapiLogonFlags.NewSession Or MapiLogonFlags.NoMail)
                                                If logonresult.Success Then
                                                    '''logon was successful, perform a small set of tests to ensure the logon was adequate and then return success
                                                    Try
                                                        Using teststore = testses.OpenDefaultStore(OpenMsgStoreFlags.Public Or OpenMsgStoreFlags.NoAdminAttachments Or OpenMsgStoreFlags.NoCatchup)

                                                        End Using
                                                        testResult = True

                                                    Catch ex As Exception
                                                        testResult = False
                                                    Finally
                                                        testses.Logoff(0)

                                                    End Try

                                                End If

                                            Catch ex As Exception
                                                If testses.LoggedOn Then testses.Logoff(0)

                                            End Try

                                        End Using
                                        ' Returned after the Using has disposed the test session,
                                        ' so the session is logged off and disposed before the
                                        ' result leaves.
                                        Return testResult

                                    Catch ex As Exception
                                        Throw ex

                                    End Try

                                ElseIf exVersion.Contains("ersion 15.0") Then
                                    Throw New NotSupportedException("This version of the method is not for Exchange 2013.  Use MapiConnectionTestOutlookAnywhere to test Exchange 2013 connections")

                                ElseIf exVersion.Contains("ersion 15.1") Then
                                    Throw New NotSupportedException("This version of the method is not for Exchange 2016.  Use MapiConnectionTestOutlookAnywhere to test Exchange 2016 connections")

                                ElseIf exVersion.Contains("ersion 15.2") Then
                                    Throw New NotSupportedException("This version of the method is not for Exchange 2019.  Use MapiConnectionTestOutlookAnywhere to test Exchange 2019 connections")

                                End If

                            End If

                        Finally
                            ' Runs after the Return and after any NotSupportedException, so the
                            ' profile is removed and Mapi.NET uninitialized on every path past
                            ' Initialize.
                            If Not File.Exists(String.Format("{0}KeepTestProfile.log", AppDomain.CurrentDomain.BaseDirectory)) Then DeleteProfile(profName)
                            Mapi.NET.Utils.Utils.Uninitialize(False)

                        End Try

                    End Using

                End If

            End Using

        End Using

    End Function

    ''' <summary>
    ''' Logs on to a mailbox found through the fixed Office 365 autodiscover endpoint and opens its
    ''' default store. Returns True on success and False when the logon or the store open fails.
    ''' Other exceptions are logged and rethrown.
    ''' </summary>
    Public Shared Function MapiConnectionTestOffice365(ByVal MailboxLegDN As String, _
                                                       ByVal ExchangeServerHostname As String, _
                                                       ByVal OutlookAnywhereProxyServer As String, _
                                                       ByVal OutlookAnywherePrincipalName As String, _
                                                       ByVal OutlookAnywhereAuthType As ROHAuthMode, _
                                                       ByVal UseSSL As Boolean, _
                                                       ByVal UseHijack As Boolean, _
                                                       Optional ByRef HijackedIP As IPAddress = Nothing, _
                                                       Optional ByVal InlineCreds As NetworkCredential = Nothing, _
                                                       Optional ByVal UseMapiHttp As Boolean = False, _
                                                       Optional ByVal MapiHttpUrl As String = "", _
                                                       Optional ByVal MapiHttpMailboxID As String = "") As Boolean
        Dim roh As Profiles.OutlookAnywereSettings = New Profiles.OutlookAnywereSettings
        ' Starts from these three flags, and ROH_SSL_ONLY is OR'ed in below when UseSSL is set.
        roh.Flags = PR_ROH_FLAGS.ROH_USE_ROH Or PR_ROH_FLAGS.ROH_HTTP_FIRST_ON_FAST Or PR_ROH_FLAGS.ROH_HTTP_FIRST_ON_SLOW
        roh.AuthenticationType = OutlookAnywhereAuthType
        roh.ServerName = OutlookAnywhereProxyServer
        If Not String.IsNullOrEmpty(OutlookAnywherePrincipalName) Then
            roh.UseCertificatePrincipalName = True
            ' Adds the "msstd:" prefix only when it is missing, compared without case. For
            ' example, "outlook.office365.com" becomes "msstd:outlook.office365.com", while
            ' "MSSTD:outlook.office365.com" is kept as is.
            If Not OutlookAnywherePrincipalName.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                OutlookAnywherePrincipalName = String.Format("msstd:{0}", OutlookAnywherePrincipalName)
            End If
            roh.CertificatePrincipalName = OutlookAnywherePrincipalName
        Else
            roh.UseCertificatePrincipalName = False
        End If
        If UseSSL Then
            roh.Flags = roh.Flags Or PR_ROH_FLAGS.ROH_SSL_ONLY
        End If
        Dim pid As Integer = Process.GetCurrentProcess.Id
        ' Called before the Try, so the Finally runs Uninitialize only once Initialize has
        ' returned.
        Mapi.NET.Utils.Utils.Initialize(True, False)
        Try

            ' The PS-O365 prefix keeps these profiles apart from the on-premises test profiles.
            ' The PID and hex tick count keep names distinct across calls.
            Dim profName As String = String.Format("PS-O365-TestProfile-{0}-{1:X}", pid, Date.Now.Ticks)

            If ProfileNames.Contains(profName, StringComparer.OrdinalIgnoreCase) Then DeleteProfile(profName)
            Dim prof As Profiles.Profile = Profiles.Profiles.CreateProfile(profName)

            If prof IsNot Nothing Then
                Try
                    ' Autodiscover is queried with the mailbox legacy DN and InlineCreds. Its
                    ' result supplies the server settings for the profile built next.
                    Dim mbxADXInfo As AutoDiscoverInfo = GetAutoDiscoverInfo(MailboxLegDN, _
                                                                             "https://outlook.office365.com/autodiscover/autodiscover.xml", _
                                                                             InlineCreds, _
                                                                             True, _
                                                                             "", _
                                                                             False)

                    ' The profile's mailbox entry comes from the autodiscover data, with
                    ' outlook.office365.com given as the host.
                    prof.AddExchangeMailboxFromADXInfo(mbxADXInfo, _
                                                       "outlook.office365.com", _
                                                       "", _
                                                       False, _
                                                       "", _
                                                       Nothing, _
                                                       "", _
                                                       Nothing, _
                                                       InlineCreds)

                    Using adminSession = prof.CreateSession
                        adminSession.LogonCredentials = InlineCreds

                        ' Same no-dialog, new-session flags as the on-premises tests, so a failure
                        ' comes back as a result.
                        Dim logonResult = adminSession.Logon(MapiLogonFlags.DoNotNotify Or MapiLogonFlags.MultiValue Or MapiLogonFlags.DoNotShowDialog Or MapiLogonFlags.NewSession Or MapiLogonFlags.NoMail)
                        If logonResult.Success Then
                            Try

                                Using Store = adminSession.OpenDefaultStore(OpenMsgStoreFlags.Public Or OpenMsgStoreFlags.NoAdminAttachments Or OpenMsgStoreFlags.NoCatchup)
                                End Using
                                Return True
                            Catch ex As Exception
                                ' The suffixes .1, .2 and .3 on the method tag show which branch
                                ' wrote the entry. These entries record ex.Message only, not the
                                ' full exception text.
                                File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MapiConnectionTestOffice365.1{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.Message, vbNewLine, vbNewLine, vbNewLine))
                                Return False
                            Finally
                                adminSession.Logoff(0)
                            End Try
                        Else
                            ' A failed logon is only logged, with the logon result formatted into
                            ' the entry. Control reaches the end of the function, which returns
                            ' False.
                            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MapiConnectionTestOffice365.2{2}{3}MapiLogon failed with result: {4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, logonResult, vbNewLine, vbNewLine, vbNewLine))

                        End If
                    End Using
                Catch ex As Exception
                    ' Covers autodiscover, profile setup and logon errors. The error is logged,
                    ' then rethrown by the bare Throw after the Finally deletes the profile.
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MapiConnectionTestOffice365.3{2}{3}{4}{5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbNewLine, vbTab, ex.Message, vbNewLine, vbNewLine, vbNewLine))
                    Throw
                Finally
                    ' Runs only when CreateProfile returned a profile. If it returned Nothing, the
                    ' method skips this block and returns False.
                    If Not File.Exists(String.Format("{0}KeepTestProfile.log", AppDomain.CurrentDomain.BaseDirectory)) Then DeleteProfile(profName)

                End Try

            End If

        Finally
            ' Runs on every exit after Initialize, including a rethrown exception, balancing the
            ' Initialize call above the Try.
            Mapi.NET.Utils.Utils.Uninitialize(False)

        End Try

    End Function

End Class 'MailboxMigration
