' Reads mailbox-related attributes from directory objects during a migration and turns them into
' strings, delegate address lists and duplicate-object lookups. The source Exchange version in
' _MigrationPackage decides which attributes are read and how: 5.x sources use otherMailbox,
' rfc822Mailbox, textEncodedORaddress and Public-Delegates, while later versions use
' proxyAddresses, publicDelegates and legacyExchangeDN. Recoverable errors are added to the shared
' _Exceptions list or reported through StatusEvent, WarningEvent and ErrorEvent, and the method
' returns an empty string or list instead of throwing. The two duplicate searches bind to a global
' catalog found from the selection's source directory object, and they pass every value placed in
' an LDAP filter through EscapeLdapFilterValue.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon.DomainObjects.EndpointEnvironment
Imports System.Management.Automation
Imports Ellerix.TORRADORBase
Imports Ellerix.TORRADORBase.Logging
Imports Ellerix.TORRADORBase.Autodiscover
Imports Ellerix.TORRADORBase.Mapi
Imports Ellerix.TORRADORBase.Powershell
Imports Ellerix.OutlookClientLib
Imports Ellerix.ProxyScriptRunner
Imports System.Security.Cryptography
Imports Ellerix.Mapi.Result
Imports Ellerix.TORRADORBase.MMManagerForm
Imports Ellerix.TORRADORBase.MigrationForm

