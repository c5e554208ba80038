' Copies a mailbox's associated (hidden) messages, folder properties and store properties from a
' source to a target. Each routine reads from the source object and filters by what the caller
' passes, merged with values from registry or app settings. It writes the matches to the target
' and reports progress and skips through DoStatusEvent. CopyMailboxProperties turns failures into
' a failed OperationResult. The other two let unhandled exceptions propagate.
Imports System.IO
Imports Mapi.NET
Imports Ellerix.TORRADORCommon
Imports System.Runtime.InteropServices
Imports Ellerix.CommonClasses.Exchange.Migration.ExchangeCore
Partial Public Class MailboxMigration
    Implements IDisposable
    ''' <summary>
    ''' Copy the Message Associated Content Table of the Source Folder to the Target Folder
    ''' </summary>
    ''' <param name="SourceFolder">The Folder from which the Associated Content Table entries are to be copied</param>
    ''' <param name="TargetFolder">The Folder to which the Associated Content Table entries are to be copied</param>
    ''' <returns>An Operation Result object representing the copy operation</returns>
    Private Function CopyAssociatedMessages(ByVal SourceFolder As Folder, ByVal TargetFolder As Folder, ByVal ParamArray IncludedMessageTypes() As String) As OperationResult
        ' Each row of the source folder's associated contents is opened and copied on its own, so
        ' a copy failure affects only that message.
        For Each mr As Wrappers.MessageRow In SourceFolder.IterateAssociatedContents
            Dim msg As Message
            ' count is declared before the Retry label, so jumping back keeps its value; with the
            ' check below, a message gets at most three open attempts, one second apart.
            Dim count As Integer = 0

            Try
