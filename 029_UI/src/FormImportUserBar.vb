' Imports a list of users, taken from tab-delimited text or a file, into the source selections of
' a migration. Load parses the entries and starts BackgroundWorker1. DoWork then binds each
' entry's DN against the source domain controller over LDAP, builds a MigrationSelection,
' validates it and adds it to SourceRecipients. Counts go through ProgressChanged to the labels
' and progress bar, and per-entry failures are appended to a dated log in My Documents.
' MigrationPack and SourceRecipients must be set before the form loads, and so must TabImportText
' or FileName, because the worker reads them without null checks.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinListView

Public Class FormImportUserBar
    Private oSourceRecipients As MigrationSelections
    Private olistViewSource As UltraListView
    Private oMigrationPack As MigrationPackage
    Private oFileName As String
    Private logFilePath As String = Application.StartupPath & "ImportLog.txt"
    ''' <summary>
    ''' TotalObjects is set once in Load. MatchedObjects and unMatched are only incremented on the
    ''' worker thread, and each is passed to ReportProgress as a running count rather than a
    ''' percentage.
    ''' </summary>
    Private TotalObjects As Integer = 0
    Private MatchedObjects As Integer = 0
    Private unMatched As Integer = 0
    ''' <summary>
    ''' TabEntry items returned by the parser. Load fills this list before the worker starts, and
    ''' DoWork reads it by index.
    ''' </summary>
    Private _FileEntrys As ArrayList = Nothing
    Private _tabImportText As String
    ''' <summary>
    ''' Path of the failure log, filled in by Load. LogEntry writes nothing while this is empty.
    ''' </summary>
    Private _FileName As String = String.Empty

    ''' <summary>
    ''' Collection that successfully imported entries are added to. It is also the duplicate check
    ''' by DN, so an entry already present is skipped without being counted.
    ''' </summary>
    Public Property SourceRecipients() As MigrationSelections
        Get
            Return oSourceRecipients
        End Get
        Set(ByVal Value As MigrationSelections)
            oSourceRecipients = Value
        End Set
    End Property
    ''' <summary>
    ''' Supplies the source domain controller name, port, credentials and naming context, and the
    ''' Exchange version that chooses the lookup branch in DoWork. Its own MigrationSelections is
    ''' the first duplicate check in the MAPI branch.
    ''' </summary>
    Public Property MigrationPack() As MigrationPackage
        Get
            Return oMigrationPack
        End Get
        Set(ByVal Value As MigrationPackage)
            oMigrationPack = Value
        End Set
    End Property

    Public Property ListViewSource() As UltraListView
        Get
            Return olistViewSource
        End Get
        Set(ByVal Value As UltraListView)
            olistViewSource = Value
        End Set
    End Property
    ''' <summary>
    ''' Import file path. It is used only when TabImportText is empty, and then it must also pass
    ''' HelperClass.IsPathValid.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return oFileName
        End Get
        Set(ByVal Value As String)
            oFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Raw tab-delimited text. When it is non-empty it takes precedence over FileName.
    ''' </summary>
    Public Property TabImportText As String
        Get
            Return _tabImportText
        End Get
        Set(ByVal value As String)
            _tabImportText = value
        End Set
    End Property
    Private Sub FormImportUserBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If My.Application.IsOem Then
            Me.Icon = My.Resources.Resources.NP_32x32
        End If


        ' The log name carries the short date with slashes turned into underscores, so the date
        ' can sit in a file name. All runs on the same day append to one file, because LogEntry
        ' appends when the file exists.
        _FileName = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\FailedUserMigrationImportLog" & "-" & (Date.Now.ToShortDateString.Replace("/", "_")) & ".txt"
        Dim strResults As String = String.Empty
        ' Work starts only if TabImportText is non-empty, or if FileName is non-empty and a valid
        ' path. For example, empty text with an invalid FileName passes the first clause but fails
        ' the second, so the form opens, shows no message and never starts the worker.
        If (Not (String.IsNullOrEmpty(Me.TabImportText)) OrElse Not (String.IsNullOrEmpty(oFileName))) AndAlso (Not (String.IsNullOrEmpty(TabImportText)) OrElse HelperClass.IsPathValid(oFileName)) Then
            Dim oImport As New TabImport
            Dim _Entrys As ArrayList
            If Not (String.IsNullOrEmpty(Me.TabImportText)) Then
                _Entrys = oImport.ParseTabImportText(Me.TabImportText)
            Else
                _Entrys = oImport.ParseFile(oFileName)
            End If

            ' Nothing from the parser is treated as a locked file or a wrong header row. The form
            ' is closed before any work starts.
            If _Entrys Is Nothing Then
                MessageBox.Show("The TAB delimited Import file is open in another application or the first row does not contain the field headers in the following order (DisplayName DistinguishedName)", "Import file error")
                Me.Close()
                Return
            End If
            ' Seeds the failure count read by RunWorkerCompleted. A run with no failures therefore
            ' reads zero instead of a stale or empty Tag.
            lblFailure.Tag = 0
            Me._FileEntrys = _Entrys
            ' Reported first by DoWork as IMPORTTOTAL, which sets the progress bar maximum.
            TotalObjects = _Entrys.Count
            ' Returns at once. All directory lookups run on the worker thread, and UI updates come
            ' back through ProgressChanged.
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Only closes the form. No cancellation request is sent to BackgroundWorker1.
    ''' </summary>
    Private Sub butPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPause.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Compiled once per form instance on first use, from the source naming context in effect at
    ''' that time.
    ''' </summary>
    Private et As Regex
    Private Function DNmatchesDomain(ByVal DN As String) As Boolean
        If et Is Nothing Then
            ' Case-insensitive regex for a comma followed by the naming context, where the text
            ' just before the comma is not a dc= component. With naming context DC=corp,DC=local,
            ' "CN=Ann,OU=Sales,DC=corp,DC=local" matches. "CN=Ann,DC=sub,DC=corp,DC=local" does
            ' not, because the only candidate comma follows "DC=sub", so objects in child domains
            ' are rejected.
            et = New Regex("(?<!dc=(?:[^=,]|\\[=,])+)," & oMigrationPack.SourceEnvironment.DomainController.DomainNamingContext, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        End If
        Return et.IsMatch(DN)
    End Function

    Private Function GetDnFromPath(ByVal Path As String, ByVal Credentials As EllerixDomainController) As String
        Try
            GetDnFromPath = Path.Replace("LDAP://" & Credentials.DomainControllerName & ":" & _
                                     Credentials.LdapPort & "/", "")
        Catch ex As Exception
            GetDnFromPath = Path
        End Try

    End Function
    ''' <summary>
    ''' Creates the log file or appends to it, writing one line per call with a long date, a long
    ''' time and the message. The writer is opened and closed on every call, and all I/O errors are
    ''' swallowed so that logging never stops the import.
    ''' </summary>
    Private Sub LogEntry(ByVal Data As String)
        If _FileName <> String.Empty Then
            Try
                Dim m_LogStreamWriter As System.IO.StreamWriter = Nothing

                If Not (File.Exists(_FileName)) Then
                    m_LogStreamWriter = File.CreateText(_FileName)
                Else
                    m_LogStreamWriter = File.AppendText(_FileName)
                End If

                m_LogStreamWriter.WriteLine(DateTime.Now.ToLongDateString & "-" & DateTime.Now.ToLongTimeString & "-" & Data)
                m_LogStreamWriter.Flush()
                m_LogStreamWriter.Close()
                m_LogStreamWriter.Dispose()
            Catch ex As Exception
                'Do Not do anything just bypass for not breaking operations
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each entry ends in one of three ways: counted as matched, counted
    ''' as unmatched and logged, or skipped silently as a duplicate. Exceptions inside the per-entry
    ''' MAPI try are absorbed, but any other exception stops the loop and reaches RunWorkerCompleted
    ''' as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim oType As Object = Nothing
        Dim item As MigrationSelection = Nothing
        Dim Values As Object = Nothing
        Try
            ' The first report carries the total in ProgressPercentage, so the bar maximum is set
            ' before any COUNTER step arrives.
            oType = "IMPORTTOTAL"
            worker.ReportProgress(TotalObjects, oType)
            For i As Integer = 0 To _FileEntrys.Count - 1
                oType = "COUNTER"
                ' One COUNTER per entry moves the bar by one. ProgressChanged ignores the number
                ' passed here.
                worker.ReportProgress(TotalObjects, oType)
                Dim wf As TabImport.TabEntry = CType(_FileEntrys(i), TabImport.TabEntry)
                Dim UserPrincipalName As String = String.Empty
                Dim DisplayName As String = wf.DisplayName
                Dim szDN As String = wf.DN.Trim()

                ' Turns an X.500-style path into comma form by splitting on '/', dropping empty
                ' parts and reversing them. For example, "/o=Org/ou=Site/cn=Recipients/cn=ann"
                ' becomes "cn=ann,cn=Recipients,ou=Site,o=Org".
                If (szDN.StartsWith("/o=")) OrElse (szDN.StartsWith("o=")) Then
                    Dim reversed As String() = szDN.Split("/".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    Array.Reverse(reversed)
                    szDN = String.Join(",", reversed)
                End If


                If szDN <> String.Empty Then
                    'Here we will look up by DN
                    Dim oSADEntry As DirectoryServices.DirectoryEntry = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & oMigrationPack.SourceEnvironment.DomainController.DomainControllerName & ":" & _
                                                                oMigrationPack.SourceEnvironment.DomainController.LdapPort & "/" & szDN, _
                                                                oMigrationPack.SourceEnvironment.DomainController.Domain, _
                                                                oMigrationPack.SourceEnvironment.DomainController.UserName, _
                                                                oMigrationPack.SourceEnvironment.DomainController.Password, _
                                        IIf(oMigrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.ExchangeMAPI, True _
                                                                                     , False), False, Nothing)
                    ' A result of Nothing is treated as the object not existing in the source
                    ' domain.
                    If Not oSADEntry Is Nothing Then

                        ' The MAPI branch builds the selection straight from the directory entry.
                        ' An entry whose DN is already in the pack's selections is skipped with no
                        ' count and no log line.
                        If oMigrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.ExchangeMAPI Then
                            If Not (MigrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(GetDnFromPath(oSADEntry.Path, Me.MigrationPack.SourceEnvironment.DomainController))) Then
                                Try
                                    item = New MigrationSelection(oSADEntry)
                                    ' The GUID is recorded unless the SkipSourceUserGuidCollection
                                    ' control setting is True. The same rule applies in the other
                                    ' branch.
                                    If HelperClass.ObtainAppSetting("SkipSourceUserGuidCollection", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                                        item.SourceRecipient.AdditionalProperties("GUID") = oSADEntry.Guid.ToString
                                    End If
                                    item.Matched = False
                                    If Not (oSourceRecipients.ContainsSourceRecipientBySourceDN(item.SourceRecipient.DN)) Then
                                        Dim errors As New ArrayList
                                        ' The item is added when the validator returns False.
                                        ' Otherwise only the first collected error is written to
                                        ' the log.
                                        If Ellerix.TORRADORCommon.MigWizard.ValidateSourceSelections(item, errors) = False Then
                                            oSourceRecipients.Add(item)
                                            MatchedObjects += 1
                                            oType = "MATCHED"
                                            worker.ReportProgress(MatchedObjects, oType)
                                        Else
                                            LogEntry("[" & szDN & "] could not be added due to " & errors.Item(0).ToString)
                                            unMatched += 1
                                            oType = "UNMATCH"
                                            worker.ReportProgress(unMatched, oType)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any failure while building or validating this one item is
                                    ' logged and counted, and the loop moves on to the next entry.
                                    LogEntry("[" & szDN & "] could not be added due to an error. - " & ex.ToString)
                                    unMatched += 1
                                    oType = "UNMATCH"
                                    worker.ReportProgress(unMatched, oType)
                                End Try
                            End If
                        Else
                            ' The non-MAPI branch needs msExchHomeServerName and a DN inside the
                            ' source domain. The domain check runs on the imported DN string, not
                            ' on the bound object's DN.
                            If EllerixADHelperClass.GetStringProp(oSADEntry, "msExchHomeServerName", vbCr) <> "" AndAlso DNmatchesDomain(szDN) Then
                                ' A missing homeMDB logs the same "not mailbox enabled" message as
                                ' a missing home server.
                                If EllerixADHelperClass.GetStringProp(oSADEntry, "homeMDB", vbCr) <> "" Then
                                    item = New MigrationSelection
                                    ' Each attribute is read as a string joined with vbCr. The url
                                    ' parsing below splits on that same character to walk its
                                    ' values.
                                    With item.SourceRecipient
                                        .DisplayName = EllerixADHelperClass.GetStringProp(oSADEntry, "DisplayName", vbCr)
                                        .FirstName = EllerixADHelperClass.GetStringProp(oSADEntry, "givenName", vbCr)
                                        .LastName = EllerixADHelperClass.GetStringProp(oSADEntry, "sn", vbCr)
                                        .Office = EllerixADHelperClass.GetStringProp(oSADEntry, "physicalDeliveryOfficeName", vbCr)
                                        .Description = EllerixADHelperClass.GetStringProp(oSADEntry, "description", vbCr)
                                        .WebPage = EllerixADHelperClass.GetStringProp(oSADEntry, "wWWHomePage", vbCr)
                                        .Department = EllerixADHelperClass.GetStringProp(oSADEntry, "Department", vbCr)
                                        .Manager = EllerixADHelperClass.GetStringProp(oSADEntry, "Manager", vbCr)
                                        .Street = EllerixADHelperClass.GetStringProp(oSADEntry, "streetAddress", vbCr)
                                        .POBox = EllerixADHelperClass.GetStringProp(oSADEntry, "postOfficeBox", vbCr)
                                        .City = EllerixADHelperClass.GetStringProp(oSADEntry, "l", vbCr)
                                        .Region = EllerixADHelperClass.GetStringProp(oSADEntry, "st", vbCr)
                                        .ZipCode = EllerixADHelperClass.GetStringProp(oSADEntry, "postalCode", vbCr)
                                        .Country = EllerixADHelperClass.GetStringProp(oSADEntry, "co", vbCr)
                                        .UserAccountControl = EllerixADHelperClass.GetInt32Prop(oSADEntry, "userAccountControl")
                                        .DN = EllerixADHelperClass.GetStringProp(oSADEntry, "distinguishedName", vbCr)
                                        .PrimarySmtp(False) = EllerixADHelperClass.GetStringProp(oSADEntry, "mail", vbCr)
                                        .SamAccountName = EllerixADHelperClass.GetStringProp(oSADEntry, "sAMAccountName", vbCr)
                                        .HomeServer = EllerixADHelperClass.GetStringProp(oSADEntry, "msExchHomeServerName", vbCr)
                                        .SourceMailStoreDN = EllerixADHelperClass.GetStringProp(oSADEntry, "homeMDB", vbCr)
                                        .LegacyExchangeDN = EllerixADHelperClass.GetStringProp(oSADEntry, "legacyExchangeDN", vbCr)
                                        If HelperClass.ObtainAppSetting("SkipSourceUserGuidCollection", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                                            .AdditionalProperties("GUID") = oSADEntry.Guid.ToString
                                        End If
                                        Try
                                            ' Looks for a url value such as "MailboxSize:20480".
                                            ' Splitting on ':' gives "20480", so MailboxSize
                                            ' becomes 20480. A non-numeric or empty remainder
                                            ' leaves 0, and any exception here is ignored.
                                            Dim szSizes As String = EllerixADHelperClass.GetStringProp(oSADEntry, "url", vbCr)
                                            If Not (String.IsNullOrEmpty(szSizes)) Then
                                                Dim sizeproperties() As String = szSizes.Split(New Char() {vbCr})
                                                For Each mv As String In sizeproperties
                                                    If mv.StartsWith("MailboxSize:", StringComparison.OrdinalIgnoreCase) Then
                                                        Dim sValues() As String = mv.Split(New Char() {":"})
                                                        Long.TryParse(sValues(1), .MailboxSize)
                                                    End If
                                                Next
                                            End If

                                        Catch ex As Exception

                                        End Try

                                        ' Keeps both the full LDAP path and the bound entry on the
                                        ' recipient.
                                        .SourcePath = oSADEntry.Path
                                        .CurrentDirectoryObject = oSADEntry
                                    End With


                                    ' A single publicDelegates value is added as one item, and an
                                    ' array adds each element. Nothing leaves HasDelegates False
                                    ' and the Delegates list untouched.
                                    Values = EllerixADHelperClass.GetProp(oSADEntry, "publicDelegates", False)
                                    item.SourceRecipient.HasDelegates = False
                                    Try

                                        If Not Values Is Nothing Then
                                            item.SourceRecipient.HasDelegates = True
                                            If item.SourceRecipient.Delegates Is Nothing Then
                                                item.SourceRecipient.Delegates = New ArrayList()
                                            End If
                                            If (TypeOf (Values) Is String) OrElse Not TypeOf (Values) Is Array Then
                                                item.SourceRecipient.Delegates.Add(Values)
                                            ElseIf TypeOf (Values) Is Array Then
                                                For Each Attribute As Object In Values
                                                    item.SourceRecipient.Delegates.Add(Attribute)
                                                Next
                                            End If

                                        End If
                                    Catch ex As Exception
                                        ' Rethrowing here is not caught inside the loop. It ends
                                        ' the whole import and arrives as e.Error.
                                        Throw ex
                                    End Try
                                    item.Matched = False
                                    ' Entries already in SourceRecipients are neither counted nor
                                    ' logged, so the success and failure counts can add up to less
                                    ' than the total.
                                    If Not (oSourceRecipients.ContainsSourceRecipientBySourceDN(item.SourceRecipient.DN)) Then
                                        Dim errors As New ArrayList
                                        If Ellerix.TORRADORCommon.MigWizard.ValidateSourceSelections(item, errors) = False Then
                                            oSourceRecipients.Add(item)
                                            MatchedObjects += 1
                                            oType = "MATCHED"
                                            worker.ReportProgress(MatchedObjects, oType)
                                        Else
                                            LogEntry("[" & szDN & "] could not be added due to " & errors.Item(0).ToString)
                                            unMatched += 1
                                            oType = "UNMATCH"
                                            worker.ReportProgress(unMatched, oType)
                                        End If
                                    End If
                                Else
                                    LogEntry("[" & szDN & "] is not mailbox enabled")
                                    unMatched += 1
                                    oType = "UNMATCH"
                                    worker.ReportProgress(unMatched, oType)
                                End If
                            Else
                                LogEntry("[" & szDN & "] is not mailbox enabled")
                                unMatched += 1
                                oType = "UNMATCH"
                                worker.ReportProgress(unMatched, oType)
                            End If
                        End If


                    Else
                        ' No failures are logged if the file name could not be built, because
                        ' LogEntry then skips writing.
                        LogEntry("[" & szDN & "] does not exist in source domain.")
                        unMatched += 1
                        oType = "UNMATCH"
                        worker.ReportProgress(unMatched, oType)
                    End If
                Else
                    LogEntry("[" & szDN & "] entry seems invalid.")
                    unMatched += 1
                    oType = "UNMATCH"
                    worker.ReportProgress(unMatched, oType)
                End If

            Next
        Catch ex As Exception
            ' The exception surfaces in RunWorkerCompleted, and the remaining entries are not
            ' processed.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. UserState chooses which control to update, and ProgressPercentage
    ''' carries a count or the total, not a percentage. The Object-to-string comparisons rely on
    ''' late binding.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim rType As Object = e.UserState
        If rType = "IMPORTTOTAL" Then
            lblTotal.Text = String.Format(EnumAndConstant.ProgressBarAutoScanTotal, e.ProgressPercentage)
            ProgressBar1.Maximum = e.ProgressPercentage
        ElseIf rType = "UNMATCH" Then
            lblFailure.Text = String.Format(EnumAndConstant.ProgressBarAutoScanFailureCount, e.ProgressPercentage.ToString)
            ' Keeps the latest failure count for the completion message.
            lblFailure.Tag = e.ProgressPercentage
        ElseIf rType = "MATCHED" Then
            lblSuccess.Text = String.Format(EnumAndConstant.ProgressBarAutoScanSuccessCount, e.ProgressPercentage.ToString)
        Else
            ' Every COUNTER step adds one. Because IMPORTTOTAL arrives first and there is exactly
            ' one step per entry, the value never passes the maximum.
            ProgressBar1.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Shows a message when an error stopped the import, and when at least one entry failed. The
    ''' form stays open until OK is pressed.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' The window title shows whether the loop finished or was stopped by an exception.
        If e.Error Is Nothing Then
            Me.Text = "Importing from TAB completed"
        Else
            Me.Text = "Importing from TAB failed"
            MsgBox("The import stopped on an error; the remaining users were not imported." & vbCrLf & vbCrLf & e.Error.Message, MsgBoxStyle.Critical, "Import failed")
        End If
        'Gather the unmatched
        If Not lblFailure.Tag Is Nothing Then
            Try
                ' Tag only ever holds an Integer here: the zero seeded in Load or a failure count.
                ' Conversion errors are still ignored.
                Dim iVal As Integer = CInt(lblFailure.Tag)
                If iVal <> 0 Then
                    MsgBox("Please check the log " & _FileName & " for details on the " & iVal.ToString & " users that failed to import.", MsgBoxStyle.Exclamation, "Failed Import Log")
                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

End Class
