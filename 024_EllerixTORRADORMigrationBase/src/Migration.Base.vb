' Helpers for the phases of one mailbox migration: they check whether the target is ready, resolve
' source and target X.500 addresses, build and set up the MAPI copy engine, react to a failed
' target mailbox test, set message filters, and map localized default folder names to cultures.
' The phase functions report through a ByRef shouldReturn flag plus a RunState, and the caller
' must stop only when the flag is True. The _MapiClass field is created by DoMAPI_GetMapiClass,
' then used by DoMAPI_TargetMailboxReady and DoMAPI_InitializeRestrictions, and disposed by
' DoMAPI_TargetMailboxTestFail. So it must be built before those calls. The culture table is built
' once and cached in the shared _culturesHashTable.
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.Net
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.CommonClasses.Exchange.Migration.MailboxMigration
Imports System.Security
Imports Ellerix.TORRADORCommon
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Ellerix.TORRADORMigration

Partial Public Class Migration
    Implements IDisposable

    '2012/09/25 Need this to execute remote scripts on MSO targets

#Region "DoMigration Phases"
    ''' <summary>
    ''' Cleans up the target only when the selection actually merges a mailbox. The only way to stop
    ''' from here is a cleanup exception, which is logged and turned into Failed_RollBack.
    ''' </summary>
    Private Function DoMigration_PrepTargetMailbox(ByVal Selection As MigrationSelection, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False

        StatusEvent(Selection, STR_InspectingTargetAndMakingSureAccountIsReadyForMi, True, 200, Nothing)

        ' DontMigrateMailBox, Unknown and DoInitialSync skip target cleanup entirely; every other
        ' merge state goes through DoTargetCleanup.
        If Selection.MailboxMergeState <> MailboxState.DontMigrateMailBox _
        AndAlso Selection.MailboxMergeState <> MailboxState.Unknown _
        AndAlso Selection.MailboxMergeState <> MailboxState.DoInitialSync Then
            Try
                DoTargetCleanup(Selection)
            Catch ex As Exception
                ' The final True passed to ErrorEvent marks this as a fatal error, matching the
                ' rollback result returned just below.
                ErrorEvent(Selection, "", ex, True)
                shouldReturn = True
                Return RunState.Failed_RollBack
            End Try
        End If

        ' Every path that does not stop returns this same Failed value with shouldReturn still
        ' False, so callers have to test shouldReturn rather than this result.
        Return RunState.Failed
    End Function

    ''' <summary>
    ''' Uses the same three-state exclusion as DoMigration_PrepTargetMailbox. Any other merge state
    ''' always stops the run with Provision2010Only, after telling the user the mailbox goes back to
    ''' the queue.
    ''' </summary>
    Private Function DoMigration_ProvisioningCheck(ByVal Selection As MigrationSelection, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False

        If Selection.MailboxMergeState <> MailboxState.DontMigrateMailBox _
        AndAlso Selection.MailboxMergeState <> MailboxState.Unknown _
        AndAlso Selection.MailboxMergeState <> MailboxState.DoInitialSync Then
            'Calling DoTargetmailboxCleanup forces provisioning on Exchange 2010 only targets
            StatusEvent(Selection, "Exchange mailbox provisioned. Mailbox will be returned to the queue and the MAPI data migration will resume automatically - no user interaction is required.", True, 200, Nothing)
            shouldReturn = True
            Return RunState.Provision2010Only
        End If

        ' Reached only for DontMigrateMailBox, Unknown and DoInitialSync; shouldReturn stays
        ' False, so the caller carries on with later phases.
        Return RunState.Failed
    End Function

    ''' <summary>
    ''' Picks the source X.500 address in this order: the recipient's LegacyExchangeDN if set;
    ''' otherwise its DN converted by DNtoX500 for Exchange 2003 sources; otherwise the first
    ''' legacyExchangeDN value read from the source directory object.
    ''' </summary>
    Private Function DoMAPI_GetSourceMailboxX500(ByVal Selection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection) As String
        ' For objects whose provisioning failed, is pending, or that were created on a hybrid
        ' target, the stored LegacyExchangeDN is discarded so the address is re-derived from the
        ' directory. The value is cleared on the recipient object itself, so later readers of that
        ' object also see it empty.
        If Selection.MigratedState.CurrentState = Ellerix.TORRADORCommon.EnumAndConstant.MigrationState.ObjectProvisioningFailed _
        OrElse Selection.MigratedState.CurrentState = Ellerix.TORRADORCommon.EnumAndConstant.MigrationState.MailboxCreatedOnHybridTargetAndRiused _
        OrElse Selection.MigratedState.CurrentState = Ellerix.TORRADORCommon.EnumAndConstant.MigrationState.ObjectProvisioningPending Then

            ' Under coexistence, the DN is cleared only in legacy contact mode; without
            ' coexistence it is always cleared. For example, coexistence True with legacy mode
            ' False keeps the stored DN.
            If MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then
                If MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance = True Then
                    DirectCast(Selection.SourceRecipient, Recipient).LegacyExchangeDN = String.Empty
                End If
            Else
                DirectCast(Selection.SourceRecipient, Recipient).LegacyExchangeDN = String.Empty
            End If
        End If

        ' VB string comparison treats Nothing as equal to String.Empty, so a missing DN also falls
        ' through to the lookups below.
        If DirectCast(Selection.SourceRecipient, Recipient).LegacyExchangeDN <> String.Empty Then
            Return DirectCast(Selection.SourceRecipient, Recipient).LegacyExchangeDN
        Else
            If _MigrationPackage.MigrationType.SourceExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                'Reason: 0x80004005 (An 0x8004010F error occurs when MAPI attempts to get additional information about a Microsoft Outlook profile section. 
                'Typically, a Microsoft Outlook profile section must contain the mailbox GUID and the legacy Exchange distinguished name. 
                'This information is used as an index to the properties. For a folder entry in a Message Store, 
                'the mailbox GUID and the legacy X.500 distinguished name is the legacy distinguished name of the mailbox.): "SaveChanges" 
                Return Ellerix.TORRADORCommon.EllerixADHelperClass.DNtoX500(DirectCast(Selection.SourceRecipient, Recipient).DN)
            Else
                ' Reads index 0 directly; if the directory object has no legacyExchangeDN value,
                ' this indexing throws instead of returning an empty string.
                Return CStr(Selection.SourceRecipient.CurrentDirectoryObject.Properties("legacyExchangeDN")(0))
            End If
        End If
    End Function

    ''' <summary>
    ''' Shared and stateless: it reads the target's legacyExchangeDN from its directory object,
    ''' first refreshing the cached attributes so a freshly provisioned target shows its current
    ''' value.
    ''' </summary>
    Private Shared Function DoMAPI_GetTargetMailboxX500(ByVal Selection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection) As String
        'Need to populate this for recipient cleanup. The processing in DoTargetRecipientClean should probalby be moved here so that this does not need to be used
        Try
            ' Refresh failures are swallowed, so the read below falls back to whatever the cache
            ' already holds.
            Selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
        Catch ex As Exception
        End Try
        ' vbCr is passed as GetStringProp's third argument; its handling is inside the helper.
        Return Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
    End Function

    ''' <summary>
    ''' Replaces _MapiClass with a new MailboxMigration on every call and configures it from the
    ''' migration package. Any earlier instance is simply overwritten here, not disposed.
    ''' </summary>
    Private Sub DoMAPI_GetMapiClass()
        ' Performs necessary calls to the member variable [MapiClass]
        _MapiClass = New MailboxMigration(_MigrationPackage.IsOffice365BasedTarget, False)
        '2012/09/25 Need this to execute remote scripts on MSO targets
        _MapiClass.ScriptEngine = ScriptEngine

        ' Exchange 2007 on either the source or the target side turns on UseGetSetPropAfterCopyTo.
        If _MigrationPackage.MigrationType.SourceExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 _
        OrElse _MigrationPackage.MigrationType.TargetExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 Then
            _MapiClass.UseGetSetPropAfterCopyTo = True
        End If

        If Not Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString(), "201[369]$") Then
            Select Case _MigrationPackage.MigrationType.SourceExchangeVersion
                Case Else
            End Select
        End If

        If Not Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString(), "201[369]$") Then
            Select Case _MigrationPackage.MigrationType.TargetExchangeVersion
                Case Else
            End Select
        End If

        ' Office 365 targets get the optional DNS redirect below and never receive
        ' TargetDCFromWizard. Every other target gets the wizard's domain controller instead.
        If (Me._MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Office365) Then
            ' Environment variables are read on each call, so changing them affects the next MAPI
            ' instance without a restart.
            Dim useOffice365HostIP As String = System.Environment.GetEnvironmentVariable("UseOffice365HostIP")

            ' Only the literal value "true", in any letter case, enables the redirect; an unset,
            ' empty or other value leaves DNS resolution untouched.
            If (String.IsNullOrEmpty(useOffice365HostIP) = False AndAlso useOffice365HostIP.Equals("true", StringComparison.OrdinalIgnoreCase)) Then
                Dim ip As String = System.Environment.GetEnvironmentVariable("Office365HostIP")
                Dim dchost As String = System.Environment.GetEnvironmentVariable("Office365HostDNSName")

                If (String.IsNullOrEmpty(ip) = False) Then
                    ' No selection is passed in, so status is reported against the
                    ' _CurrentSelection field.
                    StatusEvent(Me._CurrentSelection, String.Concat("Using shimmed IP address for Office 365 to outlook.office365.com using fast response IP ", ip, " at data center ", dchost), True, 200, Nothing)

                    Try
                        ' Once enabled, the engine's DNS replacement table maps the host
                        ' outlook.office365.com to the configured address. For example,
                        ' Office365HostIP set to a dotted IPv4 string becomes the IPAddress used
                        ' for that host.
                        Me._MapiClass.DNSHijackEnabled = True
                        Me._MapiClass.DNSHijacker.Replacements.Item("outlook.office365.com") = System.Net.IPAddress.Parse(ip)
                    Catch exHi As Exception
                        StatusEvent(Me._CurrentSelection, String.Concat("Unable to convert '' to a System.Net.IPAddress object: ", exHi.Message), True, 200, Nothing)
                        Me._MapiClass.DNSHijackEnabled = False
                    End Try
                Else
                    StatusEvent(Me._CurrentSelection, "No IP address was provided for shimming of outlook.office365.com.", True, 200, Nothing)
                    Return
                End If
            End If
        Else
            ' For non-Office 365 targets, the MAPI engine is pointed at the domain controller
            ' chosen in the wizard.
            _MapiClass.TargetDCFromWizard = _MigrationPackage.TargetEnvironment.DomainController.DomainControllerFQDN
        End If
    End Sub

    ''' <summary>
    ''' Asks the MAPI engine whether the target mailbox can be opened, using the target's system
    ''' mailbox server, server DN and system mailbox DN. Those values come from the recipient's
    ''' AdditionalProperties, and DoMAPI_GetMapiClass must have run first. tMbx is passed through
    ''' ByRef, so the engine can hand back the opened mailbox.
    ''' </summary>
    Private Function DoMAPI_TargetMailboxReady(ByRef tMbx As Mailbox, ByVal targetRecipient As TargetRecipient, Optional ByVal inlineCreds As NetworkCredential = Nothing) As OperationResult
        Dim targetSysMbxServer As String = CType(targetRecipient.AdditionalProperties.Item("TargetSysMbxServer"), String)
        Dim targetSysMbxServerDN As String = CType(targetRecipient.AdditionalProperties.Item("TargetSysMbxServerDN"), String)

        Return _MapiClass.TargetMailboxReady(tMbx, targetSysMbxServer, targetSysMbxServerDN, CType(targetRecipient.AdditionalProperties.Item("TargetSysMbxDN"), String), inlineCreds)
    End Function

    ''' <summary>
    ''' Turns a failed target-mailbox test into a RunState, and always sets shouldReturn to True
    ''' before leaving. Failures in known MAPI calls end the migration as Failed. Any other calling
    ''' method is treated as "not ready yet" and returns TargetMailboxNotReady.
    ''' </summary>
    Private Function DoMAPI_TargetMailboxTestFail(ByVal Selection As MigrationSelection, ByVal Ret As OperationResult, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False

        ' When the ShowMapiExceptions setting equals 1, the raw MAPI error is first logged as
        ' non-fatal, before the fatal or warning event below.
        If HelperClass.ObtainAppSetting("ShowMapiExceptions", HelperClass.AppSettingType.AppSettingString, "Control", False, "") = 1 Then
            ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, False)
        End If

        ' The method name is lower-cased, so matching ignores case: "SaveChanges" and
        ' "savechanges" take the same branch.
        Select Case Ret.CallingMethod.ToLower
            Case "createnewmessage", "systemattendantprofile"
                ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, True)
                shouldReturn = True
                Return RunState.Failed
            Case "createmessage"
                ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, True)
                shouldReturn = True
                Return RunState.Failed
            Case "createsubfolder"
                ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, True)
                shouldReturn = True
                Return RunState.Failed
            Case "savechanges"
                '2013/01/30 Although MergeNewUserAttribute can cause the failure, logging the exception here using the
                'original error message it will make troubleshooting easier. Messages should not contain merge tags
                ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, True)
                shouldReturn = True
                Return RunState.Failed
            Case "setproperty"
                ErrorEvent(Selection, Ret.ResultMessage, Ret.OperationException, True)
                shouldReturn = True
                Return RunState.Failed
            Case Else
                ' Unknown calling methods count as a mailbox that is not ready. Only a warning is
                ' raised, and the MAPI engine is disposed.
                WarningEvent(Selection, Ret.ResultMessage, 200)
                'We need to dispose current MapiMigration class instance and set it as Nothing so that a new instance is created in Dodata Migration
                Try
                    ' Dispose errors are swallowed so a broken engine still yields
                    ' TargetMailboxNotReady.
                    _MapiClass.Dispose()
                Catch ex As Exception
                End Try

                shouldReturn = True
                Return RunState.TargetMailboxNotReady
        End Select
    End Function


    ''' <summary>
    ''' Sets the MAPI copy filters and returns two results through ByRef parameters: lowerDate, the
    ''' age cutoff, and migrateMessages, whether to copy messages at all. Both are left unchanged
    ''' unless an age restriction applies.
    ''' </summary>
    Private Sub DoMAPI_InitializeRestrictions(ByRef lowerDate As Date, ByRef migrateMessages As Boolean)
        ' - Always Copy Default Message Types is on
        ' - Never migrate items more than xx days old.
        _MapiClass.CopyDefaultMessageTypes = True
        ' Date.MinValue is the earliest possible date, so this engine property sets no age cutoff.
        ' Any cutoff is returned to the caller through lowerDate instead.
        _MapiClass.GetNewMessagesAfterThisDate = [Date].MinValue

        ' - Copy 100% of the Contents in each Folder.
        _MapiClass.CopyXPercentOfEachFolder = 1.0F

        ' Only the first selection in the package is checked. When it is in the hybrid-created
        ' state, neither the type filter nor the age filter is applied.
        If _MigrationPackage.MigrationSelections(0).MigratedState.CurrentState <> Ellerix.TORRADORCommon.EnumAndConstant.MigrationState.MailboxCreatedOnHybridTargetAndRiused Then
            ' With EnableSpecificMessageTypeCopyOnly set, copying is limited to the classes listed
            ' in MessageClassesAlwaysCopied, read as a string array.
            If CBool(HelperClass.ObtainAppSetting("EnableSpecificMessageTypeCopyOnly", HelperClass.AppSettingType.AppSettingConfigurationSection, "Control", False, "")) Then
                _MapiClass.CopySpecificMessageTypesOnly = True
                _MapiClass.OnlyCopyMessagesOfTheseTypes = CType(HelperClass.ObtainAppSetting("MessageClassesAlwaysCopied", HelperClass.AppSettingType.AppSettingStringArray, "Control", False, ""), String())
            End If

            If _MigrationPackage.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays = True Then
                ' -1 days means no messages at all: migrateMessages and default-type copying are
                ' both turned off, and the method exits without setting lowerDate.
                If _MigrationPackage.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays = -1 Then
                    migrateMessages = False
                    _MapiClass.CopyDefaultMessageTypes = False
                    Return
                Else
                    ' The cutoff counts back from today's date at midnight. For example, 90 days
                    ' gives a lowerDate exactly 90 days before today.
                    lowerDate = Today.Date.AddDays(-_MigrationPackage.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays)
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Maps a list of default folder names to the cultures that use them. Each key is ten names
    ''' joined by semicolons, in the order Calendar;Contacts;Drafts;Deleted Items;Inbox;Notes;Sent
    ''' Items;Outbox;Journal;Tasks. Each value lists culture names with a comma before and after
    ''' every name. The table is built once, then returned from the shared cache.
    ''' </summary>
    Private Shared Function GetCultureTable() As Dictionary(Of String, String)
        'Yes, hard code these in. The CultureInfo class is exceptionally poorly organized and finding a defaultCultural
        'name by only passing the folder names is not possible; however, we need to figure out the source defaultCultural and
        'prebuild a target folder structure in the alternate language defaultCultural. If it can be done, please send me the code, else the below is GTG.
        If _culturesHashTable IsNot Nothing Then Return _culturesHashTable

        ' Dictionary indexer assignment adds a key or replaces an existing one, so a repeated key
        ' keeps only its last culture list.
        Dim d As New Dictionary(Of String, String)

        ' Every value has a comma at both ends, so a search for ",culture," matches only a whole
        ' culture name and never part of a longer one.
        d("Kalender;Kontaktar;Kladdar;Sletta element;Innboks;Notat;Sende element;Utboks;Journal;Oppgåver") = ",nn-NO,"

        d("Календар;Контакти;Радне верзије;Избрисане ставке;Пријемно поштанско сандуче;Напомене;Послате ставке;Отпремно поштанско сандуче;Дневник;Задаци") =
                ",sr-Cyrl-BA,sr-Cyrl-ME,sr-Cyrl-CS,sr-Cyrl-RS,"

        d("Calendrier;Contacts;Brouillons;Éléments supprimés;Boîte de réception;Notes;Éléments envoyés;Boîte d'envoi;Journal;Tâches") =
                ",fr-CA,fr-CH,fr-LU,fr-FR,fr-BE,fr-MC,"

        d("Takvim;Kişiler;Taslaklar;Silinmiş Öğeler;Gelen Kutusu;Notlar;Gönderilmiş Öğeler;Giden Kutusu;Günlük;Görevler") =
                ",tr-TR,"

        d("Egutegia;Kontaktuak;Zirriborroak;Ezabatutakoak;Sarrerako ontzia;Oharrak;Bidalitakoak;Irteerako ontzia;Egunkaria;Atazak") =
                ",eu-ES,"

        d("Kalender;Kontakter;Kladder;Slettet post;Indbakke;Noter;Sendt post;Udbakke;Journal;Opgaver") =
                ",da-DK,"

        d("کیلنڈر;‏‏رابطے;مسودے;حذف شدہ آئٹمز;ان باکس;نوٹس;بھیجی گئی آئٹمز;آؤٹ باکس;جرنل;ٹاسکس") =
                ",ur-PK,"

        d("Naptár;Névjegyek;Piszkozatok;Törölt elemek;Beérkezett üzenetek;Feljegyzések;Elküldött elemek;Kimenő levelek;Napló;Feladatok") =
                ",hu-HU,"

        d("Lịch;Danh bạ;Bản nháp;Mục đã xóa bỏ;Hộp thư đến;Ghi chú;Mục đã Gửi;Hộp thư đi;Nhật ký;Tác vụ") =
                ",vi-VN,"

        d("일정;연락처;임시 보관함;지운 편지함;받은 편지함;메모;보낸 편지함;보낼 편지함;업무 일지;작업") =
                ",ko-KR,"

        d("Kalendar;Kenalan;Draf;Item Terpadam;Peti Masuk;Nota;Item Hantar;Peti Keluar;Jurnal;Tugas") =
                ",ms-MY,ms-BN,"

        d("Kalendář;Kontakty;Koncepty;Odstraněná pošta;Doručená pošta;Poznámky;Odeslaná pošta;Odchozí pošta;Deník;Úlohy") =
                ",cs-CZ,"

        d("Dagbók;Tengiliðir;Drög;Eydd atriði;Innhólf;Athugasemdir;Sendur póstur;Úthólf;Færslubók;Verk") =
                ",is-IS,"

        d("Calendario;Contatti;Bozze;Posta eliminata;Posta in arrivo;Note;Posta inviata;Posta in uscita;Journal;Attività") =
                ",it-CH,it-IT,"

        ' Many cultures share the English folder names, so they all map to this single key.
        d("Calendar;Contacts;Drafts;Deleted Items;Inbox;Notes;Sent Items;Outbox;Journal;Tasks") =
                ",en-US,lb-LU,ps-AF,fo-FO,sa-IN,sma-NO,ti-ET,ga-IE,en-IE,ku-Arab-IQ,iu-Latn-CA,moh-CA,iu-Cans-CA,en-AU,hy-AM,chr-Cher-US,sd-Arab-PK,lo-LA,en-IN,quz-EC,bs-Latn-BA,ne-NP,en-BZ,en-GB,en-ZW,ha-Latn-NG,mn-MN,se-SE,gd-GB,km-KH,tn-BW,tzm-Latn-DZ,ti-ER,az-Cyrl-AZ,ka-GE,tt-RU,syr-SY,tzm-Tfng-MA,dv-MV,xh-ZA,ug-CN,oc-FR,haw-US,bo-CN,wo-SN,en-CA,uz-Cyrl-UZ,en-TT,bn-BD,mt-MT,sma-SE,ig-NG,en-MY,nso-ZA,gsw-FR,bs-Cyrl-BA,se-FI,en-ZA,en-JM,kok-IN,tn-ZA,sah-RU,mi-NZ,qut-GT,zu-ZA,hsb-DE,af-ZA,ba-RU,as-IN,tg-Cyrl-TJ,en-US,sms-FI,ff-Latn-SN,az-Latn-AZ,smn-FI,pa-IN,rm-CH,smj-NO,ii-CN,uz-Latn-UZ,smj-SE,pa-Arab-PK,quz-PE,en-SG,co-FR,yo-NG,se-NO,fy-NL,br-FR,quz-BO,en-PH,sq-AL,si-LK,rw-RW,prs-AF,mn-Mong-CN,kl-GL,be-BY,en-NZ,tk-TM,ky-KG,arn-CL,mk-MK,dsb-DE,en-029,"

        d("Kalendaryo;Mga Contact;Mga Draft;Mga Tinanggal na Item;Inbox;Mga Tala;Mga Ipinadalang Item;Outbox;Journal;Mga Gawain") =
                ",fil-PH,"

        d("క్యాలెండర్;పరిచయాలు;డ్రాఫ్ట్‌లు;తొలగించిన అంశాలు;ఇన్‌బాక్స్;గమనికలు;పంపిన అంశా‌లు;అవుట్‌బాక్స్;జర్నల్;విధులు") =
                ",te-IN,"

        d("Calendario;Contactos;Esbozos;Elementos eliminados;Caixa de entrada;Notas;Elementos enviados;Caixa de saída;Diario;Tarefas") =
                ",gl-ES,"

        d("Kalenda;Wasiliani;Miswadajaribio;Vipengee Vilivyofutwa;Kikasha pokezi;Vidokezi;Vipengee Vilivyotumwa;Kikasha toezi;Gazeti;Kazi") =
                ",sw-KE,"

        d("Kalender;Kontak;Konsep;Item Dihapus;Kotak Masuk;Catatan;Item Terkirim;Kotak Keluar;Jurnal;Tugas") =
                ",id-ID,"

        d("दिनदर्शिका;संपर्क;मसुदे;हटविलेले आयटम;इनबॉक्‍स;नोट्स;प्रेषित आयटम;आउटबॉक्स;जर्नल;कार्ये") =
                ",mr-IN,"

        d("Calendário;Contatos;Rascunhos;Itens Excluídos;Caixa de Entrada;Anotações;Itens Enviados;Caixa de Saída;Journal;Tarefas") =
                ",pt-BR,"

        d("Календар;Контакти;Чернови;Изтрити елементи;Входящи;Бележки;Изпратени елементи;Изходящи;Дневник;Задачи") =
                ",bg-BG,"

        d("Ημερολόγιο;Επαφές;Πρόχειρα;Διαγραμμένα;Εισερχόμενα;Σημειώσεις;Απεσταλμένα;Εξερχόμενα;Χρονικό;Εργασίες") =
                ",el-GR,"

        d("Kalendar;Kontakti;Radne verzije;Izbrisane stavke;Prijemno poštansko sanduče;Napomene;Poslate stavke;Otpremno poštansko sanduče;Dnevnik;Zadaci") =
                ",sr-Latn-CS,sr-Latn-ME,sr-Latn-RS,sr-Latn-BA,"

        d("行事曆;連絡人;草稿;刪除的郵件;收件匣;記事;寄件備份;寄件匣;日誌;工作") =
                ",zh-TW,zh-HK,zh-MO,"

        d("Calendari;Contactes;Esborranys;Elements suprimits;Safata d'entrada;Notes;Elements enviats;Safata de sortida;Diari;Tasques") =
                ",ca-ES,ca-ES-valencia,"

        d("ปฏิทิน;ที่ติดต่อ;แบบร่าง;รายการที่ถูกลบ;กล่องจดหมายเข้า;บันทึกย่อ;รายการที่ส่ง;กล่องจดหมายออก;บันทึกข้อความ ;งาน") =
                ",th-TH,"

        d("Kalendarz;Kontakty;Wersje robocze;Elementy usunięte;Skrzynka odbiorcza;Notatki;Elementy wysłane;Skrzynka nadawcza;Dziennik;Zadania") =
                ",pl-PL,"

        d("കലണ്ടര്‍;സമ്പർക്കങ്ങൾ;ഡ്രാഫ്റ്റുകള്‍;ഇല്ലാതാക്കിയ ഇനങ്ങൾ;ഇന്‍‌‌ബോക്‌സ്;കുറിപ്പുകള്‍;അയച്ച ഇനങ്ങള്‍;ഔട്ട്‌ബോക്‌സ്;ജേര്‍ണല്‍;ചുമതലകൾ") =
                ",ml-IN,"

        d("予定表;連絡先;下書き;削除済みアイテム;受信トレイ;メモ;送信済みアイテム;送信トレイ;ジャーナル;タスク") =
                ",ja-JP,"

        d("Calendr;Cysylltiadau;Drafftiau;Dilëwyd;Blwch Derbyn;Nodiadau;Anfonwyd;Blwch Anfon;Dyddlyfr;Tasgau") =
                ",cy-GB,"

        d("કૅલેન્ડર;સંપર્કો;રૂપરેખાઓ;હટાવેલ આઇટમ્સ;ઇનબૉક્સ;નોંધ;મોકલેલ આઇટમ્સ;આઉટબૉક્સ;જર્નલ;કાર્યો") =
                ",gu-IN,"

        d("Koledar;Stiki;Osnutki;Izbrisano;Prejeto;Opombe;Poslano;Odpošlji;Dnevnik;Opravila") =
                ",sl-SI,"

        d("የቀን መቁጠሪያ;እውቂያዎች;ረቂቆች;የተሰረዙ ንጥል ነገሮቸች;የገቢ መልእክት ሳጥን;ማስታወሻዎች;የተላኩ ንጥል ነገሮች;የወጭ ሳጥን;ጆርናል;ተግባራት") =
                ",am-ET,"

        d("تقویم;مخاطبین;پیش نویس ها;موارد حذف شده;صندوق دریافت;یادداشت ها;موارد ارسال شده;صندوق ارسال;روزنامه نویسی;کارها") =
                ",fa-IR,"

        d("Күнтізбе;Контактілер;Жоба жазбалар;Жойылған элементтер;Кіріс;Ескертулер;Жіберілген элементтер;Шығыс;Журнал;Тапсырмалар") =
                ",kk-KZ,"

        d("ಕ್ಯಾಲೆಂಡರ್;ಸಂಪರ್ಕಗಳು;ಡ್ರಾಫ್ಟ್‌ಗಳು;ಅಳಿಸಿದ ಐಟಂಗಳು;ಇನ್‌ಬಾಕ್ಸ್;ಟಿಪ್ಪಣಿಗಳು;ಕಳುಹಿಸಿದ ಐಟಂಗಳು;ಔಟ್‌ಬಾಕ್ಸ್;ಜರ್ನಲ್;ಕಾರ್ಯಗಳು") =
                ",kn-IN,"

        d("ক্যালেন্ডার;পরিচিতিসমূহ;খসড়াগুলি;বিলোপ করা আইটেমগুলি;ইনবক্স;নোটস;প্রেরণ করা আইটেমগুলি;আউটবক্স;পত্রিকা;কার্যসমূহ") =
                ",bn-IN,"

        d("Календарь;Контакты;Черновики;Удаленные;Входящие;Заметки;Отправленные;Исходящие;Журнал;Задачи") =
                ",ru-RU,"

        d("Calendario;Contactos;Borradores;Elementos eliminados;Bandeja de entrada;Notas;Elementos enviados;Bandeja de salida;Diario;Tareas") =
                ",es-CR,es-PR,es-PY,es-EC,es-HN,es-PE,es-AR,es-GT,es-CL,es-PA,es-VE,es-SV,es-NI,es-US,es-MX,es-CO,es-UY,es-BO,es-ES,es-DO,"

        d("Kalendar;Kontakti;Skice;Izbrisane stavke;Ulazna pošta;Bilješke;Poslane stavke;Poslana pošta;Dnevnik;Zadaci") =
                ",hr-HR,hr-BA,"

        d("Calendário;Contactos;Rascunhos;Itens Eliminados;Caixa de Entrada;Notas;Itens Enviados;A Enviar;Diário;Tarefas") =
                ",pt-PT,"

        d("Calendar;Contacte;Schiţe;Elemente şterse;Inbox;Note;Elemente trimise;Outbox;Jurnal;Activităţi") =
                ",ro-RO,"

        d("Agenda;Contactpersonen;Concepten;Verwijderde items;Postvak IN;Notities;Verzonden items;Postvak UIT;Logboek;Taken") =
                ",nl-BE,nl-NL,"

        d("Kalendár;Kontakty;Koncepty;Odstránené položky;Doručená pošta;Poznámky;Odoslaná pošta;Pošta na odoslanie;Denník;Úlohy") =
                ",sk-SK,"

        d("நாள்காட்டி;தொடர்புகள்;வரைவுகள்;நீக்கியவை;இன்பாக்ஸ்;குறிப்புகள்;அனுப்பியவை;அவுட்பாக்ஸ்;குறிப்பேடு;பணிகள்") =
                ",ta-LK,ta-IN,"

        d("Kalender;Kontakte;Entwürfe;Gelöschte Elemente;Posteingang;Notizen;Gesendete Elemente;Postausgang;Journal;Aufgaben") =
                ",de-LI,de-DE,de-AT,de-LU,de-CH,"

        d("Kalendārs;Kontaktpersonas;Melnraksti;Izdzēstie vienumi;Iesūtne;Piezīmes;Nosūtītie vienumi;Izsūtne;Žurnāls;Uzdevumi") =
                ",lv-LV,"

        d("التقويم;جهات الاتصال;المسودات;العناصر المحذوفة;علبة الوارد;الملاحظات;العناصر المرسلة;علبة الصادر;دفتر يومية;المهام") =
                ",ar-YE,ar-AE,ar-OM,ar-QA,ar-TN,ar-SY,ar-LY,ar-KW,ar-SA,ar-IQ,ar-JO,ar-EG,ar-DZ,ar-BH,ar-MA,ar-LB,"

        d("କ୍ୟାଲେଣ୍ଡର;ସଂପର୍କଗୁଡିକ;ଡ୍ରାଫ୍ଟଗୁଡିକ;ବିଲୋପିତ ଆଇଟମ୍;ଇନ୍‌ବକ୍ସ;ନୋଟଗୁଡିକ;ପ୍ରେରିତ ଆଇଟମସମୂହ;ଆଉଟବକ୍ସ;ଜର୍ନାଲ;ଟାସ୍କଗୁଡିକ") =
                ",or-IN,"

        d("Календар;Контакти;Чернетки;Видалені;Вхідні;Нотатки;Надіслані;Вихідні;Журнал;Завдання") =
                ",uk-UA,"

        d("日历;联系人;草稿;已删除邮件;收件箱;便笺;已发送邮件;发件箱;日记;任务") =
                ",zh-CN,zh-SG,"

        d("Kalendorius;Kontaktai;Juodraščiai;Panaikinta;Gauta;Pastabos;Išsiųsta;Siunčiama;Žurnalas;Užduotys") =
                ",lt-LT,"

        d("Kalender;Kontaktid;Mustandid;Kustutatud üksused;Sisendkaust;Märkused;Saadetud üksused;Väljundkaust;Päevik;Ülesanded") =
                ",et-EE,"

        d("Kalender;Kontakter;Utkast;Borttagna objekt;Inkorg;Anteckningar;Skickat;Utkorg;Journal;Uppgifter") =
                ",sv-SE,sv-FI,"

        d("לוח שנה;אנשי קשר;טיוטות;פריטים שנמחקו;‏‏תיבת דואר נכנס;הערות;‏‏פריטים שנשלחו;‏‏תיבת דואר יוצא;‏‏יומן;משימות") =
                ",he-IL,"

        d("Kalender;Kontakter;Kladd;Slettede elementer;Innboks;Notater;Sendte elementer;Utboks;Journal;Oppgaver") =
                ",nb-NO,"

        d("Kalenteri;Yhteystiedot;Luonnokset;Poistetut;Saapuneet;Huomautukset;Lähetetyt;Lähtevät;Loki;Tehtävät") =
                ",fi-FI,"

        d("कैलेंडर;संपर्क;ड्राफ्ट्स;हटाए गए आइटम;इनबॉक्स;नोट्स;भेजे गए आइटम;आउटबॉक्स;जर्नल;कार्य") =
                ",hi-IN,"

        ' Administrators can add or extend entries in the Control\FolderLanguages registry
        ' container. Each value name there is a culture, and its data is a list of ten-name folder
        ' strings.
        Dim langSettings As Microsoft.Win32.RegistryKey = HelperClass.GetAppSettingContainerFromRegistry("Control\FolderLanguages", False, "")


        For Each s As String In langSettings.GetValueNames()
            ' A missing value yields an empty array. The data is cast straight to String(), so
            ' values are expected to be multi-string registry values.
            Dim ls As String() = DirectCast(langSettings.GetValue(s, New String() {}), String())
            For Each lv As String In ls
                ' Entries without exactly ten semicolon-separated names are ignored.
                If lv.Split(";"c).Length <> 10 Then
                    'Not enough defaultCultural names specified
                ElseIf d.ContainsKey(lv) Then
                    ' A culture is appended to an existing key only if it is not listed yet,
                    ' compared without regard to case. For example, fo-FO added to the Danish key
                    ' turns ",da-DK," into ",da-DK,fo-FO,". Adding it a second time changes
                    ' nothing.
                    If d(lv).IndexOf(String.Format(",{0},", s), StringComparison.OrdinalIgnoreCase) = -1 Then
                        d(lv) &= s & ","
                    End If
                Else
                    ' A new key gets the same comma framing as the hard-coded entries, so lookups
                    ' treat both kinds alike.
                    d(lv) = "," & s & ","
                End If
            Next
        Next

        ' The cache is set only after registry entries are merged, so later calls reuse the
        ' combined table and do not read the registry again.
        _culturesHashTable = d
        Return d
    End Function


End Class