Retry:
                ' A not-found error skips the row, two other errors are retried, and any other
                ' open error propagates out of the function.
                msg = SourceFolder.ItemFromID(mr.EntryID, Flags.ContainerOpenEntryFlags.Modify Or Flags.ContainerOpenEntryFlags.BestAccess)
            Catch ex As MapiException When ex.Error = &H8004010F
                Continue For
            Catch ex As MapiException When ex.Error = &H80040115 OrElse ex.Error = &H80040125
                If count < 2 Then
                    System.Threading.Thread.Sleep(1000)
                    count += 1
                    GoTo Retry
                Else
                    Throw
                End If
            End Try
            Using msg
                Dim sAllowed As String = ""
                ' sAllowed joins names and ends each with "||". For example, IncludedMessageTypes
                ' {"IPM.Rule"} plus registry value names {"IPM.Configuration.X"} give
                ' "IPM.Rule||IPM.Configuration.X||".
                If Not IncludedMessageTypes Is Nothing Then sAllowed = String.Format("{0}||", String.Join("||", IncludedMessageTypes))
                sAllowed &= String.Format("{0}||", String.Join("||", HelperClass.GetAppSettingContainerFromRegistry("MAPI\AssociatedMessageTypes", False, "").GetValueNames))
                ' If both lists are empty (for example no types passed and no registry values,
                ' giving "||||"), every associated message is copied. Otherwise the lowercased
                ' message class plus "||" is searched for as a substring of the list. A second
                ' string property is checked the same way when the message has the other tag.
                If sAllowed.Replace("||", "") = "" OrElse
                    sAllowed.ToLower.IndexOf(String.Format("{0}||", msg.MessageClass.ToLower)) >= 0 OrElse
                    (msg.HasProp(CType(&H6681001EUI, Tags), False) AndAlso sAllowed.ToLower.IndexOf(String.Format("{0}||", msg.TextProp(CType(&H65EB001E, TagTypes.Strings)).ToLower)) >= 0) Then
                    Try
                        SourceFolder.CopyItems(msg.EntryID, TargetFolder, 0, Nothing)
                        DoStatusEvent(EventTypes.CopyAssociatedMessage,
                                      $"Copied Associated of Type: {msg.MessageClass}",
                                      CancelOperations, New DictionaryEntry("messagesize", msg.MessageSize), New DictionaryEntry("messageclass", msg.MessageClass))
                    Catch ex As Exception
                        ' The registry option decides what a copy failure does. With 1 the skip is
                        ' reported; with 2 it is reported and the message is also saved as a .msg
                        ' file. Any other value drops the error and moves to the next row.
                        If HelperClass.ObtainAppSetting("MessageCopyExceptionOption", HelperClass.AppSettingType.Registry, "Control", False, "") = 1 Then
                            Dim err As Boolean = False
                            ' If the detailed report throws, for example while reading the
                            ' subject, it is sent again without details so the skip is still
                            ' recorded.
                            Try
                                DoStatusEvent(EventTypes.SkippedMessageDueToFilter, "Unable to copy the Associated Message due to an exception:  Message Skipped", err, New DictionaryEntry("messageclass", msg.MessageClass), New DictionaryEntry("messagesize", msg.MessageSize), New DictionaryEntry("messagesubject", msg.Subject))
                            Catch
                                DoStatusEvent(EventTypes.SkippedMessageDueToFilter, "Unable to copy the Associated Message due to an exception:  Message Skipped", err, Nothing)
                            End Try
                            ' If err is true after the report, the whole loop ends, yet the
                            ' function still returns a success result.
                            If err Then
                                Exit For
                            End If
                        ElseIf HelperClass.ObtainAppSetting("MessageCopyExceptionOption", HelperClass.AppSettingType.Registry, "Control", False, "") = 2 Then
                            Dim err As Boolean = False
                            Try
                                DoStatusEvent(EventTypes.SkippedMessageDueToFilter, "Unable to copy the Associated Message due to an exception:  Message Skipped", err, New DictionaryEntry("messageclass", msg.MessageClass), New DictionaryEntry("messagesize", msg.MessageSize), New DictionaryEntry("messagesubject", msg.Subject))
                            Catch
                                DoStatusEvent(EventTypes.SkippedMessageDueToFilter, "Unable to copy the Associated Message due to an exception:  Message Skipped", err, Nothing)
                            End Try
                            ' The file goes under the configured folder, then "<target display
                            ' name>-<target entry ID>\<target folder path>", and is named after
                            ' the source message's entry ID.
                            msg.ToMsgFile(Path.Combine(Path.Combine(CStr(HelperClass.ObtainAppSetting("MessageCopyExceptionMsgPath", HelperClass.AppSettingType.AppSetting, "Control", False, "")), $"{targetStore.DisplayName}-{targetStore.EntryID}\{TargetFolder.Pathname("\")}")), $"{msg.EntryID}.msg")
                            If err Then
                                Exit For
                            End If
                        End If
                    End Try
                End If
            End Using

        Next
        ' Reached when the loop ends normally or through Exit For; open errors that are not
        ' retried or skipped propagate instead.
        Return New OperationResult(True, "CopyAssociatedMessages", "The associated messages were successfully copied for the folder.", Nothing)
    End Function
    Private Function CopyFolderProperties(ByVal SourceFolder As Folder, ByVal TargetFolder As Folder, ByVal ParamArray PropertiesToCopy() As Tags) As Boolean
        ' Extra tags come from the "FolderProperties" setting; appending "" turns a missing value
        ' into an empty string before splitting.
        Dim specialCopy() As String = (HelperClass.ObtainAppSetting("FolderProperties", HelperClass.AppSettingType.AppSetting, "MAPI", False, "") & "").split("||")
        Try
            For Each tagId As Tags In PropertiesToCopy
                ' AndAlso binds tighter than OrElse. Any tag other than the two listed is copied.
                ' Either of those two is copied only when the source is not a well-known folder
                ' and the target's boolean property is false.
                If tagId <> CType(&H3001001FUI, Tags) AndAlso tagId <> CType(&H3001001EUI, Tags) OrElse Not SourceFolder.IsWellKnownFolder AndAlso Not TargetFolder.BooleanProp(CType(&H10F4000B, TagTypes.Booleans)) Then
                    Dim propValue As Wrappers.PropValue
                    ' A read failure is treated like a missing property, so the tag is skipped
                    ' rather than failing the copy.
                    Try
                        propValue = SourceFolder.Prop(tagId)
                    Catch
                        propValue = Nothing
                    End Try
                    If Not propValue Is Nothing AndAlso Not propValue.IsError Then
                        Try
                            TargetFolder.SetMultipleProps(propValue)
                        Catch ex As MAPI.NET.MapiException When ex.Error = &H8004011B
                            'Acceptable exception (can't set properties on IPM_SUBTREE)
                        Catch ex As Exception
                            Throw
                        End Try
                    End If
                End If
            Next
            ' Configured entries are applied after the caller's tags, and an error on one entry is
            ' swallowed so the remaining entries still run.
            For Each specialCopyProperty In specialCopy
                Try
                    Dim tagId As UInt32 = 0
                    ' Accepted forms are bare hex "3001001F", prefixed "0x3001001F", or a Tags
                    ' member name; anything else leaves tagId at 0.
                    If Text.RegularExpressions.Regex.IsMatch(specialCopyProperty, "^[0-9a-f]+$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                        UInt32.TryParse(specialCopyProperty, Globalization.NumberStyles.HexNumber, Nothing, tagId)
                    ElseIf Text.RegularExpressions.Regex.IsMatch(specialCopyProperty, "^0x[0-9a-f]+", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                        UInt32.TryParse(specialCopyProperty.Substring(2), Globalization.NumberStyles.HexNumber, Nothing, tagId)
                    Else
                        [Enum].TryParse(Of Tags)(specialCopyProperty, tagId)
                    End If
                    ' A zero tagId, for example from an empty entry or a failed parse, converts to
                    ' False and is skipped.
                    If tagId Then
                        ' These two tags are skipped for well-known source folders, as in the
                        ' first loop, but here the target's boolean property is not checked.
                        If tagId = CType(&H3001001FUI, Tags) OrElse tagId = CType(&H3001001EUI, Tags) Then
                            If SourceFolder.IsWellKnownFolder Then
                                Continue For
                            End If
                        End If
                        Dim propValue As Wrappers.PropValue
                        Try
                            propValue = SourceFolder.Prop(tagId)
                        Catch
                            propValue = Nothing
                        End Try
                        If Not propValue Is Nothing AndAlso Not propValue.IsError Then
                            Try
                                TargetFolder.SetMultipleProps(propValue)
                            Catch ex As MAPI.NET.MapiException When ex.Error = &H8004011B
                                'Acceptable exception (can't set properties on IPM_SUBTREE)
                            Catch ex As Exception
                                Throw
                            End Try
                        End If
                    End If
                Catch
                End Try
            Next
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function CopyMailboxProperties(ByVal source As Store, ByVal target As Store, ByVal ParamArray PropertiesToCopy() As Tags) As OperationResult
        Try
            ' StoreProperties entries must be bare hex, because UInt32.Parse with HexNumber
            ' rejects a "0x" prefix; the resulting exception makes the whole call return a failed
            ' result.
            Dim specialCopy() As String = HelperClass.ObtainAppSetting("StoreProperties", HelperClass.AppSettingType.AppSetting, "MAPI", False, "").split("||")
            ' Every readable source store property is compared against both lists, instead of
            ' reading only the requested tags.
            For Each prop As Wrappers.PropValue In source
                If Not prop Is Nothing AndAlso Not prop.IsError Then
                    Try
                        For Each tagId As Tags In PropertiesToCopy
                            ' Masking with &HFFFF0000 compares only the upper 16 bits and ignores
                            ' the low word. For example, &H3001001F and &H3001001E both match a
                            ' request for either one.
                            If (prop.PropTag.ID And &HFFFF0000) = (tagId And &HFFFF0000) Then
                                ' A property that matches in both lists is written to the target
                                ' twice.
                                target.SetMultipleProps((prop.PropTag, prop.Value(False)))
                                DoStatusEvent(EventTypes.MailboxPropertyCopied, $"Copied the mailbox property, {prop.PropTag}, with the value ""{If(prop.Value(False) Is Nothing, "[null]", prop.Value(False))}"" to the target Mailbox", CancelOperations, New DictionaryEntry("propertyname", prop.PropTag), New DictionaryEntry("propertyvalue", prop.Value(False)))
                            End If
                        Next
                        For Each s As String In specialCopy
                            If s <> "" AndAlso (prop.PropTag.ID And &HFFFF0000) = (UInt32.Parse(s, Globalization.NumberStyles.HexNumber) And &HFFFF0000) Then
                                target.SetMultipleProps((prop.PropTag, prop.Value(False)))
                                DoStatusEvent(EventTypes.MailboxPropertyCopied, $"Copied the mailbox property, {prop.PropTag}, with the value ""{If(prop.Value(False) Is Nothing, "[null]", prop.Value(False))}"" to the target Mailbox", CancelOperations, New DictionaryEntry("propertyname", prop.PropTag), New DictionaryEntry("propertyvalue", prop.Value(False)))
                            End If
                        Next
                    Catch ex As Exception
                        ' Rethrown to the outer handler, which turns it into a failed result.
                        Throw ex
                    End Try
                End If
            Next
            Return New OperationResult(True, "CopyMailboxProperties", "The properties were successfully copied for the folder.", Nothing)
        Catch ex As Exception
            ' Failures are returned rather than thrown, carrying the exception text and the
            ' exception itself.
            Return New OperationResult(False, "CopyMailboxProperties", ex.ToString, ex)
        End Try
    End Function
End Class