Partial Public Class Migration
    Implements IDisposable


    ''' <summary>
    ''' Builds a sorted, human-readable dump of every cached attribute on DE, with each attribute
    ''' starting after a blank line as "NAME: value". For example, a CN holding the single string
    ''' "Bob" adds a blank line and then "CN: Bob". PROXYADDRESSES is always listed even when the
    ''' cache lacks it, so it shows as "&lt;not set&gt;" instead of being silently absent. A failure
    ''' reading any one attribute writes "&lt;unable to get value&gt;" for that name and the loop
    ''' moves on to the next attribute.
    ''' </summary>
    <Obsolete()> _
    Private Function DirPropsToEventString(ByVal DE As DirectoryEntry) As String
        'not a real fn, just for reading properties while debugging
        Dim sb As New Text.StringBuilder

        ' A failed refresh is ignored, so the dump falls back to whatever the cache already held.
        Try

            DE.RefreshCache()

        Catch e As Exception

        End Try

        Dim attributeNames As List(Of String) = New List(Of String)

        For Each s As String In DE.Properties.PropertyNames
            ' Names are upper-cased so the PROXYADDRESSES check and the sort treat
            ' "proxyAddresses" and "PROXYADDRESSES" as one name.
            attributeNames.Add(s.ToUpper)
        Next

        If Not (attributeNames.Contains("PROXYADDRESSES")) Then
            attributeNames.Add("PROXYADDRESSES")
        End If

        Dim psArray() As String = attributeNames.ToArray
        Array.Sort(psArray)
        Dim ps As String
        For Each ps In psArray
            Try
                Dim objProperty As Object = GetProp(DE, ps, False)
                If objProperty Is Nothing Then
                    sb.AppendLine().AppendLine().Append(ps & ": <not set>")
                ElseIf TypeOf (objProperty) Is Array Then
                    'always append a CRLF in multivalued properties
                    If (CType(objProperty, Array)).Length = 1 Then
                        ' A single-element array is printed inline like a scalar, but non-date
                        ' value types go on their own line, indented by the width of the name.
                        sb.AppendLine().AppendLine().Append(ps & ": ")
                        If TypeOf objProperty(0) Is Date Then
                            Try
                                sb.Append(CDate(objProperty(0)).ToString("f"))
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(objProperty(0)) & ", not representable as string>")
                            End Try
                        ElseIf TypeOf objProperty(0) Is System.ValueType Then
                            Try
                                ' Padding by ps.Length lines this colon up under the colon after
                                ' the attribute name.
                                sb.AppendLine().Append(New String(" "c, ps.Length) & ": " & objProperty(0).ToString())
                            Catch ex As Exception
                                sb.AppendLine().Append(New String(" "c, ps.Length) & ": <property type, " & TypeName(objProperty(0)) & ", is not representable as string")
                            End Try
                        ElseIf TypeOf (objProperty(0)) Is String Then
                            Try
                                sb.Append(objProperty(0))
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(objProperty(0)) & ", not representable as string>")
                            End Try
                        ElseIf TypeOf (objProperty(0)) Is Integer OrElse _
                        TypeOf (objProperty(0)) Is Long OrElse _
                        TypeOf (objProperty(0)) Is Single OrElse _
                        TypeOf (objProperty(0)) Is Double OrElse _
                        TypeOf (objProperty(0)) Is Short OrElse _
                        TypeOf (objProperty(0)) Is UInteger OrElse _
                        TypeOf (objProperty(0)) Is ULong OrElse _
                        TypeOf (objProperty(0)) Is UShort OrElse _
                        TypeOf (objProperty(0)) Is Byte OrElse _
                        TypeOf (objProperty(0)) Is SByte Then
                            Try
                                sb.Append(objProperty(0).ToString())
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(objProperty(0)) & ", not representable as string>")
                            End Try
                        ElseIf objProperty(0) Is Nothing Then
                            sb.Append("<not set>")
                        Else
                            sb.Append("<property type, " & TypeName(objProperty(0)) & ", not representable as string>")
                        End If
                    ElseIf CType(objProperty, Array).Length = 0 Then
                        ' An empty multi-valued attribute is reported the same way as a missing
                        ' one.
                        sb.AppendLine().AppendLine().Append(ps & ": <not set>")
                    Else
                        ' A multi-valued attribute prints "NAME:..." and then each value on its
                        ' own line, indented so the colons align. For example, MEMBER with two
                        ' strings gives "MEMBER:..." followed by two lines of six spaces, ": " and
                        ' the value.
                        sb.AppendLine().AppendLine().Append(ps & ":...")
                        For Each propValue As Object In objProperty
                            If TypeOf propValue Is Date Then
                                Try
                                    sb.Append(CDate(propValue).ToString("f"))
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf propValue Is Byte Then
                                ' Byte values are written as two-digit hex followed by a comma
                                ' with no line break, so binary attributes such as GUIDs come out
                                ' as one run like "0A,FF,".
                                sb.Append(CByte(propValue).ToString("X2") & ",")
                            ElseIf TypeOf propValue Is System.ValueType Then
                                Try
                                    sb.AppendLine().Append(New String(" "c, ps.Length) & ": " & propValue.ToString())
                                Catch ex As Exception
                                    sb.AppendLine().Append(New String(" "c, ps.Length) & ": <property type, " & TypeName(propValue) & ", not representable as string")
                                End Try
                            ElseIf TypeOf propValue Is String Then
                                Try
                                    sb.AppendLine().Append(New String(" "c, ps.Length) & ": " & propValue)
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf propValue Is Integer OrElse _
                            TypeOf propValue Is Long OrElse _
                            TypeOf propValue Is Single OrElse _
                            TypeOf propValue Is Double OrElse _
                            TypeOf propValue Is Short OrElse _
                            TypeOf propValue Is UInteger OrElse _
                            TypeOf propValue Is ULong OrElse _
                            TypeOf propValue Is UShort Then
                                Try
                                    sb.AppendLine().Append(New String(" "c, ps.Length) & ": " & propValue.ToString())
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                                End Try
                            ElseIf propValue Is Nothing Then
                                sb.Append("<not set>")
                            Else
                                Try
                                    sb.AppendLine().Append(New String(" "c, ps.Length) & ": <property type not representable as string>")
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                                End Try
                            End If
                        Next
                    End If
                Else
                    ' Anything that is not an array is a single value and is always written inline
                    ' after "NAME: ".
                    sb.AppendLine().AppendLine().Append(ps & ": ")
                    If TypeOf objProperty Is Date Then
                        Try
                            sb.Append(CDate(objProperty).ToString("f"))
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(objProperty) & ", not representable as string>")
                        End Try
                    ElseIf TypeOf objProperty Is System.ValueType Then
                        Try
                            sb.Append(objProperty.ToString())
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(objProperty) & ", not representable as string")
                        End Try
                    ElseIf TypeOf (objProperty) Is String Then
                        sb.Append(objProperty)
                    ElseIf TypeOf objProperty Is Integer OrElse _
                    TypeOf objProperty Is Long OrElse _
                    TypeOf objProperty Is Single OrElse _
                    TypeOf objProperty Is Double OrElse _
                    TypeOf objProperty Is Short OrElse _
                    TypeOf objProperty Is UInteger OrElse _
                    TypeOf objProperty Is ULong OrElse _
                    TypeOf objProperty Is UShort OrElse _
                    TypeOf objProperty Is Byte OrElse _
                    TypeOf objProperty Is SByte Then
                        Try
                            sb.Append(objProperty.ToString())
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(objProperty) & ", not representable as string>")
                        End Try
                    ElseIf objProperty Is Nothing Then
                        sb.Append("<not set>")

                    Else
                        Try
                            sb.Append("<property type not representable as string>")
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(objProperty) & ", not representable as string>")
                        End Try
                    End If
                End If
            Catch ex As Exception
                sb.AppendLine().AppendLine().Append(ps & ": <unable to get value>")
            End Try
        Next

        Return sb.ToString
    End Function

    Private Function EmailAddressCollectionToString(ByVal De As DirectoryEntry, ByVal Is55 As Boolean) As String

        Dim ReturnValue As String = String.Empty
        Dim objProperty As PropertyValueCollection = Nothing

        If De Is Nothing Then
            Return String.Empty
        End If

        Try

            Try

                ' A refresh failure is recorded but does not stop the method; the existing cache
                ' is read instead.
                De.RefreshCache()

            Catch ex As Exception

                _Exceptions.Add(ex)

            End Try

            If Is55 Then
                ' otherMailbox is fetched only when GetStringProp reports a non-empty value, so an
                ' absent attribute leaves objProperty as Nothing.
                If GetStringProp(De, "otherMailbox", vbCr) <> "" Then
                    objProperty = De.Properties("otherMailbox")
                End If
            Else
                objProperty = De.Properties(Prop_ProxyAddresses)
            End If

            ' A missing address collection ends the method only for non-5.x sources. 5.x sources
            ' continue, because they can still supply addresses from rfc822Mailbox and
            ' textEncodedORaddress.
            If objProperty Is Nothing Then
                If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange5X Then
                    Return String.Empty
                End If
            End If

            ReturnValue = EvtLogSpace

            If Not objProperty Is Nothing Then
                For i As Integer = 0 To objProperty.Count - 1
                    ReturnValue &= objProperty.Item(i).ToString & EvtLogSpace
                Next
            End If

            If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange5X Then
                ' 5.x stores the primary SMTP and X.400 addresses in separate attributes, so they
                ' get "SMTP:" and "X400:" prefixes to match the proxyAddresses format.
                If GetStringProp(De, "rfc822Mailbox", vbCr) <> "" Then
                    ReturnValue &= "SMTP:" & GetStringProp(De, "rfc822Mailbox", vbCr) & EvtLogSpace
                End If
                If GetStringProp(De, "textEncodedORaddress", vbCr) <> "" Then
                    ReturnValue &= "X400:" & GetStringProp(De, "textEncodedORaddress", vbCr) & EvtLogSpace
                End If
            End If

            Return ReturnValue

        Catch ex As Exception

            _Exceptions.Add(ex)
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Collects the addresses of a mailbox's send-on-behalf-of delegates, taken from
    ''' publicDelegates (Public-Delegates on 5.x), for use on the target. Each delegate DN is
    ''' resolved to an address: a DN converted by DNtoX500 for 5.x, or the delegate's
    ''' legacyExchangeDN otherwise. A delegate that cannot be bound is logged as a warning and
    ''' skipped. Any other failure records the exception, raises ErrorEvent and returns an empty
    ''' list, so callers always get a list and never Nothing.
    ''' </summary>
    Private Function GetSobDelegateList(ByVal Selection As MigrationSelection) As List(Of String)

        Try

            StatusEvent(Selection, STR_StartingExportOfSOBDelegates, True, 200, Nothing)
            Dim objProperty As PropertyValueCollection = Nothing

            If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange5X Then
                Try
                    'directly from source account, publicDelegates = SendOnBehalfOf
                    'must do a fresh re-read here

                    Selection.SourceRecipient.CurrentDirectoryObject.RefreshCache(New String() {"public-delegates"})

                    If GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "Public-Delegates", vbCr) <> "" Then
                        objProperty = Selection.SourceRecipient.CurrentDirectoryObject.Properties("Public-Delegates")
                    End If

                    ' Failures in this 5.x block are swallowed, which leaves objProperty as
                    ' Nothing and makes the account look like it has no delegates.
                    Selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
                Catch ex As Exception

                End Try

            Else

                ' In coexistence the attribute is read from the target's coexistence object, which
                ' requires an account able to read all attributes. Otherwise it is read from the
                ' source directory object.
                If MigrationPackage.CurrentMigrationScenario = MigrationScenario.Coexistence Then
                    'use proxied target account, needs authenticated acct that can read all attributes
                    'publicDelegates = SendOnBehalfOf
                    If GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "publicDelegates", vbCr) <> "" Then
                        objProperty = Selection.TargetRecipient.CurrentCoexistanceObject.Properties("publicDelegates")
                    End If
                Else
                    'MA migration
                    'read publicDelegates from the source account
                    If GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "publicDelegates", vbCr) <> "" Then
                        objProperty = Selection.SourceRecipient.CurrentDirectoryObject.Properties("publicDelegates")
                    End If
                End If
            End If

            ' No attribute and an empty attribute are treated alike: a status event is raised and
            ' an empty list is returned.
            If objProperty Is Nothing OrElse objProperty.Count = 0 Then
                StatusEvent(Selection, STR_SourceAccountDoesNotHaveSOBDelegates, True, 3050, Nothing)
                Return New List(Of String)

            End If

            Dim SOBDelegates As New List(Of String)

            For Each delegateDn As Object In objProperty
                ' Values that are not strings are skipped without a message.
                If TypeOf (delegateDn) Is String Then
                    StatusEvent(Selection, "Processing SOB-Delegate: " & delegateDn, True, 3056, Nothing)

                    Select Case _MigrationPackage.MigrationType.SourceExchangeVersion
                        Case MigrationType.ExchangeVersion.Exchange5X
                            Try
                                ' Binds directly to the source domain controller as
                                ' "DCName:Port/DN" with the configured credentials, then converts
                                ' the delegate's distinguishedName through DNtoX500.
                                Using objSOB As DirectoryEntry = EllerixADHelper.GetAdObject(_MigrationPackage.SourceEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort & "/" & delegateDn, _
                                       _MigrationPackage.SourceEnvironment.DomainController.Domain, _MigrationPackage.SourceEnvironment.DomainController.UserName, _MigrationPackage.SourceEnvironment.DomainController.Password, True, False, Nothing)
                                    Dim strDN As String = GetStringProp(objSOB, "distinguishedName", vbCr)
                                    If strDN <> "" Then
                                        SOBDelegates.Add(DNtoX500(strDN))
                                        StatusEvent(Selection, "Cached SOB-Delegate's X500 address: " & strDN, True, 3055, Nothing)
                                    End If
                                End Using
                            Catch ex As Exception
                                ' One unreachable delegate does not abort the loop; the remaining
                                ' delegates are still processed.
                                WarningEvent(SobCantBind & delegateDn & vbCrLf & ex.Message, 3057)
                            End Try

                        Case Else
                            Try
                                Using objGc As DirectoryEntry = Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(Selection.SourceRecipient.CurrentDirectoryObject, True, Nothing)
                                    ' Appending "/DN" to the global catalog path re-targets the
                                    ' entry at the delegate object before its legacyExchangeDN is
                                    ' read.
                                    objGc.Path &= "/" & delegateDn
                                    Dim SOBLegacyExchangeDN As String = GetStringProp(objGc, "legacyExchangeDN", vbCr)
                                    ' A delegate without a legacyExchangeDN is left out of the
                                    ' list without a warning.
                                    If SOBLegacyExchangeDN <> String.Empty Then
                                        SOBDelegates.Add(SOBLegacyExchangeDN)
                                        StatusEvent(Selection, "Cached SOB-Delegate's X500 address: " & SOBLegacyExchangeDN, True, 3055, Nothing)
                                    End If
                                End Using
                            Catch ex As Exception
                                WarningEvent(SobCantBind & delegateDn & vbCrLf & ex.Message, 3057)
                            End Try
                    End Select
                End If
            Next

            StatusEvent(Selection, STR_CompletedExportOfSOBDelegates, True, 200, Nothing)

            Return SOBDelegates

        Catch ex As Exception
            _Exceptions.Add(ex)
            ErrorEvent(Selection, STR_ErrorCollectingSOBDelegates, ex, True)
            Return New List(Of String)
        End Try

    End Function

    ''' <summary>
    ''' Finds a contact in the source forest's global catalog whose proxyAddresses holds "x500:"
    ''' plus the legacyExchangeDN read from the source directory object, and returns that contact's
    ''' distinguishedName. The value in the filter comes from the directory object, while the
    ''' legacyExchangeDN argument serves only the Nothing check. A search with no match, or any
    ''' other exception, ends in the Catch and returns an empty string.
    ''' </summary>
    Private Function SearchForSourceDupeContact(ByVal selection As MigrationSelection, ByVal legacyExchangeDN As String) As String

        If selection Is Nothing OrElse legacyExchangeDN Is Nothing Then
            Return String.Empty
        End If

        Try

            Using objGc As DirectoryEntry = Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(selection.SourceRecipient.CurrentDirectoryObject, True, Nothing)
                ' The legacyExchangeDN is escaped before it goes into the filter, so characters
                ' such as parentheses or asterisks cannot change the filter's structure.
                Using objSearcher As DirectorySearcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(False, objGc, SearchScope.Subtree, "(&(objectCategory=person)(objectClass=contact)(proxyAddresses=x500:" & EscapeLdapFilterValue(GetProp(selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True)) & "))", New String() {"cn", "distinguishedName"})
                    Return CStr(objSearcher.FindOne.Properties("distinguishedName")(0))
                End Using
            End Using

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Looks in the global catalog for a user whose legacyExchangeDN equals the source's
    ''' legacyExchangeDN with "MIGRATED" appended, and returns its distinguishedName or an empty
    ''' string. For example, "/o=Org/cn=jdoe" searches for
    ''' "(legacyExchangeDN=/o=Org/cn=jdoeMIGRATED)". As with the contact search, the argument is
    ''' only null-checked and the value comes from the source directory object.
    ''' </summary>
    Private Function SearchForSourceDupeMailUser(ByVal selection As MigrationSelection, ByVal legacyExchangeDN As String) As String

        If selection Is Nothing OrElse legacyExchangeDN Is Nothing Then
            Return String.Empty
        End If

        Try

            Using objGc As DirectoryEntry = Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(selection.SourceRecipient.CurrentDirectoryObject, True, Nothing)

                Using objSearcher As DirectorySearcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(False, objGc, SearchScope.Subtree, "(&(objectCategory=person)(objectClass=user)(legacyExchangeDN=" & EscapeLdapFilterValue(GetProp(selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True)) & "MIGRATED))", New String() {"cn", "distinguishedName"})
                    Dim objResult As SearchResult = objSearcher.FindOne
                    ' FindOne returns Nothing when no object matches, so this check turns that
                    ' case into an empty result.
                    If objResult Is Nothing Then
                        Return String.Empty
                    Else
                        Return CStr(objResult.Properties("distinguishedName")(0))
                    End If
                End Using
            End Using


        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Escapes the characters that are special in LDAP search filters (backslash, asterisk,
    ''' parentheses and NUL) into backslash-hex form. For example, "a*(b)" becomes "a\2a\28b\29".
    ''' Backslash is replaced first so that the backslashes added by the later replacements are not
    ''' escaped again. A value that converts to Nothing yields an empty string.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As Object) As String
        Dim text As String = CStr(value)
        If text Is Nothing Then
            Return String.Empty
        End If
        Return text.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

End Class
