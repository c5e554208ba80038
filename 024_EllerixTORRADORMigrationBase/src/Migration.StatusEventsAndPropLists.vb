' Reports migration progress and warnings, and reads the directory property lists the migration
' works with. StatusEvent and the selection-aware WarningEvent build an event log message from the
' task ID, the status text and the source and target recipients, then raise Migration_Progress or
' Migration_Error so listeners see the same status. The property-list readers share one pattern:
' while the PopulateRegistry flag is 1 they seed a stored setting that still holds the "XXX"
' placeholder with the built-in list. They then take either the stored or the built-in list and
' turn it into an ArrayList. ResetRegistryPopulateKey clears that flag, which stops the seeding.
Imports System.DirectoryServices
Imports System.IO
Imports System.Timers
Imports System.Runtime.InteropServices
Imports Ellerix.Mapi.Utilities.Threading
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.ExceptionsAndErrorcodes
Imports Ellerix.TORRADORCommon.RegistryAsDBsql
Imports Ellerix.TORRADORCommon.OpticsHelper
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.OpticsHelper.Optics
Imports Ellerix.TORRADORCommon.DomainObjects.Recipient
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
Imports Ellerix.TORRADORCommon.MigrationEventStatus
Imports Ellerix.Mapi.Objects
Imports Ellerix.TORRADORCommon.MigrationMode

Partial Public Class Migration
    Implements IDisposable

    Public Event Migration_Progress As Migration_ProgressEventHandler

    ''' <summary>
    ''' Logging and event raising are independent steps. A failure in either is added to _Exceptions
    ''' and never reaches the caller. An EventID of 200 maps to the Normal status type.
    ''' </summary>
    Private Sub StatusEvent(ByVal selection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection, ByVal status As String, ByVal RaiseEvt As Boolean, Optional ByVal EventID As Integer = 200, Optional ByVal ExtendedData As Object = Nothing)
        ' An ID whose decimal text starts with "99" (for example 99, 990 or 9901) skips the log
        ' write but can still raise the event below. The IDs 909 and 9023 do not match this prefix
        ' and are logged.
        If Not EventID.ToString().StartsWith("99") Then
            Try
                Dim logmsg As String = String.Empty
                ' The message is built only when the application log is installed and present, so
                ' nothing is written or recorded otherwise.
                If _ApplicationLogInstalled AndAlso _ApplicationLog IsNot Nothing Then
                    logmsg = Ellerix.TORRADORCommon.EnumAndConstant.STR_TaskID & _TaskID & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                    ' The case-insensitive Contains only decides whether to try the swap. Replace
                    ' changes just the exact spelling "Ellerix", so "ELLERIX" passes the test but
                    ' stays as it is.
                    If (Ellerix.TORRADORCommon.EnumAndConstant.GetOEMStatus AndAlso (status.ToLower.Contains("ellerix"))) Then
                        status = status.Replace("Ellerix", Ellerix.TORRADORCommon.EnumAndConstant.strOEMName)
                    End If
                    logmsg = logmsg & status & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                    logmsg = logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_EventAppliesTo & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                    ' The display name is added only when it is non-empty. The source DN and
                    ' target DN are always appended, even when they are empty.
                    If Not selection.SourceRecipient.DisplayName = String.Empty Then
                        logmsg = logmsg & selection.SourceRecipient.DisplayName & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                    End If
                    logmsg = logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_SourceUser & selection.SourceRecipient.DN & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                    logmsg = String.Copy(logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_TargetUser & selection.TargetRecipient.TargetDN & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace)

                    Try
                        ' The first attempt passes the event category. If that throws, the same
                        ' entry is written again without a category.
                        Ellerix.TORRADORCommon.Logger.Write(logmsg, EventLogEntryType.Information, EventID, CShort(_EventCategoryID), _ApplicationLog)

                    Catch ex As Exception
                        Try
                            Ellerix.TORRADORCommon.Logger.Write(logmsg, EventLogEntryType.Information, EventID, _ApplicationLog)
                        Catch ex1 As Exception
                            ' Only a failure of the category-less retry is kept. The first failure
                            ' is dropped.
                            _Exceptions.Add(ex1)
                        End Try
                    End Try
                    logmsg = String.Empty
                End If

            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
        End If

        Try
            ' This block runs even for "99" IDs, so a caller can raise a progress event without a
            ' log entry.
            If RaiseEvt Then
                Dim evt As New MigrationEventStatus
                evt.HasError = False
                ' These fields are read from selection with no null check, so selection must be
                ' set whenever RaiseEvt is True.
                evt.User_Details.UserDisplayName = String.Copy(selection.SourceRecipient.DisplayName)
                evt.User_Details.UserSourceDN = String.Copy(selection.SourceRecipient.DN)
                evt.Status = String.Copy(status)
                ' Only the listed IDs get a specific status type. Every other ID, including the
                ' default 200 and the "99" range, is reported as Normal.
                Select Case EventID
                    Case 909
                        evt.StatusType = MigrationEventStatus.StatusEventType.DBBackupSuccess
                    Case 9023
                        evt.StatusType = MigrationEventStatus.StatusEventType.ExportRecordData
                    Case 9024
                        evt.StatusType = MigrationEventStatus.StatusEventType.EllerixMoved
                    Case 9025
                        evt.StatusType = MigrationEventStatus.StatusEventType.MailboxPermissionsGranted
                    Case 9026
                        evt.StatusType = MigrationEventStatus.StatusEventType.MailboxPermissionsRetracted
                    Case 9027
                        evt.StatusType = MigrationEventStatus.StatusEventType.MailboxSentItemsDeleted
                    Case 9028
                        evt.StatusType = MigrationEventStatus.StatusEventType.NicknameSet
                    Case 9029
                        evt.StatusType = MigrationEventStatus.StatusEventType.NicknameRetrieved
                    Case 9030
                        evt.StatusType = MigrationEventStatus.StatusEventType.NicknameRetracted
                    Case 9031
                        evt.StatusType = MigrationEventStatus.StatusEventType.EnableMapi
                    Case 9032
                        evt.StatusType = MigrationEventStatus.StatusEventType.EnableAlias
                    Case 9033
                        evt.StatusType = MigrationEventStatus.StatusEventType.ManualRenameFolderPermission
                    Case 5656
                        evt.StatusType = MigrationEventStatus.StatusEventType.ManualSourceRemove
                    Case Else
                        evt.StatusType = MigrationEventStatus.StatusEventType.Normal
                End Select

                If ExtendedData IsNot Nothing Then
                    If TypeOf ExtendedData Is Hashtable Then
                        ' The "eventtype" key is written into the caller's own table, so the
                        ' caller sees it too. The handlers receive a clone taken after the key is
                        ' written, so both tables carry the ID.
                        ExtendedData("eventtype") = EventID
                    End If
                    evt.Tag = DirectCast(ExtendedData, Hashtable).Clone()
                End If

                ' The handlers run before the next line. Clearing User_Details afterwards leaves
                ' them only the values they read during the call.
                RaiseEvent Migration_Progress(evt)
                evt.User_Details = Nothing
                evt = Nothing
            End If
        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a warning entry straight to _ApplicationLog, without the installed check that the
    ''' other overload makes. The selection-aware overload uses this one to write its composed
    ''' message.
    ''' </summary>
    Private Sub WarningEvent(ByVal status As String, Optional ByVal eventID As Integer = 200)
        Try

            If (Ellerix.TORRADORCommon.EnumAndConstant.GetOEMStatus AndAlso (status.ToLower.Contains("ellerix"))) Then
                status = status.Replace("Ellerix", Ellerix.TORRADORCommon.EnumAndConstant.strOEMName)
            End If
            Ellerix.TORRADORCommon.Logger.Write(status, EventLogEntryType.Warning, eventID, _ApplicationLog)
        Catch ex As Exception
            ' A failed write is appended to UnhandledExceptions.txt in the application folder.
            ' Each line carries a sortable ("s") timestamp and the process name, and the exception
            ' is also kept in _Exceptions.
            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: Migration.WarningEvent" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
            _Exceptions.Add(ex)
        End Try
    End Sub

    Private Sub WarningEvent(ByVal selection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection, ByVal status As String, Optional ByVal eventID As Integer = 200)
        Try

            ' A status that begins with "ellerix database checks", in any letter case, is dropped
            ' with no log entry and no event; every other status is handled. The prefix is tested
            ' before any OEM name substitution.
            If status.IndexOf("ellerix database checks", System.StringComparison.OrdinalIgnoreCase) <> 0 Then

                ' The event below is raised even when no log is installed. In that case the OEM
                ' swap is skipped, so the event text keeps "Ellerix".
                If _ApplicationLogInstalled AndAlso _ApplicationLog IsNot Nothing Then
                    Try
                        Dim logmsg As String = Ellerix.TORRADORCommon.EnumAndConstant.STR_TaskID & _TaskID & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                        If (Ellerix.TORRADORCommon.EnumAndConstant.GetOEMStatus AndAlso (status.ToLower.Contains("ellerix"))) Then
                            status = status.Replace("Ellerix", Ellerix.TORRADORCommon.EnumAndConstant.strOEMName)
                        End If
                        logmsg = logmsg & status & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                        ' Unlike StatusEvent, this overload accepts Nothing for selection and then
                        ' logs only the task ID and the status.
                        If selection IsNot Nothing Then
                            logmsg = logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_EventAppliesTo & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                            If Not selection.SourceRecipient.DisplayName = String.Empty Then
                                logmsg = logmsg & selection.SourceRecipient.DisplayName & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                            End If
                            logmsg = logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_SourceUser & selection.SourceRecipient.DN & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                            logmsg = logmsg & Ellerix.TORRADORCommon.EnumAndConstant.STR_TargetUser & selection.TargetRecipient.TargetDN & Ellerix.TORRADORCommon.EnumAndConstant.EvtLogSpace
                        End If
                        ' The composed message is passed to the status-only overload. That
                        ' overload repeats the OEM check on the whole text and writes it as a
                        ' Warning entry.
                        WarningEvent(logmsg, eventID)

                    Catch ex As Exception
                        _Exceptions.Add(ex)
                    End Try
                End If

                ' Warnings go to listeners through Migration_Error, typed as UserWarning, together
                ' with CancelMigration. They do not go through Migration_Progress.
                Dim evt As New MigrationEventStatus
                evt.HasError = False
                If selection IsNot Nothing Then
                    evt.User_Details.UserDisplayName = String.Copy(selection.SourceRecipient.DisplayName)
                    evt.User_Details.UserSourceDN = String.Copy(selection.SourceRecipient.DN)
                End If
                evt.Status = String.Copy(status)
                evt.StatusType = MigrationEventStatus.StatusEventType.UserWarning
                evt.HasExtendedData = False
                RaiseEvent Migration_Error(evt, CancelMigration)
            End If
        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the comma-separated list of properties to reset. It returns Nothing if anything
    ''' throws or if the chosen list has no non-empty entries; nothing is recorded in that case,
    ''' because the method is Shared.
    ''' </summary>
    Public Shared Function GetEXResetProps(ByVal IsOem As Boolean) As ArrayList
        Dim AL As ArrayList = Nothing
        Dim ADProps As String = String.Empty
        Try
            Try
                ' Seeding: while PopulateRegistry is 1 and the stored value is still "XXX", the
                ' built-in list is written in its place. Any failure here is ignored so that
                ' reading can go on.
                If ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 AndAlso ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_ExRestProps, HelperClass.AppSettingType.StringSetting, "Control", False, "") = "XXX" Then
                    PersistAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_ExRestProps, EnumAndConstant.Props_ResetExchange, False, "")
                End If
            Catch

            End Try
            ' When the registry switch is not 1, the stored value is never read and the built-in
            ' list is used.
            If HelperClass.ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_UseExRestPropsFromRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                ADProps = CStr(ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_ExRestProps, HelperClass.AppSettingType.StringSetting, "Control", False, ""))
                If ADProps = "XXX" Then
                    ADProps = EnumAndConstant.Props_ResetExchange
                End If
            Else
                ADProps = EnumAndConstant.Props_ResetExchange
            End If
            ' RemoveEmptyEntries drops only zero-length pieces. For example, "a, ,b,,c" splits to
            ' "a", " ", "b", "c", and trimming then yields "a", "", "b", "c".
            Dim propl() As String = ADProps.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            If propl IsNot Nothing AndAlso propl.Length > 0 Then
                Dim AL2 As New Collections.ArrayList
                For prop = 0 To propl.Length - 1
                    AL2.Add(propl(prop).Trim())
                Next
                If AL2 IsNot Nothing Then
                    AL = AL2
                End If
            End If
        Catch ex As Exception
            AL = Nothing
        End Try
        Return AL
    End Function

    ''' <summary>
    ''' Setting PopulateRegistry to 0 ends the seeding step in every property reader here.
    ''' Placeholders that have already been replaced stay as they are.
    ''' </summary>
    Private Sub ResetRegistryPopulateKey()
        Try
            Try
                If ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                    PersistAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, 0, False, "")
                End If
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try

        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same seed, then choose, then fall back pattern as GetEXResetProps. Parsing
    ''' is done by ParseDirProps rather than a comma split, and failures are kept in _Exceptions
    ''' before Nothing is returned.
    ''' </summary>
    Private Function GetExchange55Props() As ArrayList
        Dim AL As ArrayList = Nothing
        Dim ADProps As String = String.Empty
        Try
            Try
                If ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 AndAlso ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultEx55Props, HelperClass.AppSettingType.StringSetting, "Control", False, "") = "XXX" Then
                    PersistAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultEx55Props, Ellerix.TORRADORCommon.EnumAndConstant.Props_E55ExProps, False, "")
                End If
            Catch

            End Try
            ' UseExPropsFromRegistry is also the switch in GetExchangeProps, so one setting
            ' decides the source for both lists.
            If HelperClass.ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_UseExPropsFromRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                ADProps = CStr(ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultEx55Props, HelperClass.AppSettingType.StringSetting, "Control", False, ""))
                If ADProps = "XXX" Then
                    ADProps = EnumAndConstant.Props_E55ExProps
                End If
            Else
                ADProps = EnumAndConstant.Props_E55ExProps
            End If
            Try
                AL = EllerixADHelperClass.EllerixADHelper.ParseDirProps(ADProps)
            Catch ex As Exception
                _Exceptions.Add(ex)
                AL = Nothing
            End Try
        Catch ex As Exception
            _Exceptions.Add(ex)
            AL = Nothing
        End Try
        Return AL
    End Function

    ''' <summary>
    ''' This reader uses the DefaultExProps setting and the Props_ExProps list. Otherwise it has the
    ''' same steps and failure handling as GetExchange55Props.
    ''' </summary>
    Private Function GetExchangeProps() As ArrayList
        Dim AL As ArrayList = Nothing
        Dim ADProps As String = String.Empty
        Try
            Try
                If ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 AndAlso ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultExProps, HelperClass.AppSettingType.StringSetting, "Control", False, "") = "XXX" Then
                    PersistAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultExProps, Ellerix.TORRADORCommon.EnumAndConstant.Props_ExProps, False, "")
                End If
            Catch ex As Exception

            End Try
            If HelperClass.ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_UseExPropsFromRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                ADProps = CStr(ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_DefaultExProps, HelperClass.AppSettingType.StringSetting, "Control", False, ""))
                If ADProps = "XXX" Then
                    ADProps = EnumAndConstant.Props_ExProps
                End If
            Else
                ADProps = EnumAndConstant.Props_ExProps
            End If

            Try
                AL = EllerixADHelperClass.EllerixADHelper.ParseDirProps(ADProps)
            Catch ex As Exception
                _Exceptions.Add(ex)
                AL = Nothing
            End Try
        Catch ex As Exception
            _Exceptions.Add(ex)
            AL = Nothing
        End Try
        Return AL
    End Function


    ''' <summary>
    ''' The setting names here are written as literals rather than taken from EnumAndConstant. A
    ''' change to these names must be made in this method.
    ''' </summary>
    Private Function GetContactDisplayProps55() As ArrayList
        Dim AL As ArrayList = Nothing
        Dim ADProps As String = String.Empty
        Try
            Try
                If ObtainAppSetting(Ellerix.TORRADORCommon.EnumAndConstant.RegSetting_PopulateRegistry, HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = "1" AndAlso ObtainAppSetting("Default55ContactDisplayProps", HelperClass.AppSettingType.StringSetting, "Control", False, "") = "XXX" Then
                    PersistAppSetting("Default55ContactDisplayProps", EnumAndConstant.Props_E55ContactDefaultDisplay, False, "")
                End If
            Catch ex As Exception

            End Try
            ' A value of "XXX" falls back to the built-in contact list. Any other stored text,
            ' including an empty string, is passed to ParseDirProps as it is.
            If ObtainAppSetting("Use55ContactDisplayPropsFromRegistry", HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                ADProps = CStr(ObtainAppSetting("Default55ContactDisplayProps", HelperClass.AppSettingType.StringSetting, "Control", False, ""))
                If ADProps = "XXX" Then
                    ADProps = EnumAndConstant.Props_E55ContactDefaultDisplay
                End If
            Else
                ADProps = EnumAndConstant.Props_E55ContactDefaultDisplay
            End If
            Try
                AL = EllerixADHelperClass.EllerixADHelper.ParseDirProps(ADProps)
            Catch ex As Exception
                _Exceptions.Add(ex)
                AL = Nothing
            End Try
        Catch ex As Exception
            _Exceptions.Add(ex)
            AL = Nothing
        End Try
        Return AL
    End Function

    ''' <summary>
    ''' This reader covers contact display properties. Its flag, switch and list settings are all
    ''' named by literals, including "PopulateRegistry".
    ''' </summary>
    Private Function GetContactDisplayProps() As ArrayList
        Dim AL As ArrayList = Nothing
        Dim ADProps As String = String.Empty
        Try
            Try
                ' Equals compares the stored value to "XXX" exactly, so a value in a different
                ' letter case is not seeded.
                If ObtainAppSetting("PopulateRegistry", HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 AndAlso ObtainAppSetting("DefaultContactDisplayProps", HelperClass.AppSettingType.StringSetting, "Control", False, "").Equals("XXX") Then
                    PersistAppSetting("DefaultContactDisplayProps", EnumAndConstant.Props_ContactDefaultDisplay, False, "")
                End If
            Catch ex As Exception

            End Try
            If HelperClass.ObtainAppSetting("UseContactDisplayPropsFromRegistry", HelperClass.AppSettingType.IntegerSetting, "Control", False, "") = 1 Then
                ADProps = CStr(ObtainAppSetting("DefaultContactDisplayProps", HelperClass.AppSettingType.StringSetting, "Control", False, ""))
                ' In this reader the built-in list also replaces an empty stored value.
                If ADProps = String.Empty OrElse ADProps = "XXX" Then
                    ADProps = EnumAndConstant.Props_ContactDefaultDisplay
                End If
            Else
                ADProps = EnumAndConstant.Props_ContactDefaultDisplay
            End If
            Try
                ' A parse failure is recorded and gives Nothing, the same result as an outer
                ' failure, so callers must handle a Nothing list.
                AL = EllerixADHelperClass.EllerixADHelper.ParseDirProps(ADProps)
            Catch ex As Exception
                _Exceptions.Add(ex)
                AL = Nothing
            End Try
        Catch ex As Exception
            _Exceptions.Add(ex)
            AL = Nothing
        End Try
        Return AL
    End Function


End Class
