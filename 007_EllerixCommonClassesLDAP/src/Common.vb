' Shared static helpers for reading, writing and locating directory objects through
' System.DirectoryServices. Binding helpers turn a server name, credentials or a DN into a
' DirectoryEntry, and CloneDirEntry derives every further entry so that it keeps the source's
' server and credentials. Readers either load one attribute into a DirectoryEntry's property cache
' through GetProp or read a SearchResult through GetSRProp, then convert multiple values, 64-bit
' large integers and strings. Writers clear, add or replace values and reload the cache after a
' failed commit. Discovery methods walk from RootDSE to the naming contexts and the configuration
' partition to list domain controllers, partitions, CAS servers, databases and mailboxes, and a
' process-wide cache maps domain DNs to NetBIOS names.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Ellerix.CommonClasses.LDAP.Common

Public Class Common
    ''' <summary>
    ''' Maps a domain's distinguished name to its NetBIOS name for the life of the process and is
    ''' shared by every caller. Keys compare case-insensitively, so the ToLower in the two-argument
    ''' lookup does not change which entry is found. Entries are added only by the single-argument
    ''' GetNetBIOSDomainNameFromDirObject and are never removed.
    ''' </summary>
    Private Shared _cachedDomains As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Read-only snapshot of one domain controller, built by GetDomainControllersInfo. Entry is the
    ''' server object under the Sites container, SiteEntry is the site that holds it, and Partition
    ''' is the partition data of its domain. The entries it holds stay open and belong to the
    ''' caller.
    ''' </summary>
    Public Class DomainControllerInfo
        Public ReadOnly Entry As DirectoryEntry
        Public ReadOnly SiteEntry As DirectoryEntry
        Public ReadOnly Partition As DomainPartitionInfo
        Public ReadOnly FQDN As String
        Public ReadOnly NetBiosDomain As String
        Public ReadOnly DNSDomain As String
        Public ReadOnly SiteName As String
        Public ReadOnly IsGlobalCatalog As Boolean
        Public ReadOnly IsReadOnlyDC As Boolean
        Public ReadOnly OSVersion As String

        ''' <summary>
        ''' Arguments are stored as given, so partition and siteEntry are shared references and not
        ''' copies.
        ''' </summary>
        Public Sub New(ByVal partition As DomainPartitionInfo, ByVal siteEntry As DirectoryEntry, ByVal entry As System.DirectoryServices.DirectoryEntry, ByVal fQDN As String, ByVal netBiosDomain As String, ByVal dNSDomain As String, ByVal siteName As String, ByVal isGlobalCatalog As Boolean, ByVal isReadOnlyDC As Boolean, ByVal oSVersion As String)
            Me.Entry = entry
            Me.SiteEntry = siteEntry
            Me.Partition = partition
            Me.FQDN = fQDN
            Me.NetBiosDomain = netBiosDomain
            Me.DNSDomain = dNSDomain
            Me.SiteName = siteName
            Me.IsGlobalCatalog = isGlobalCatalog
            Me.IsReadOnlyDC = isReadOnlyDC
            Me.OSVersion = oSVersion
        End Sub
    End Class

    ''' <summary>
    ''' Describes one child of the Partitions container as read in GetDomainControllersInfo:
    ''' NetBIOSName, DnsName (taken from dnsRoot) and NCName, the naming context DN that serves as
    ''' the lookup key for a controller's domain. Unlike the other fields, Entry can be reassigned
    ''' after construction.
    ''' </summary>
    Public Class DomainPartitionInfo
        Public Entry As DirectoryEntry
        Public ReadOnly NetBIOSName As String
        Public ReadOnly DnsName As String
        Public ReadOnly NCName As String

        ''' <summary>
        ''' nCName is accepted as Object and converted with CStr, so a Nothing argument stays
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal entry As System.DirectoryServices.DirectoryEntry, ByVal netBIOSName As String, ByVal dnsName As String, ByVal nCName As Object)
            Me.Entry = entry
            Me.NetBIOSName = netBIOSName
            Me.DnsName = dnsName
            Me.NCName = CStr(nCName)
        End Sub
    End Class

#Region " Deletes Object From Parent Container "
    '* DeleteContainer
    '* COMMENTS:
    '* Deletes the object from its parent container.
    '*
    '* PARAMETERS:
    '*      DeToBeRemoved (System.DirectoryServices.DirectoryEntry) - The object that is to be
    '*          removed.
    '*
    '*      DontDeleteIfHasChildern (Optional Boolean) - If set to true then the
    '*          object is only deleted if it has no children.  Otherwise, the object
    '*          (container) is deleted regardless of its children.  This can cause a
    '*          problem if its children are protected from deletion.
    '* RETURN VALUES:
    '*      (Boolean) True if the delete was successful, false otherwise.
    Public Shared Function DeleteContainer(ByRef DeToBeRemoved As System.DirectoryServices.DirectoryEntry, Optional ByVal DontDeleteIfHasChildern As Boolean = False) As Boolean
        ' This guard runs before any directory call. Every later failure in the method is turned
        ' into a False result by the Catch below.
        If DeToBeRemoved Is Nothing Then Throw New ArgumentException("DE")

        Try
            Dim DEParent As DirectoryEntry
            ' The parent is needed because removal goes through the parent's Children collection.
            DEParent = DeToBeRemoved.Parent
            ' Children are counted by enumeration because one level is enough to decide emptiness.
            ' If children exist, nothing is removed and False is returned. On this path the passed
            ' entry is neither disposed nor cleared, unlike on the forced path.
            If DontDeleteIfHasChildern Then
                Dim children = DeToBeRemoved.Children
                Dim count As Integer = 0
                For Each de As DirectoryEntry In children
                    count += 1
                Next
                If count = 0 Then
                    DEParent.Children.Remove(DeToBeRemoved)
                    Return True
                Else
                    Return False
                End If
            Else
                ' On the forced path the object is removed, then the caller's variable is disposed
                ' and set to Nothing through ByRef, so the caller cannot keep using the deleted
                ' entry.
                DEParent.Children.Remove(DeToBeRemoved)
                DeToBeRemoved.Dispose()
                DeToBeRemoved = Nothing
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Values written to systemFlags by CreateContainer. AllFlags sets all three bits.
    ''' MoveAndDelete combines only CanMove and CanRename.
    ''' </summary>
    Public Enum CreateObject_ConfigFlags As Integer
        CanMove = CInt(&H20000000)
        DontMoveToDeletedObjectsOnDelete = CInt(&H2000000)
        CanRename = CInt(&H40000000)
        AllFlags = CanMove Or CanRename Or DontMoveToDeletedObjectsOnDelete
        MoveAndDelete = CanMove Or CanRename
    End Enum

    ''' <summary>
    ''' Creates a child of RootDE with class container and RDN cn=Name, commits it, then applies
    ''' each entry of Props as its own committed write. A property that fails is reported through
    ''' FailedProps (key is the property name, value is the exception) and does not abort the call,
    ''' so the returned entry may be only partly populated. The returned entry is open and belongs
    ''' to the caller.
    ''' </summary>
    Public Shared Function CreateContainer(ByVal RootDE As DirectoryEntry, ByVal Name As String, Optional ByVal Flags As CreateObject_ConfigFlags = CreateObject_ConfigFlags.AllFlags, Optional ByVal Props As Hashtable = Nothing, Optional ByRef FailedProps As Hashtable = Nothing) As DirectoryEntry
        Dim DE As DirectoryEntry = Nothing
        ' FailedProps is replaced before validation, so the caller always gets a fresh,
        ' non-Nothing table.
        FailedProps = New Hashtable

        If RootDE Is Nothing Then Throw New ArgumentException("DE")
        ' Comparing with = treats Nothing as an empty string, so a Nothing name is rejected as
        ' well.
        If Name = String.Empty Then Throw New ArgumentException("Name")

        ' Permission is checked before anything is added. A False result becomes an
        ' ActiveDirectoryOperationException that names the container path.
        If Not Utilities.VerifyWriteContainer(RootDE, False) Then Throw New ActiveDirectoryOperationException("You do not have the required permission to create objects in " & RootDE.Path & ".")

        'Try and Create the DE
        DE = RootDE.Children.Add("cn=" & Name, "container")

        'Set the flags right away.
        SetProp(DE, "systemFlags", Flags, False)

        'Commit the changes.
        Try
            ' The first commit creates the object together with its systemFlags in one write. If
            ' it throws, the Catch disposes the new entry and rethrows, so the caller never
            ' receives a half-created entry.
            DE.CommitChanges()
            If Not Props Is Nothing Then
                Dim I As IDictionaryEnumerator = Props.GetEnumerator
                While I.MoveNext
                    Dim KVP As DictionaryEntry = If(I.Current Is Nothing, New DictionaryEntry, CType(I.Current, System.Collections.DictionaryEntry))
                    Try
                        ' Each property is committed on its own (CommitChanges True), so one
                        ' rejected value does not block the others.
                        SetProp(DE, CStr(KVP.Key), KVP.Value, True)
                    Catch ex As Exception
                        FailedProps.Add(KVP.Key, ex)

                        ' After a failure the cache is reloaded from the server so the rejected
                        ' value is not sent again with the next property's commit.
                        DE.RefreshCache()
                    End Try
                End While
            End If

            Return DE
        Catch ex As Exception
            DE.Dispose()
            Throw
        End Try
    End Function

#End Region

#Region " Gets The Property From A SearchResult "
    '* GetSRProp
    '* COMMENTS:
    '* Gets the requested property from the search result.
    '* If the search result does not contain the requested property Nothing is
    '* returned.  However, if the AlwaysReturnAsArray parameter is set to true then
    '* a 0 length array is returned instead.
    '*
    '* PARAMETERS:
    '*      SR (System.DirectoryServices.SearchResult)- The result to extract the
    '*          property from.
    '*
    '*      PropName (String)- The name of the property to extract.
    '*
    '*      AlwaysReturnAsArray (OPTIONAL) (Boolean = False)- Setting this to true will
    '*          always cause an array to be returned.  Single values are wrapped in an array.
    '*
    '* RETURN VALUES:
    '*      (Object) The property value or Nothing if no prop.
    Public Shared Function GetSRProp(ByVal SR As System.DirectoryServices.SearchResult, ByVal PropName As String, Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object
        ' A missing attribute, zero values and any exception all give the same empty result, so
        ' callers cannot tell them apart. The two argument checks above are the only throws.
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        Try
            If Not SR.Properties.Contains(PropName) Then
                If AlwaysReturnAsArray Then
                    Return Array.CreateInstance(GetType(Object), 0)
                Else
                    Return Nothing
                End If
            End If

            ' Two or more values are always copied into a new Object array, whatever
            ' AlwaysReturnAsArray says. A single value is unwrapped unless an array was requested.
            ' Example: values {"a","b"} give Object(){"a","b"}, while value {"a"} gives "a", or
            ' Object(){"a"} with AlwaysReturnAsArray.
            If SR.Properties(PropName).Count > 1 Then
                Dim RetObj(SR.Properties(PropName).Count - 1) As Object
                SR.Properties(PropName).CopyTo(RetObj, 0)
                Return RetObj
            ElseIf SR.Properties(PropName).Count = 1 Then
                If AlwaysReturnAsArray Then
                    Return New Object() {SR.Properties(PropName)(0)}
                Else
                    Return SR.Properties(PropName)(0)
                End If
            Else
                If AlwaysReturnAsArray Then
                    Return Array.CreateInstance(GetType(Object), 0)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            If AlwaysReturnAsArray Then
                Return Array.CreateInstance(GetType(Object), 0)
            Else
                Return Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads a single-valued attribute that must arrive as a Boolean. By default a missing
    ''' attribute throws NotImplementedException. With ThrowErrorIfPropDoesNotExist False it returns
    ''' Nothing, which is False as a Boolean. A present value of any other type, including a
    ''' multi-valued one returned as an array, throws a plain Exception.
    ''' </summary>
    Public Shared Function GetSRBooleanProp(ByVal SR As System.DirectoryServices.SearchResult, ByVal PropName As String, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Boolean
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist Then
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            Else
                Return Nothing
            End If
        Else
            Dim Value As Object = GetSRProp(SR, PropName, False)
            If TypeOf Value Is Boolean Then
                Return CBool(Value)
            Else
                Throw New Exception("The property" & PropName & " is not a boolean value type.")
            End If
        End If
    End Function

    ''' <summary>
    ''' Works like GetSRBooleanProp, but only a missing attribute can throw. An Integer value is
    ''' returned as is and a String is parsed. An unparsable string or any other type returns
    ''' Nothing, which is 0 as Int32. Example: "42" gives 42, "4x" gives 0, and an attribute with
    ''' two values gives 0.
    ''' </summary>
    Public Shared Function GetSRInt32Prop(ByVal SR As System.DirectoryServices.SearchResult, ByVal PropName As String, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Int32
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist Then
                Throw New NotImplementedException("The Property '" & PropName & "' does not exist on this object")
            Else
                Return Nothing
            End If
        Else
            Dim Value As Object = GetSRProp(SR, PropName, False)
            If TypeOf Value Is Integer Then
                Return CInt(Value)
            ElseIf TypeOf (Value) Is String Then
                Dim Result As Integer
                If Integer.TryParse(CStr(Value), Result) Then
                    Return Result
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If
    End Function

#End Region

#Region " Clones a DirectoryEntry into a new entry "
    Public Shared Function CloneDirEntry(ByVal source As System.DirectoryServices.DirectoryEntry, Optional ByVal NewPath As String = "", Optional ByVal ConnectionPrefix As String = "") _
        As System.DirectoryServices.DirectoryEntry
        If Not String.IsNullOrEmpty(ConnectionPrefix) Then
            If ConnectionPrefix.ToUpper <> "GC" AndAlso ConnectionPrefix.ToUpper <> "LDAP" Then
                Throw New FormatException("The ConnectionPrefix parameter of this method must be either GC or LDAP, or empty.  No other values are accepted.")
            End If
        End If

        Dim RetEntry As New System.DirectoryServices.DirectoryEntry
        If String.IsNullOrEmpty(NewPath) Then
            RetEntry.Path = source.Path
        Else
            ' A full ADsPath in NewPath is taken as is. This is how SearchResult.Path values are
            ' passed in elsewhere in this class.
            If NewPath.StartsWith("LDAP://") OrElse NewPath.StartsWith("GC://") Then
                RetEntry.Path = NewPath
            Else
                If NewPath.StartsWith("/") Then NewPath = NewPath.Substring(1)
                RetEntry.Path = String.Join("/", source.Path.Split("/".ToCharArray, 4), 0, 3) & "/" & NewPath
            End If
        End If
        If Not String.IsNullOrEmpty(ConnectionPrefix) Then
            RetEntry.Path = ConnectionPrefix & RetEntry.Path.Substring(RetEntry.Path.IndexOf(":"))
        End If

        RetEntry.AuthenticationType = source.AuthenticationType
        RetEntry.Username = source.Username
        RetEntry.UsePropertyCache = source.UsePropertyCache
        ' The password has no public getter, so a non-public GetPassword instance method of
        ' DirectoryEntry is located and invoked through reflection. The clone therefore depends on
        ' that member existing in the runtime's DirectoryEntry.
        RetEntry.Password = CStr(source.GetType.GetMethod("GetPassword", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.NonPublic).Invoke(source, Nothing))

        Return RetEntry
    End Function
#End Region

#Region " Conversion functions "
    ''' <summary>
    ''' Returns the NetBIOS name of the default domain of DE's server and caches it per domain DN. A
    ''' GC path is first cloned to an LDAP path on the same server.
    ''' </summary>
    Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal DE As System.DirectoryServices.DirectoryEntry) As String
        If DE.Path.StartsWith("GC:") Then DE = CloneDirEntry(DE, , "LDAP")
        Using RootDE = GetDefaultRootEntry(DE)
            ' The DN of the default naming context is the cache key. On a miss, the configuration
            ' partition is searched for the object whose ncName equals that DN, and its
            ' netBIOSName is stored and returned. FindOne must find a match, or GetSRStringProp
            ' receives Nothing and throws ArgumentNullException.
            Dim DN As String = GetStringProp(RootDE, "distinguishedName")

            If _cachedDomains.ContainsKey(DN) Then
                Return _cachedDomains(DN)
            Else
                Using RootDSE = CloneDirEntry(DE, "/RootDSE")
                    Using configDE = CloneDirEntry(DE, GetStringProp(RootDSE, "configurationNamingContext"))
                        Using DS = CreateDirectorySearcher(False, configDE, SearchScope.Subtree, "(ncname=" & DN & ")", "netBiosName")
                            _cachedDomains(DN) = GetSRStringProp(DS.FindOne(), "netbiosname")

                            Return _cachedDomains(DN)
                        End Using
                    End Using
                End Using
            End If
        End Using
    End Function

    ''' <summary>
    ''' Resolves the NetBIOS name of the domain named by the dc= tail of any DN, binding through
    ''' RootDE's server and credentials. The tail starts at the first dc= in any case, so DN must
    ''' contain one or Substring(-1) throws. Example: CN=Svc1,OU=X,DC=corp,DC=local gives
    ''' DC=corp,DC=local. This overload reads the shared cache but never adds to it, so repeated
    ''' misses query the server each time.
    ''' </summary>
    Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal RootDE As System.DirectoryServices.DirectoryEntry, ByVal DN As String) As String
        Dim TargetDN As String = DN.Substring(DN.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))

        If _cachedDomains.ContainsKey(TargetDN.ToLower) Then
            Return _cachedDomains(TargetDN.ToLower)
        Else
            Using RootDSE = CloneDirEntry(RootDE, "/RootDSE")
                Using configDE = CloneDirEntry(RootDE, GetStringProp(RootDSE, "configurationNamingContext"))
                    Using DS = CreateDirectorySearcher(False, configDE, SearchScope.Subtree, "(ncname=" & TargetDN & ")", "netBiosName")
                        Return GetSRStringProp(DS.FindOne(), "netbiosname")
                    End Using
                End Using
            End Using
        End If

    End Function

    ''' <summary>
    ''' Returns a SearchResult attribute as one string, joining multiple string values with
    ''' MultiValueDelimiter, a carriage return by default. Example: values "a","b","c" give a, Cr,
    ''' b, Cr, c, and the trailing delimiter added by the loop is removed at the end. A missing
    ''' attribute gives an empty string unless ThrowErrorIfPropDoesNotExist is set. A value whose
    ''' first element is not a String also gives an empty string.
    ''' </summary>
    Public Shared Function GetSRStringProp(ByVal SR As System.DirectoryServices.SearchResult, ByVal PropName As String, Optional ByVal MultiValueDelimiter As String = ControlChars.Cr, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = False) As String
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist Then
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            Else
                Return ""
            End If
        End If

        ' Requesting an array from GetSRProp lets single and multiple values be handled alike. The
        ' CType cannot fail, because every branch of that call returns an Object array.
        Dim propValue = GetSRProp(SR, PropName, True)
        Dim RetBuff As Text.StringBuilder
        Dim RetArray() As Object = CType(propValue, Object())
        If RetArray.Length > 1 AndAlso TypeOf RetArray(0) Is String Then
            RetBuff = New Text.StringBuilder
            For Each V As String In RetArray
                RetBuff.Append(V).Append(MultiValueDelimiter)
            Next
            RetBuff.Remove(RetBuff.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)

            Return RetBuff.ToString
        ElseIf RetArray.Length = 1 AndAlso TypeOf (RetArray(0)) Is String Then
            Return CStr(RetArray(0))
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns one byte-array value of a possibly multi-valued attribute. A MultivaluedIndex past
    ''' the end is clamped to the last value, so with three values and index 5 value 2 is returned,
    ''' and with a single value the index is ignored. A missing attribute throws only when
    ''' ReturnEmptyArrayOnFail is False. Every other failure, such as Nothing or a non-binary value,
    ''' gives an empty array or Nothing according to that flag.
    ''' </summary>
    Public Shared Function GetSRBinaryProp(ByVal SR As System.DirectoryServices.SearchResult, ByVal PropName As String, Optional ByVal MultivaluedIndex As Integer = 0, Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ReturnEmptyArrayOnFail Then
                Return New Byte() {}
            Else
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            End If
        Else
            Dim propValue = GetSRProp(SR, PropName, True)
            Dim RetArray() As Object = CType(propValue, Object())
            If RetArray.Length > 1 Then
                If MultivaluedIndex >= RetArray.Length Then
                    MultivaluedIndex = RetArray.Length - 1
                End If
                If RetArray(MultivaluedIndex) Is Nothing Then
                    If ReturnEmptyArrayOnFail Then
                        Return New Byte() {}
                    Else
                        Return Nothing
                    End If
                Else
                    If TypeOf RetArray(MultivaluedIndex) Is Byte() Then
                        Return CType(RetArray(MultivaluedIndex), Byte())
                    Else
                        If ReturnEmptyArrayOnFail Then
                            Return New Byte() {}
                        Else
                            Return Nothing
                        End If
                    End If
                End If
            ElseIf RetArray.Length = 1 AndAlso TypeOf (RetArray(0)) Is Byte() Then
                If RetArray(0) Is Nothing Then
                    If ReturnEmptyArrayOnFail Then
                        Return New Byte() {}
                    Else
                        Return Nothing
                    End If
                Else
                    Return CType(RetArray(0), Byte())
                End If
            Else
                If ReturnEmptyArrayOnFail Then
                    Return New Byte() {}
                Else
                    Return Nothing
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Clears every value of propName in DE's cache and optionally commits. The attribute is loaded
    ''' first if the cache lacks it, with a full reload as fallback whose own failure is ignored. A
    ''' failed commit is swallowed unless ThrowErrorOnException is True.
    ''' </summary>
    Public Shared Sub DeleteProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal propName As String, ByVal CommitChanges As Boolean, Optional ByVal ThrowErrorOnException As Boolean = False)
        If DE Is Nothing Then Throw New ArgumentException("DE")
        If String.IsNullOrEmpty(propName) Then Throw New ArgumentException("PropName")

        Try
            If Not DE.Properties.Contains(propName) Then DE.RefreshCache(New String() {propName})
        Catch ex As Exception
            Try
                DE.RefreshCache()
            Catch
                'Ignore
            End Try
        End Try

        DE.Properties(propName).Clear()

        If CommitChanges Then
            Try
                DE.CommitChanges()
            Catch ex As Exception
                If ThrowErrorOnException Then Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the server holds at least one value for PropName by loading just that
    ''' attribute and counting its values. Any exception gives False, the function's default return
    ''' value. The Finally reloads the whole cache in every case, so uncommitted changes in de are
    ''' replaced by server values and the call costs a second round trip.
    ''' </summary>
    Public Shared Function PropExists(ByVal de As DirectoryEntry, ByVal PropName As String) As Boolean
        Try
            de.RefreshCache(New String() {PropName})

            Return de.Properties(PropName).Count <> 0
        Catch
        Finally
            Try
                de.RefreshCache()
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Appends Value to PropName's existing values instead of replacing them, and an array adds
    ''' each element through AddRange. An empty string is ignored without error. A Nothing value is
    ''' rejected by the guard above before any cache work.
    ''' </summary>
    Public Shared Sub AddToProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal Value As Object, ByVal CommmitChanges As Boolean)
        If DE Is Nothing Then Throw New ArgumentNullException("DE")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")
        If Value Is Nothing Then Throw New ArgumentException("Value")

        Try
            ' Loading the attribute first puts the server's current values in the cache before the
            ' new ones are appended. If that fails, a full reload is tried and its errors are
            ' ignored.
            If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName})
        Catch ex As Exception
            Try
                DE.RefreshCache()
            Catch exPropDoesnExist As Exception
                'Ignore this case (otherwise we'd throw a weird COM exception)
            End Try
        End Try

        If TypeOf Value Is String AndAlso String.IsNullOrEmpty(CStr(Value)) Then Return
        If Value Is Nothing Then Return

        If TypeOf Value Is System.Array Then
            DE.Properties(PropName).AddRange(Value)
        Else
            DE.Properties(PropName).Add(Value)
        End If

        ' On a failed commit the cache is reloaded before rethrowing, so the rejected values do
        ' not stay pending in DE for a later commit.
        If CommmitChanges Then
            Try
                DE.CommitChanges()
            Catch ex As Exception
                DE.RefreshCache()
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Replaces PropName's values with Value. Empty strings, empty arrays and Nothing clear the
    ''' attribute. A Long is stored as a large-integer COM object, except under the runtime handled
    ''' below. Anything else, non-empty arrays included, is assigned as the new value. Unlike the
    ''' other setters, PropName is not validated here.
    ''' </summary>
    Public Shared Sub SetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal Value As Object, Optional ByVal CommmitChanges As Boolean = False)
        If DE Is Nothing Then Throw New ArgumentNullException("DE")

        Try
            ' Loads the attribute first, as AddToProp does, with the same fallback whose errors
            ' are ignored.
            If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName})
        Catch ex As Exception
            Try
                DE.RefreshCache()
            Catch exPropDoesnExist As Exception
                'Ignore this case (otherwise we'd throw a weird COM exception)
            End Try
        End Try

        If TypeOf Value Is String AndAlso String.IsNullOrEmpty(CStr(Value)) Then
            DE.Properties(PropName).Clear()
        ElseIf TypeOf Value Is System.Array AndAlso CType(Value, System.Array).Length = 0 Then
            DE.Properties(PropName).Clear()
        ElseIf TypeOf Value Is Long AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' Mono has no COM to build the large-integer object; its directory takes the Long as is.
            DE.Properties(PropName).Value = Value
        ElseIf TypeOf Value Is Long Then
            ' ADLargeInt is created through COM, and the Long is split into two 32-bit halves. The
            ' low half comes from shifting left and then arithmetically right by 32, which
            ' sign-extends bit 31 so CInt never overflows. Example: 4294967295 gives HighPart 0
            ' and LowPart -1, and 8589934597 (2^33 + 5) gives HighPart 2 and LowPart 5. GetProp
            ' reverses this by masking LowPart with &HFFFFFFFF.
            Dim LI As New ADLargeInt()
            LI.HighPart = CInt(CLng(Value) >> 32)
            LI.LowPart = CInt((CLng(Value) << 32) >> 32)
            DE.Properties(PropName).Value = LI
        ElseIf Value Is Nothing Then
            DE.Properties(PropName).Clear()
        Else
            DE.Properties(PropName).Value = Value
        End If

        ' Same recovery as in AddToProp: the cache is reloaded so the rejected value is not left
        ' pending, then the exception is rethrown.
        If CommmitChanges Then
            Try
                DE.CommitChanges()
            Catch ex As Exception
                DE.RefreshCache()
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns an array in most cases: a missing attribute gives an empty Object array and a single
    ''' value is wrapped. The exception is a large-integer attribute, which GetProp returns as
    ''' Int64, so the CType to Array throws InvalidCastException.
    ''' </summary>
    Public Shared Function GetArrayProp(ByVal de As DirectoryEntry, ByVal PropName As String) As System.Array
        Return CType(GetProp(de, PropName, True), Array)
    End Function

    ''' <summary>
    ''' Converts each value with ToString, so binary or numeric values become their default text
    ''' form.
    ''' </summary>
    Public Shared Function GetStringArray(ByVal de As DirectoryEntry, ByVal PropName As String) As String()
        Dim Strings As New List(Of String)

        For Each v In GetArrayProp(de, PropName)
            Strings.Add(v.ToString())
        Next

        Return Strings.ToArray()
    End Function

    ''' <summary>
    ''' Central reader for DirectoryEntry attributes, used by every typed getter below. It makes
    ''' sure the attribute is in the property cache, converts a large-integer COM value to Int64,
    ''' and returns a single value unwrapped unless AlwaysReturnAsArray is set. Failures after the
    ''' cache step are not thrown and give Nothing or an empty array.
    ''' </summary>
    Public Shared Function GetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Try
            ' A ranged name such as member;range=0-999 is always fetched from the server, because
            ' each range is a different slice of values. The values are then read under the base
            ' name, the text before the semicolon, as GetLargeStringPropArray also does. A
            ' non-ranged name is fetched only when it is not already cached, so a cached value can
            ' be older than the server's.
            If PropName.ToLower.Contains(";range") Then
                DE.RefreshCache(New String() {PropName})
                PropName = PropName.Substring(0, PropName.IndexOf(";"))
            Else
                If Not DE.Properties.Contains(PropName) Then
                    DE.RefreshCache(New String() {PropName})
                End If
            End If
        Catch ex As Exception
            ' If the targeted load fails, the whole cache is reloaded. An exception from this
            ' reload is not caught and reaches the caller.
            DE.RefreshCache()
        End Try

        Try
            Dim Ret As Object
            If DE.Properties.Contains(PropName) Then
                Ret = DE.Properties(PropName).Value

                ' A large-integer value is rebuilt as HighPart shifted up 32 bits plus LowPart
                ' read as unsigned. Example: HighPart 0 and LowPart -1 give 0 + 4294967295 =
                ' 4294967295. Such a value is returned as Int64 even when an array was requested.
                If TypeOf (Ret) Is Common.IADLargeInt Then
                    Dim LI As Int64 = 0
                    LI = CLng(CType(Ret, Common.IADLargeInt).HighPart) << 32
                    LI += CLng(CType(Ret, Common.IADLargeInt).LowPart) And &HFFFFFFFFL
                    Ret = LI
                Else
                    If AlwaysReturnAsArray AndAlso Not TypeOf Ret Is Array Then
                        Ret = New Object() {Ret}
                    End If
                End If
            Else
                If AlwaysReturnAsArray Then
                    Ret = Array.CreateInstance(GetType(Object), 0)
                Else
                    Ret = Nothing
                End If
            End If

            Return Ret
        Catch ex As Exception
            ' Debug logging is switched on only by the presence of Ldap.debug.txt in the
            ' application base directory; without that file nothing is written. Each failure is
            ' appended with a sortable timestamp and the full exception text.
            If File.Exists(AppDomain.CurrentDomain.BaseDirectory & "Ldap.debug.txt") Then
                File.AppendAllText(AppDomain.CurrentDomain.BaseDirectory & "ldap.debug.txt", Date.Now.ToString("s") & ":: " & ex.ToString() & ControlChars.CrLf & ControlChars.CrLf)
            End If
            Try
                DE.RefreshCache()
            Catch
            End Try

            If AlwaysReturnAsArray Then
                Return Array.CreateInstance(GetType(Object), 0)
            Else
                Return Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns a binary attribute as Byte(). The value from GetProp is used late-bound, so any
    ''' non-empty array whose first element is a Byte is copied element by element. A missing
    ''' attribute, an empty array or any other type gives an empty array, or Nothing when
    ''' ReturnEmptyArrayOnFail is False.
    ''' </summary>
    Public Shared Function GetBinaryProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim propValue = GetProp(DE, PropName)
        If TypeOf propValue Is Array AndAlso propValue.length > 0 AndAlso TypeOf propValue(0) Is Byte Then
            Dim RetArray(CInt(propValue.length - 1)) As Byte
            For I As Integer = 0 To CInt(propValue.length - 1)
                RetArray(I) = CByte(propValue(I))
            Next
            Return RetArray
        Else
            If ReturnEmptyArrayOnFail Then
                Return New Byte() {}
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Missing attributes and non-Boolean values both give False, so this method alone cannot tell
    ''' false from absent. PropExists can.
    ''' </summary>
    Public Shared Function GetBooleanProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As Boolean
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim propValue As Object = GetProp(DE, PropName)
        If TypeOf propValue Is Boolean Then
            Return CBool(propValue)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses 0 as the fallback value of the three-argument overload.
    ''' </summary>
    Public Shared Function GetInt64Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As Int64
        Return GetInt64Prop(DE, PropName, 0L)
    End Function

    ''' <summary>
    ''' Accepts three shapes: a large-integer COM value, an Int64 (which is how GetProp normally
    ''' hands over large integers), or a String parsed as Int64. ValueIfNotExists is returned for a
    ''' missing attribute or any other type. A string that fails to parse gives 0 instead. Example:
    ''' with ValueIfNotExists -1, a missing attribute gives -1 and "abc" gives 0.
    ''' </summary>
    Public Shared Function GetInt64Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal ValueIfNotExists As Int64) As Int64
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim propValue As Object = GetProp(DE, PropName)
        If TypeOf (propValue) Is Common.IADLargeInt Then
            Dim LI As Int64 = 0
            LI = CLng(CType(propValue, Common.IADLargeInt).HighPart) << 32
            LI += CLng(CType(propValue, Common.IADLargeInt).LowPart) And &HFFFFFFFFL
            Return LI
        ElseIf TypeOf propValue Is Int64 Then
            Return CType(propValue, Int64)
        ElseIf TypeOf (propValue) Is String Then
            Dim Result As Int64
            If Int64.TryParse(CStr(propValue), Result) Then
                Return Result
            Else
                Return 0
            End If
        Else
            Return ValueIfNotExists
        End If
    End Function

    ''' <summary>
    ''' Follows the GetInt64Prop rules for Int32: an Integer is returned, a String is parsed, and an
    ''' unparsable string gives 0. Anything else, including Nothing for a missing attribute or an
    ''' Int64 value, gives ValueIfNotExists.
    ''' </summary>
    Public Shared Function GetInt32Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal ValueIfNotExists As Int32) As Int32
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim propValue As Object = GetProp(DE, PropName)
        If TypeOf propValue Is Integer Then
            Return CType(propValue, Int32)
        ElseIf TypeOf (propValue) Is String Then
            Dim Result As Int32
            If Int32.TryParse(CStr(propValue), Result) Then
                Return Result
            Else
                Return 0
            End If
        Else
            Return ValueIfNotExists
        End If
    End Function

    Public Shared Function GetInt32Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As Int32
        Return GetInt32Prop(DE, PropName, 0)
    End Function

    ''' <summary>
    ''' Returns one new entry per object in configContainer's subtree that meets three conditions:
    ''' msExchServerSite equals siteDN, msExchCurrentServerRoles passes the filter's rule test
    ''' against 4, and serialNumber contains "ersion 14". siteDN is placed into the filter as given.
    ''' The caller owns the returned entries.
    ''' </summary>
    Public Shared Function Get2010CASServersForSite(ByVal configContainer As DirectoryEntry, ByVal siteDN As String) As DirectoryEntry()
        Dim RetList As New List(Of DirectoryEntry)
        Using DS = CreateDirectorySearcher(False, configContainer, System.DirectoryServices.SearchScope.Subtree,
                                           "(&(msexchserversite=" & siteDN & ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=4)(serialNumber=*ersion 14*))",
                                           "distinguishedName")
            Using SRC = DS.FindAll()
                If SRC IsNot Nothing Then
                    For Each R As SearchResult In SRC
                        ' R.Path is a full ADsPath, so CloneDirEntry uses it unchanged and only
                        ' the credentials come from configContainer.
                        RetList.Add(CloneDirEntry(configContainer, R.Path))
                    Next
                End If
            End Using
        End Using

        Return RetList.ToArray
    End Function

    ''' <summary>
    ''' Same search as Get2010CASServersForSite, with role value 16384 and serialNumber containing
    ''' "ersion 15.0".
    ''' </summary>
    Public Shared Function Get2013CASServersForSite(ByVal configContainer As DirectoryEntry, ByVal siteDN As String) As DirectoryEntry()
        Dim RetList As New List(Of DirectoryEntry)
        Using DS = CreateDirectorySearcher(False, configContainer, System.DirectoryServices.SearchScope.Subtree,
                                           "(&(msexchserversite=" & siteDN & ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.0*))",
                                           "distinguishedName")
            Using SRC = DS.FindAll()
                If SRC IsNot Nothing Then

                    For Each R As SearchResult In SRC
                        RetList.Add(CloneDirEntry(configContainer, R.Path))
                    Next
                End If
            End Using
        End Using

        Return RetList.ToArray
    End Function

    ''' <summary>
    ''' Same search with role value 16384 and serialNumber containing "ersion 15.1".
    ''' </summary>
    Public Shared Function Get2016CASServersForSite(ByVal configContainer As DirectoryEntry, ByVal siteDN As String) As DirectoryEntry()
        Dim RetList As New List(Of DirectoryEntry)
        Using DS = CreateDirectorySearcher(False, configContainer, System.DirectoryServices.SearchScope.Subtree,
                                           "(&(msexchserversite=" & siteDN & ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.1*))",
                                           "distinguishedName")
            Using SRC = DS.FindAll()
                If SRC IsNot Nothing Then

                    For Each R As SearchResult In SRC
                        RetList.Add(CloneDirEntry(configContainer, R.Path))
                    Next
                End If
            End Using
        End Using

        Return RetList.ToArray
    End Function

    ''' <summary>
    ''' Same search with role value 16384 and serialNumber containing "ersion 15.2".
    ''' </summary>
    Public Shared Function Get2019CASServersForSite(ByVal configContainer As DirectoryEntry, ByVal siteDN As String) As DirectoryEntry()
        Dim RetList As New List(Of DirectoryEntry)
        Using DS = CreateDirectorySearcher(False, configContainer, System.DirectoryServices.SearchScope.Subtree,
                                           "(&(msexchserversite=" & siteDN & ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.2*))",
                                           "distinguishedName")
            Using SRC = DS.FindAll()
                If SRC IsNot Nothing Then
                    For Each R As SearchResult In SRC
                        RetList.Add(CloneDirEntry(configContainer, R.Path))
                    Next
                End If
            End Using
        End Using

        Return RetList.ToArray
    End Function

    ''' <summary>
    ''' Always fetches networkAddress from the server before reading it, then delegates to the
    ''' PropertyValueCollection overload. An entry without the attribute gives an empty string.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(ByVal DE As DirectoryEntry) As String
        DE.RefreshCache(New String() {"networkAddress"})
        If DE.Properties.Contains("networkAddress") Then
            Return GetFQDNFromNetworkAddress(DE.Properties("networkAddress"))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the first colon of the first ncacn_ip_tcp value, with the prefix
    ''' compared case-insensitively. Example: ncacn_ip_tcp:mail01.corp.local gives
    ''' mail01.corp.local, and a value with more colons gives only the segment between the first and
    ''' second colon. If no value matches, an empty string is returned.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(ByVal NetworkAddress As ResultPropertyValueCollection) As String
        For Each na In NetworkAddress
            If TypeOf na Is String AndAlso CStr(na).StartsWith("ncacn_ip_tcp", StringComparison.OrdinalIgnoreCase) Then
                Return CStr(na).Split(":"c)(1)
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Same rule as the ResultPropertyValueCollection overload, applied to values read from a
    ''' DirectoryEntry.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(ByVal NetworkAddress As PropertyValueCollection) As String
        For Each na In NetworkAddress
            If TypeOf na Is String AndAlso CStr(na).StartsWith("ncacn_ip_tcp", StringComparison.OrdinalIgnoreCase) Then
                Return CStr(na).Split(":"c)(1)
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Streams the attribute's values one range at a time and returns the first one that matches
    ''' RegexPattern, so paging stops as soon as a match is found. If nothing matches, Nothing is
    ''' returned. Regex.IsMatch matches anywhere in a value unless the pattern is anchored.
    ''' </summary>
    Public Shared Function GetFirstMatchFromMultiValueString(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal MultiValuedPropName As String, ByVal RegexPattern As String, Optional ByVal RegexOptions As RegexOptions = RegexOptions.IgnoreCase) As String
        For Each Val As String In GetLargeStringPropArray(DE, MultiValuedPropName)
            If Regex.IsMatch(Val, RegexPattern, RegexOptions) Then
                Return Val
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' DirectoryEntry counterpart of GetSRStringProp. Multiple string values are joined with
    ''' MultiValueDelimiter, a single string is returned as is, and a missing attribute or
    ''' non-string value gives an empty string. The carriage-return default matters to
    ''' GetRootEntries, which splits namingContexts apart again on that character.
    ''' </summary>
    Public Shared Function GetStringProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, Optional ByVal MultiValueDelimiter As String = ControlChars.Cr) As String
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim propValue As Object = GetProp(DE, PropName)
        Dim RetBuff As Text.StringBuilder
        If TypeOf (propValue) Is Array Then
            If propValue.length > 0 AndAlso TypeOf (propValue(0)) Is String Then
                RetBuff = New Text.StringBuilder
                For Each V As String In CType(propValue, Array)
                    RetBuff.Append(V).Append(MultiValueDelimiter)
                Next
                ' Removes the delimiter appended after the last value. Example: "x","y" with
                ' delimiter ";" build "x;y;" and end as "x;y".
                RetBuff.Remove(RetBuff.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)

                Return RetBuff.ToString
            Else
                Return ""
            End If
        ElseIf TypeOf (propValue) Is String Then
            Return CStr(propValue)
        Else
            Return ""
        End If
    End Function


#End Region

#Region " Gets a directory entry "
    'Function GetDirectoryEntry
    '* PARAMETERS:
    '*      Server (String) - Server in which to get the directory entry from
    '*
    '*      User (String) - The username used to authenticate to the ADS server.
    '*                      If authenticating to a directory other than ADS, then the formatting
    '*                      must be just the username.
    '*                      Acceptable formats for ADS servers are:
    '*                      "CN=MyName,OU=Some Dept,OU=SomeOtherDept,DC=YourDomain,DC=com,CN=Admin"
    '*                      "DOMAIN\MyName"
    '*                      "MyName@Domain.com"
    '*
    '*      Password (String) - The password for the user.
    '*
    '*      rootPath (String) = specifies the DN location of the object to bind to.  If not valid,
    '*          errors will result.
    '* RETURNS:
    '*      DirectoryEntry - The entry bound to rootPath on the server.
    Public Shared Function GetDirectoryEntry( _
        ByVal Server As String, _
        ByVal User As String, _
        ByVal Password As String, _
        Optional ByVal rootPath As String = "/RootDSE") _
        As DirectoryEntry
        If Not rootPath.StartsWith("/") Then rootPath = "/" & rootPath

        If rootPath = "/" Then rootPath = "/RootDSE"

        ' RootDSE is first read with the process's own identity to find the default naming
        ' context. Only if that read throws is the entry rebuilt with the supplied credentials,
        ' using Secure and ServerBind.
        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")

        Dim DefaultNCString As String
        Try
            DefaultNCString = GetStringProp(DE, "defaultnamingcontext")
        Catch e As Exception
            DE.Dispose()
            DE = New DirectoryEntry("LDAP://" & Server & "/RootDSE", User, Password, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)
            DefaultNCString = GetStringProp(DE, "defaultnamingcontext")
        End Try
        If DefaultNCString.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            'Must be a Mitel or other X500 directory system.
            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If

            'Dont add the secure bind option for these systems.  They dont support it.
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        ' The entry is repointed from RootDSE to rootPath and given the credentials. It is
        ' returned without a new bind, so a bad rootPath or password only shows up when the entry
        ' is first used.
        DE.Path = DE.Path.Replace("/RootDSE", rootPath)
        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
        DE.Username = User
        DE.Password = Password

        Return DE
    End Function

    Public Shared Function GetDirectoryEntry( _
    ByVal Server As String, _
    Optional ByVal rootPath As String = "/RootDSE") _
    As DirectoryEntry
        ' Unlike the credential overload, rootPath is appended without adding a slash, so it must
        ' begin with one. defaultnamingcontext is read from the entry at that path, which is
        ' RootDSE by default. The entry binds with the process's own identity, with Secure added
        ' unless the naming context starts with o=.
        If rootPath = "/" Then rootPath = "/RootDSE"

        Dim DE As New DirectoryEntry("LDAP://" & Server & rootPath)
        If GetStringProp(DE, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind

        Return DE
    End Function


    Public Shared Function GetDefaultRootEntry( _
        ByVal Server As String, _
        ByVal User As String, _
        ByVal Password As String) _
        As DirectoryEntry
        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")
        Dim DefaultNCString As String

        Try
            DefaultNCString = GetStringProp(DE, "defaultnamingcontext")
        Catch e As Exception
            DE.Dispose()
            DE = New DirectoryEntry("LDAP://" & Server & "/RootDSE", User, Password, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)
            DefaultNCString = GetStringProp(DE, "defaultnamingcontext")
        End Try

        If DefaultNCString.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            'Must be a Mitel or other X500 directory system.
            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If

            'Dont add the secure bind option for these systems.  They dont support it.
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        DE.Path = DE.Path.Replace("/RootDSE", "/" & DefaultNCString)
        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
        DE.Username = User
        DE.Password = Password

        Return DE
    End Function

    ''' <summary>
    ''' Variant without credentials: the default naming context is read with the process's own
    ''' identity, and the entry is repointed to it, with Secure added unless the context starts with
    ''' o=. A failed read throws, because there is no credential fallback.
    ''' </summary>
    Public Shared Function GetDefaultRootEntry( _
        ByVal Server As String) _
        As DirectoryEntry
        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")
        Dim DefaultNCString As String = GetStringProp(DE, "defaultnamingcontext")

        If DefaultNCString.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        DE.Path = DE.Path.Replace("/RootDSE", "/" & DefaultNCString)
        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind

        Return DE
    End Function

    ''' <summary>
    ''' Reads RootDSE on entry's server with entry's credentials through CloneDirEntry, then
    ''' repoints that clone to the default naming context. Unlike the server-name overloads, the
    ''' authentication flags are copied from entry and left unchanged. The caller owns the returned
    ''' entry.
    ''' </summary>
    Public Shared Function GetDefaultRootEntry(ByVal entry As DirectoryEntry) As DirectoryEntry
        Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")
        Dim DefaultNCString = GetStringProp(DE, "defaultnamingcontext")

        DE.Path = DE.Path.Replace("/RootDSE", "/" & DefaultNCString)

        Return DE
    End Function

    ''' <summary>
    ''' Returns an entry for the object named by RootDSE's serverName on entry's server, again with
    ''' entry's credentials.
    ''' </summary>
    Public Shared Function GetDCEntry(ByVal entry As DirectoryEntry) As DirectoryEntry
        Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")
        Dim DCName = GetStringProp(DE, "serverName")

        DE.Path = DE.Path.Replace("/RootDSE", "/" & DCName)

        Return DE
    End Function

    ''' <summary>
    ''' dsServerName in RootDSE names the NTDS Settings object of the server, and its Parent is
    ''' returned. The intermediate entries are disposed, while the returned parent belongs to the
    ''' caller.
    ''' </summary>
    Public Shared Function GetNtdsServerNameForDC(ByVal DC As System.DirectoryServices.DirectoryEntry) As System.DirectoryServices.DirectoryEntry
        Using RootDSE = CloneDirEntry(DC, "/RootDSE")
            Dim NtdsServerName = GetStringProp(RootDSE, "dsServerName")

            Using NtdsServer = CloneDirEntry(DC, NtdsServerName)
                Return NtdsServer.Parent()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Finds the configuration naming context among entry's root entries by its schema class.
    ''' Without subPath that root entry itself is returned. With subPath, a clone at subPath plus
    ''' the configuration DN is returned, with a comma added when missing. Example: cn=Partitions
    ''' with CN=Configuration,DC=a gives cn=Partitions,CN=Configuration,DC=a. If no root entry has
    ''' that class, Nothing is returned.
    ''' </summary>
    Public Shared Function GetConfigContainer(ByVal entry As DirectoryEntry, Optional ByVal subPath As String = "") As DirectoryEntry
        Dim RetContainer As DirectoryEntry = Nothing
        Dim rootEntries = GetRootEntries(entry)

        For Each de In rootEntries
            If de.SchemaClassName.Equals("configuration", System.StringComparison.OrdinalIgnoreCase) Then
                If Not String.IsNullOrEmpty(subPath) Then
                    If Not subPath.EndsWith(",") Then subPath &= ","
                    RetContainer = CloneDirEntry(de, subPath & GetStringProp(de, "distinguishedName"))
                    Exit For
                Else
                    RetContainer = de
                    Exit For
                End If
            Else
                de.Close()
            End If
        Next

        ' Closes every root entry except the one returned. When subPath is used, the returned
        ' object is a clone, so the configuration root entry is closed as well.
        For Each de In rootEntries
            If de IsNot RetContainer Then de.Close()
        Next

        Return RetContainer
    End Function

    ''' <summary>
    ''' Lists domain controllers from the configuration partition. First it indexes every child of
    ''' cn=Partitions by ncName. Then it searches cn=Sites for server objects and keeps those that
    ''' have a DNS host name and a serverReference into a known domain. A failure on one server is
    ''' appended to UnhandledExceptions.txt in the application folder and that server is skipped, so
    ''' the result can be shorter than the set of servers found.
    ''' </summary>
    Public Shared Function GetDomainControllersInfo(ByVal dir As DirectoryEntry, Optional ByVal OnlyFromThisDomainDN As String = "") As DomainControllerInfo()
        If dir.SchemaClassName <> "configuration" Then dir = GetConfigContainer(dir)

        ' Only the DC= tail of the filter DN is kept, so it can be compared with each server's
        ' domain. The DN must contain DC=, or Substring throws. Example: OU=DCs,DC=a,DC=b gives
        ' DC=a,DC=b.
        If Not String.IsNullOrEmpty(OnlyFromThisDomainDN) Then OnlyFromThisDomainDN = OnlyFromThisDomainDN.Substring(OnlyFromThisDomainDN.IndexOf("DC=", StringComparison.OrdinalIgnoreCase))

        Dim DomainControllers As New List(Of DomainControllerInfo)
        Dim Domains As New Dictionary(Of String, DomainPartitionInfo)(StringComparer.OrdinalIgnoreCase)

        Dim partitionsEntry = GetConfigContainer(dir, "cn=Partitions")
        For Each partitionEntry In partitionsEntry.Children
            ' A later child with the same ncName overwrites an earlier one. The dictionary ignores
            ' case, so the serverReference tails looked up below match in any casing.
            Domains(GetStringProp(partitionEntry, "ncName")) = New DomainPartitionInfo(partitionEntry, GetStringProp(partitionEntry, "NetBiosName"), GetStringProp(partitionEntry, "dnsRoot"), GetStringProp(partitionEntry, "ncName"))
        Next

        Dim SitesEntry = GetConfigContainer(dir, "cn=Sites")
        Using DS = CreateDirectorySearcher(True, SitesEntry, SearchScope.Subtree, "(&(objectclass=server))")
            Using SRC = DS.FindAll()
                For Each SR As SearchResult In SRC
                    Try
                        Dim entry = SR.GetDirectoryEntry()
                        'If check exists we do it this way to avoid all the extra lookups.
                        'We know that IF this property exists then the server is a DC
                        Dim ServerDN As String = GetStringProp(entry, "distinguishedName")
                        If String.IsNullOrEmpty(ServerDN) Then Continue For

                        Dim fqdn As String = GetStringProp(entry, "dnsHostname")
                        If String.IsNullOrEmpty(fqdn) Then Continue For

                        Dim serverRef As String = GetStringProp(entry, "serverReference")
                        If String.IsNullOrEmpty(serverRef) Then Continue For

                        ' Everything from the first dc= of serverReference is the domain DN, used
                        ' as the key into Domains. The referenced object is also where the
                        ' operating system attributes are read later. A key missing from Domains
                        ' throws KeyNotFoundException, which the Catch below logs.
                        Dim domainStr As String = serverRef.Substring(serverRef.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))
                        If String.IsNullOrEmpty(domainStr) Then Continue For

                        If Not String.IsNullOrEmpty(OnlyFromThisDomainDN) AndAlso Not OnlyFromThisDomainDN.Equals(domainStr, StringComparison.OrdinalIgnoreCase) Then Continue For

                        Dim servDE As DirectoryEntry = CloneDirEntry(entry, serverRef)
                        Dim netBiosDomain As String = Domains(domainStr).NetBIOSName

                        ' Skips past cn=servers and the comma after it, 11 characters, to reach
                        ' the site DN. Example:
                        ' CN=DC1,CN=Servers,CN=SiteA,CN=Sites,CN=Configuration,DC=a gives
                        ' CN=SiteA,CN=Sites,CN=Configuration,DC=a.
                        Dim DCSiteDN = ServerDN.Substring(ServerDN.IndexOf("cn=servers", StringComparison.OrdinalIgnoreCase) + 11)
                        Dim siteDE As DirectoryEntry = CloneDirEntry(dir, DCSiteDN)

                        ' The global catalog flag is bit value 1 of options on the server's NTDS
                        ' Settings child, and a missing options value reads as 0. A server without
                        ' that child throws from Find and is logged and skipped. msDS-IsRODC is
                        ' read only when it exists; otherwise the controller counts as writable.
                        Dim ntdsSettings As DirectoryEntry = entry.Children.Find("cn=NTDS Settings")

                        Dim isGC As Boolean = (GetInt32Prop(ntdsSettings, "options") And 1) = 1
                        Dim isReadonly = If(PropExists(entry, "msDS-IsRODC"), GetBooleanProp(entry, "msDS-IsRODC"), False)

                        Dim OSString As String
                        ' A failure to read the operating system attributes does not drop the
                        ' controller. The error text is stored in OSVersion instead.
                        Try
                            OSString = GetStringProp(servDE, "operatingSystem") & " - " & GetStringProp(servDE, "operatingSystemVersion")
                        Catch ex As Exception
                            OSString = "<Unable to get version: " & ex.Message & ">"
                        End Try
                        DomainControllers.Add(New DomainControllerInfo(Domains(domainStr), siteDE, entry, fqdn, netBiosDomain, Domains(domainStr).DnsName, GetStringProp(siteDE, "name"), isGC, isReadonly, OSString))
                    Catch ex As Exception
                        IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: Common.GetDomainControllersInfo" & ControlChars.CrLf & ControlChars.Tab & ex.Message & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf)
                    End Try
                Next
            End Using
        End Using

        Return DomainControllers.ToArray()
    End Function

    ''' <summary>
    ''' Returns one entry per naming context listed in RootDSE's namingContexts, each cloned from a
    ''' RootDSE entry that carries the supplied credentials. RootDSE is first read with the
    ''' process's own identity. The credentials and the X.500 user rewrite (the same rules as
    ''' GetDirectoryEntry) apply to the namingContexts read and to the cloned entries.
    ''' </summary>
    Public Shared Function GetRootEntries(ByVal server As String, ByVal User As String, ByVal Password As String) As DirectoryEntry()
        Dim DE As New DirectoryEntry("LDAP://" & server & "/RootDSE")
        Dim defaultNCStr As String = common.GetStringProp(DE, "defaultnamingcontext")
        If defaultNCStr.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind
        DE.Username = User
        DE.Password = Password

        ' namingContexts comes back from GetStringProp joined with carriage returns and is split
        ' on that character again, with empty parts dropped. With no naming contexts the upper
        ' bound is -1, so Ret becomes a zero-length array.
        Dim NamingContexts() As String = common.GetStringProp(DE, "namingContexts").Split(New Char() {ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
        Dim Ret(NamingContexts.GetUpperBound(0)) As DirectoryEntry
        For I As Integer = 0 To NamingContexts.GetUpperBound(0)
            Ret(I) = CloneDirEntry(DE, NamingContexts(I))
        Next

        Return Ret
    End Function

    ''' <summary>
    ''' Variant that takes the server and credentials from entry. The authentication flags set on
    ''' the RootDSE clone are copied into each returned entry by CloneDirEntry. The caller owns the
    ''' returned entries, and GetConfigContainer closes all of them but one.
    ''' </summary>
    Public Shared Function GetRootEntries(ByVal entry As DirectoryEntry) As DirectoryEntry()
        Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")
        Dim defaultNCStr As String = GetStringProp(DE, "defaultnamingcontext")
        If defaultNCStr.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
        Else
            DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.Secure
        End If

        DE.AuthenticationType = DE.AuthenticationType Or AuthenticationTypes.ServerBind

        Dim NamingContexts() As String = GetStringProp(DE, "namingContexts").Split(New Char() {ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
        Dim Ret(NamingContexts.GetUpperBound(0)) As DirectoryEntry
        For I As Integer = 0 To NamingContexts.GetUpperBound(0)
            Ret(I) = CloneDirEntry(DE, NamingContexts(I))
        Next

        Return Ret
    End Function
#End Region

#Region " TCP Ping "

    ''' <summary>
    ''' Times up to PingCount TCP connection attempts to TargetHostName:TCP_Port and returns each
    ''' successful connect time in milliseconds. The first failed attempt ends the series, so the
    ''' list length tells how many attempts succeeded before it. Example: with PingCount 5 and a
    ''' failure on the third attempt, two values come back. PingIntervalMS is slept after each
    ''' success, including the last one, but not after a failure.
    ''' </summary>
    Public Shared Function TcpPing(ByVal TargetHostName As String, ByVal TCP_Port As Integer, Optional ByVal PingCount As Integer = 5, Optional ByVal PingIntervalMS As Integer = 500) As List(Of Double)
        Dim Results As New List(Of Double)
        Dim SW As New Stopwatch

        For I = 1 To PingCount
            Using S As New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
                S.Blocking = True
                ' The stopwatch is reset for each attempt, so each value covers only its own
                ' Connect call, name resolution included.
                SW.Reset()
                SW.Start()
                Try
                    S.Connect(TargetHostName, TCP_Port)
                    SW.Stop()
                    Results.Add(SW.Elapsed.TotalMilliseconds)
                    S.Close()
                Catch ex As Exception
                    Try
                        S.Close()
                    Catch
                    End Try
                    'Most likely host actively refused connection or timed-out.
                    Exit For
                Finally
                    SW.Stop()
                End Try

                Threading.Thread.Sleep(PingIntervalMS)
            End Using
        Next

        Return Results

    End Function
#End Region
    ''' <summary>
    ''' All directory work happens in the ExchServersAndDatabases constructor, so this call returns
    ''' a complete snapshot.
    ''' </summary>
    Public Shared Function GetExchangeServersAndDatabases(ByVal configEntry As DirectoryEntry) As ExchServersAndDatabases
        Return New ExchServersAndDatabases(configEntry)
    End Function

    ''' <summary>
    ''' Collects database objects from the services container and public folder mailboxes from the
    ''' domain, then groups the databases by owning server. Its properties return new arrays copied
    ''' from the internal lists, while the objects inside are shared.
    ''' </summary>
    Public Class ExchServersAndDatabases
        ''' <summary>
        ''' Keyed by server DN with case ignored, so each server appears once however many databases
        ''' it owns.
        ''' </summary>
        Private _servers As New Dictionary(Of String, ExchangeServer)(StringComparer.OrdinalIgnoreCase)
        Private _mbxDatabases As New List(Of ExchangeMailboxDatabase)
        Private _pfDatabases As New List(Of ExchangePublicFolderDatabase)
        Private _pfMailboxes As New List(Of ExchangeMailbox)
        Private _exchContainer As DirectoryEntry

        Public ReadOnly Property Servers As ExchangeServer()
            Get
                Return _servers.Values.ToArray
            End Get
        End Property

        Public ReadOnly Property MailboxDatabases As ExchangeMailboxDatabase()
            Get
                Return _mbxDatabases.ToArray
            End Get
        End Property

        Public ReadOnly Property PublicFolderMailboxes As ExchangeMailbox()
            Get
                Return _pfMailboxes.ToArray
            End Get
        End Property

        Public ReadOnly Property PublicFolderDatabases As ExchangePublicFolderDatabase()
            Get
                Return _pfDatabases.ToArray
            End Get
        End Property

        Public Sub New(ByVal configEntry As DirectoryEntry)
            ' The services container is found in the configuration partition reached from
            ' configEntry. Its subtree holds every database object searched below.
            Me._exchContainer = GetConfigContainer(configEntry, "cn=Microsoft Exchange,cn=Services")

            Using DS = CreateDirectorySearcher(True, Me._exchContainer, SearchScope.Subtree, "(|(objectcategory=msExchPrivateMDB)(objectcategory=msExchPublicMDB))", "objectClass")
                Using SRC = DS.FindAll()
                    For Each SR As SearchResult In SRC
                        ' GetSRStringProp joins the objectClass values with carriage returns, so
                        ' EndsWith tests only the last value. A database whose last value is
                        ' neither class name is skipped.
                        If GetSRStringProp(SR, "objectClass").EndsWith("msExchPrivateMDB", StringComparison.OrdinalIgnoreCase) Then
                            Me._mbxDatabases.Add(New ExchangeMailboxDatabase(SR.GetDirectoryEntry))
                        ElseIf GetSRStringProp(SR, "objectClass").EndsWith("msExchPublicMDB", StringComparison.OrdinalIgnoreCase) Then
                            Me._pfDatabases.Add(New ExchangePublicFolderDatabase(SR.GetDirectoryEntry))
                        End If
                    Next
                End Using
            End Using

            ' Public folder mailboxes are searched in the default domain of configEntry's server.
            ' The filter's msExchRecipientTypeDetails number equals
            ' RecipientTypeDetails.PublicFolderMailbox (&H1000000000). The filter also requires
            ' that msExchCU has no value and that msExchVersion is either strictly below the given
            ' constant or absent.
            Dim DomainRoot = GetDefaultRootEntry(configEntry)

            'Get any PF mailboxes
            Using DS = CreateDirectorySearcher(True, DomainRoot, SearchScope.Subtree, "(&(msExchRecipientTypeDetails=68719476736)(!(msExchCU=*))(|(&(msExchVersion<=2251799813685248)(!(msExchVersion=2251799813685248)))(!(msExchVersion=*))))",
                                               "distinguishedName", "msExchRecipientTypeDetails", "displayName", "msExchMailboxGuid", "homeMDB")
                Using SRC = DS.FindAll()
                    For Each SR As SearchResult In SRC
                        ' A mailbox is kept only when its homeMDB equals the DN of a mailbox
                        ' database found above. Each kept mailbox is reached later through that
                        ' database's entry.
                        Dim mbxDB = Me._mbxDatabases.FirstOrDefault(Function(db) db.DN.Equals(GetSRStringProp(SR, "homeMDB"), StringComparison.OrdinalIgnoreCase))
                        If mbxDB IsNot Nothing Then
                            Me._pfMailboxes.Add(New ExchangeMailbox(mbxDB.Entry, GetSRStringProp(SR, "distinguishedName")))
                        End If
                    Next
                End Using
            End Using

            'Use the lists to put easier-to-work-with collections together.
            For Each mbxDb In Me._mbxDatabases
                ' Each server is created once, from the first mailbox database that names it. Here
                ' its public folder databases are matched by server FQDN; the next loop, which
                ' covers servers hosting only public folder databases, matches them by server DN.
                If Not Me._servers.ContainsKey(mbxDb.ServerDN) Then
                    Dim pfDBs = Me._pfDatabases.Where(Function(db) db.ServerFQDN.Equals(mbxDb.ServerFQDN, StringComparison.OrdinalIgnoreCase))

                    ' The server constructor receives the whole mailbox database list and keeps
                    ' only the databases whose ServerDN matches the server's distinguishedName.
                    Me._servers(mbxDb.ServerDN) = New ExchangeServer(CloneDirEntry(Me._exchContainer, mbxDb.ServerDN), Me._mbxDatabases, pfDBs.ToArray())
                End If
            Next

            For Each pfDb In Me._pfDatabases
                If Not Me._servers.ContainsKey(pfDb.ServerDN) Then
                    Me._servers(pfDb.ServerDN) = New ExchangeServer(CloneDirEntry(Me._exchContainer, pfDb.ServerDN), Me._mbxDatabases, Me._pfDatabases.Where(Function(db) db.ServerDN.Equals(pfDb.ServerDN, StringComparison.OrdinalIgnoreCase)).ToArray())
                End If
            Next
        End Sub

        ''' <summary>
        ''' A server object with its name, an FQDN taken from networkAddress, the serialNumber text
        ''' and a year-style VersionNumber, plus the databases it owns. The single-argument
        ''' constructor finds the databases itself by searching, while the other takes them from the
        ''' caller.
        ''' </summary>
        Public Class ExchangeServer

            Public ReadOnly Entry As DirectoryEntry
            Public ReadOnly Name As String
            Public ReadOnly FQDN As String
            Public ReadOnly VersionString As String
            Public ReadOnly VersionNumber As Integer
            Private ReadOnly _MailboxDatabases() As ExchangeMailboxDatabase
            Private ReadOnly _PublicFolderDatabases() As ExchangePublicFolderDatabase

            Friend Sub New(ByVal serverEntry As DirectoryEntry)
                Me.Entry = serverEntry
                Me.Name = GetStringProp(Me.Entry, "name")
                Me.FQDN = common.GetFQDNFromNetworkAddress(Me.Entry)
                Me.VersionString = GetStringProp(Me.Entry, "SerialNumber")
                ' These checks are independent Ifs, so the last matching one wins. A string that
                ' matches none leaves 0, which the final line turns into 2000. Example: a
                ' serialNumber containing "ersion 15.1" sets 2016.
                If Me.VersionString.Contains("ersion 15.0") Then Me.VersionNumber = 2013
                If Me.VersionString.Contains("ersion 15.2") Then Me.VersionNumber = 2019
                If Me.VersionString.Contains("ersion 15.1") Then Me.VersionNumber = 2016
                If Me.VersionString.Contains("ersion 14") Then Me.VersionNumber = 2010
                If Me.VersionString.Contains("ersion 8") Then Me.VersionNumber = 2007
                If Me.VersionString.Contains("ersion 6.5") Then Me.VersionNumber = 2003
                If Me.VersionString.Contains("ersion 5.5") Then Me.VersionNumber = 55
                If Me.VersionNumber = Nothing Then Me.VersionNumber = 2000

                Dim serverDN As String = GetStringProp(serverEntry, "distinguishedName")
                ' The database search starts at the services container found from this server
                ' entry. Each result is kept only if its msExchOwningServer equals this server's
                ' DN, ignoring case.
                Dim exchContainer As DirectoryEntry = GetConfigContainer(serverEntry, "cn=Microsoft Exchange,cn=Services")
                Dim mbxDBS As New List(Of ExchangeMailboxDatabase)
                Dim pfDBs As New List(Of ExchangePublicFolderDatabase)

                Using DS = CreateDirectorySearcher(True, exchContainer, SearchScope.Subtree,
                                         "(|(objectcategory=msExchPrivateMDB)(objectcategory=msExchPublicMDB))",
                                         "objectClass", "msExchOwningServer")
                    Using SRC = DS.FindAll()
                        For Each SR As SearchResult In SRC
                            ' As in the outer constructor, the end of the joined objectClass
                            ' values is tested.
                            If GetSRStringProp(SR, "objectClass").EndsWith("msExchPrivateMDB", StringComparison.OrdinalIgnoreCase) Then
                                If GetSRStringProp(SR, "msExchOwningServer").Equals(serverDN, StringComparison.OrdinalIgnoreCase) Then
                                    mbxDBS.Add(New ExchangeMailboxDatabase(SR.GetDirectoryEntry()))
                                End If
                            ElseIf GetSRStringProp(SR, "objectClass").EndsWith("msExchPublicMDB", StringComparison.OrdinalIgnoreCase) Then
                                If GetSRStringProp(SR, "msExchOwningServer").Equals(serverDN, StringComparison.OrdinalIgnoreCase) Then
                                    pfDBs.Add(New ExchangePublicFolderDatabase(SR.GetDirectoryEntry()))
                                End If
                            End If
                        Next
                    End Using
                End Using

                Me._PublicFolderDatabases = pfDBs.ToArray
                Me._MailboxDatabases = mbxDBS.ToArray
            End Sub

            ''' <summary>
            ''' databases may be Nothing, as GetServerEntry passes it, and is then treated as empty.
            ''' pfDatabase is stored as given, so the caller's array is shared. A Nothing value
            ''' reads back as an empty array through PublicFolderDatabases.
            ''' </summary>
            Friend Sub New(ByVal entry As DirectoryEntry, ByVal databases As List(Of ExchangeMailboxDatabase), Optional ByVal pfDatabase() As ExchangePublicFolderDatabase = Nothing)
                Me.Entry = entry
                Me.Name = GetStringProp(entry, "name")
                Me.FQDN = common.GetFQDNFromNetworkAddress(entry)
                Me.VersionString = GetStringProp(entry, "SerialNumber")
                If Me.VersionString.Contains("ersion 15.0") Then Me.VersionNumber = 2013
                If Me.VersionString.Contains("ersion 15.2") Then Me.VersionNumber = 2019
                If Me.VersionString.Contains("ersion 15.1") Then Me.VersionNumber = 2016
                If Me.VersionString.Contains("ersion 14") Then Me.VersionNumber = 2010
                If Me.VersionString.Contains("ersion 8") Then Me.VersionNumber = 2007
                If Me.VersionString.Contains("ersion 6.5") Then Me.VersionNumber = 2003
                If Me.VersionString.Contains("ersion 5.5") Then Me.VersionNumber = 55
                If Me.VersionNumber = Nothing Then Me.VersionNumber = 2000

                Dim serverDN As String = GetStringProp(entry, "distinguishedName")
                Dim mbxDBs = New List(Of ExchangeMailboxDatabase)(From db In If(databases, New List(Of ExchangeMailboxDatabase)) Where db.ServerDN.Equals(serverDN, StringComparison.OrdinalIgnoreCase))
                Me._PublicFolderDatabases = pfDatabase
                Me._MailboxDatabases = mbxDBs.ToArray
            End Sub

            Public ReadOnly Property MailboxDatabases As ExchangeMailboxDatabase()
                Get
                    If Me._MailboxDatabases Is Nothing Then Return New ExchangeMailboxDatabase() {}
                    Return Me._MailboxDatabases
                End Get
            End Property

            Public ReadOnly Property PublicFolderDatabases As ExchangePublicFolderDatabase()
                Get
                    If Me._PublicFolderDatabases Is Nothing Then Return New ExchangePublicFolderDatabase() {}
                    Return Me._PublicFolderDatabases
                End Get
            End Property

            ''' <summary>
            ''' Summing MailboxCount loads every mailbox DN of every database through ranged reads,
            ''' so this call can be slow on large databases.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.FQDN & " [" & Me.VersionNumber & "] - " & Me.MailboxDatabases.Sum(Function(db) db.MailboxCount).ToString & " Mailboxes"
            End Function
        End Class

        ''' <summary>
        ''' Common data for a database object: its own name and DN, plus the name, DN, FQDN and
        ''' version of the server named by msExchOwningServer. The five-argument constructor takes
        ''' the server data from the caller and leaves ServerVersion at 0.
        ''' </summary>
        Public MustInherit Class ExchangeDatabase
            Public ReadOnly Entry As DirectoryEntry
            Public ReadOnly Name As String
            Public ReadOnly DN As String
            Public ReadOnly ServerName As String
            Public ReadOnly ServerDN As String
            Public ReadOnly ServerFQDN As String
            Public ReadOnly ServerVersion As Integer

            Public Sub New(ByVal entry As DirectoryEntry, ByVal name As String, ByVal serverName As String, ByVal serverDN As String, ByVal serverFQDN As String)
                Me.Entry = entry
                Me.Name = name
                Me.ServerName = serverName
                Me.ServerDN = serverDN
                Me.ServerFQDN = serverFQDN
                Me.DN = GetStringProp(entry, "distinguishedName")
            End Sub

            Public Sub New(ByVal entry As DirectoryEntry)
                Me.Entry = entry
                Me.Name = GetStringProp(entry, "name")
                Me.DN = GetStringProp(entry, "distinguishedName")

                ' Binds to the owning server with the database entry's credentials. The server
                ' entry is disposed after its fields are copied.
                Using serverEntry = CloneDirEntry(entry, GetStringProp(entry, "msExchOwningServer"))
                    Me.ServerName = GetStringProp(serverEntry, "name")
                    Me.ServerFQDN = common.GetFQDNFromNetworkAddress(serverEntry)
                    Me.ServerDN = GetStringProp(serverEntry, "distinguishedName")

                    Dim VString As String = GetStringProp(serverEntry, "SerialNumber")
                    ' Checked in order with ElseIf, so the first matching substring decides the
                    ' version; text that matches none gives 2000.
                    If VString.Contains("ersion 15.0") Then
                        Me.ServerVersion = 2013
                    ElseIf VString.Contains("ersion 15.2") Then
                        Me.ServerVersion = 2019
                    ElseIf VString.Contains("ersion 15.1") Then
                        Me.ServerVersion = 2016
                    ElseIf VString.Contains("ersion 14") Then
                        Me.ServerVersion = 2010
                    ElseIf VString.Contains("ersion 8") Then
                        Me.ServerVersion = 2007
                    ElseIf VString.Contains("ersion 6.5") Then
                        Me.ServerVersion = 2003
                    ElseIf VString.Contains("ersion 5.5") Then
                        Me.ServerVersion = 55
                    Else
                        Me.ServerVersion = 2000
                    End If
                End Using
            End Sub

            ''' <summary>
            ''' Creates a new ExchangeServer for the owning server without database lists, so its
            ''' MailboxDatabases and PublicFolderDatabases are both empty.
            ''' </summary>
            Public Function GetServerEntry() As ExchangeServer
                Return New ExchangeServer(CloneDirEntry(Me.Entry, Me.ServerDN), Nothing, Nothing)
            End Function
        End Class

        Public Class ExchangePublicFolderDatabase
            Inherits ExchangeDatabase

            Public Sub New(ByVal entry As DirectoryEntry, ByVal name As String, ByVal serverName As String, ByVal serverDN As String, ByVal serverFQDN As String)
                MyBase.New(entry, name, serverName, serverDN, serverFQDN)
            End Sub

            Public Sub New(ByVal entry As DirectoryEntry)
                MyBase.New(entry)
            End Sub

            Public Overrides Function ToString() As String
                Return Me.Name
            End Function

        End Class

        Public Class ExchangeMailboxDatabase
            Inherits ExchangeDatabase

            ''' <summary>
            ''' Filled on the first access to Mailboxes and kept afterwards.
            ''' </summary>
            Private _mailboxes As New List(Of ExchangeMailbox)

            Public Sub New(ByVal entry As DirectoryEntry, ByVal name As String, ByVal serverName As String, ByVal serverDN As String, ByVal serverFQDN As String)
                MyBase.New(entry, name, serverName, serverDN, serverFQDN)
            End Sub

            Public Sub New(ByVal entry As DirectoryEntry)
                MyBase.New(entry)
            End Sub

            Public ReadOnly Property MailboxCount As Integer
                Get
                    Return Me.Mailboxes.Count
                End Get
            End Property

            ''' <summary>
            ''' Loads the homeMDBBL values in ranges of 1000 until a range comes back with fewer
            ''' values. Example: 2500 values load as 0-999 (1000), 1000-1999 (1000) and 2000-2999
            ''' (500), then loading stops. The cache is filled only while it is empty, so a database
            ''' with no mailboxes repeats the query on every access.
            ''' </summary>
            Public ReadOnly Property Mailboxes As ExchangeMailbox()
                Get
                    If Me._mailboxes.Count = 0 Then
                        Dim mbxDNs() = GetStringArray(Me.Entry, "homeMDBBL;range=0-999")
                        For Each mbxDN In mbxDNs
                            Me._mailboxes.Add(New ExchangeMailbox(Me.Entry, mbxDN))
                        Next

                        While mbxDNs.Length = 1000
                            ' The next range starts at the number of mailboxes already loaded and
                            ' covers 1000 more values.
                            mbxDNs = GetStringArray(Me.Entry, "homeMDBBL;range=" & Me._mailboxes.Count & "-" & (Me._mailboxes.Count + 999))
                            For Each mbxDN In mbxDNs
                                Me._mailboxes.Add(New ExchangeMailbox(Me.Entry, mbxDN))
                            Next
                        End While
                    End If

                    Return Me._mailboxes.ToArray
                End Get
            End Property

            Public Overrides Function ToString() As String
                Return Me.Name & " - " & Me.MailboxCount & " Mailboxes"
            End Function
        End Class

        ''' <summary>
        ''' Holds only the mailbox DN and the database entry used to reach it. Every other property
        ''' binds a fresh entry through GetEntry on first use and caches the answer.
        ''' </summary>
        Public Class ExchangeMailbox
            Public ReadOnly DN As String
            Private _dbEntry As DirectoryEntry
            Private _isPF As Boolean?

            Public ReadOnly Property IsPublicFolderMailbox As Boolean
                Get
                    If Not Me._isPF.HasValue Then
                        Using MbxEntry = GetEntry()
                            ' This is an equality test, not a bit test, so only a value of exactly
                            ' PublicFolderMailbox counts.
                            Dim rts = GetInt64Prop(MbxEntry, "msExchRecipientTypeDetails")

                            Me._isPF = (rts = RecipientTypeDetails.PublicFolderMailbox)
                        End Using
                    End If

                    Return Me._isPF
                End Get
            End Property

            Private _guid As System.Guid
            Public ReadOnly Property Guid As System.Guid
                Get
                    ' Guid.Empty marks the value as not loaded, since Nothing for a Guid is
                    ' Guid.Empty. msExchMailboxGuid must hold 16 bytes: a missing value gives an
                    ' empty array, and the Guid constructor then throws ArgumentException.
                    If Me._guid = Nothing Then
                        Using MbxEntry = GetEntry()
                            Me._guid = New System.Guid(GetBinaryProp(MbxEntry, "msExchMailboxGuid"))
                        End Using
                    End If

                    Return Me._guid
                End Get
            End Property

            Private _isHierarchy As Boolean?
            Public ReadOnly Property IsPublicFolderHierarchyMailbox As Boolean
                Get
                    If Not Me._isHierarchy.HasValue Then
                        ' Looks through the direct children of the services container for the
                        ' organization container. It then checks whether that container's
                        ' msExchDefaultPublicFolderMailbox text contains this mailbox's Guid in
                        ' its default hyphenated form, ignoring case. Each child is disposed as it
                        ' is visited, and reading Guid here may bind the mailbox entry.
                        Using configContainer = GetConfigContainer(Me._dbEntry, "cn=Microsoft Exchange,cn=Services")
                            For Each entry In configContainer.Children.Cast(Of DirectoryEntry)()
                                Using entry
                                    If entry.SchemaClassName = "msExchOrganizationContainer" Then
                                        Dim defaultHierarchyStr As String = GetStringProp(entry, "msExchDefaultPublicFolderMailbox")

                                        Me._isHierarchy = defaultHierarchyStr.IndexOf(Me.Guid.ToString, StringComparison.OrdinalIgnoreCase) >= 0
                                    End If
                                End Using
                            Next
                        End Using
                    End If

                    Return Me._isHierarchy
                End Get
            End Property

            ''' <summary>
            ''' Each call returns a new entry bound with the database entry's server and
            ''' credentials, and the caller disposes it.
            ''' </summary>
            Public Function GetEntry() As DirectoryEntry
                Return common.CloneDirEntry(Me._dbEntry, Me.DN)
            End Function

            Public Sub New(ByVal dbEntry As DirectoryEntry, ByVal mbxDN As String)
                Me.DN = mbxDN
                Me._dbEntry = dbEntry
            End Sub
        End Class
    End Class
#Region " Gets a domain object "
    '* GetAdObject
    '* PARAMETERS:
    '*      ObjectDN (String) - The distinguished name of the object to get.
    '*
    '*      Is55 (OPTIONAL) (Boolean) - Specifies if the directory in which the object resides
    '*          is a 5.5 directory or not.  (The username is then formatted as an X500 name
    '*          and only the server bind option is used.)
    '*
    '*      ServerLessBind (OPTIONAL) (Boolean) - If True then the ReadonlyServer bind
    '*          option is added.
    '*
    '*      refEx (OPTIONAL) (ByRef System.Exception) - A reference to a variable of type
    '*          Exception to hold the exception of the last failed bind attempt (if any).
    '*
    '* COMMENTS:
    '*      This function tries to bind to the object specified in three ways.  It first
    '*      binds with the path as given.  If that fails, the path is translated with
    '*      TranslateDNPath and the bind is attempted again.  If that also fails, a last
    '*      attempt is made with encryption enabled.
    '*      The objectDN that is passed in is assumed to be in any of the following
    '*      formats:
    '*      -   LDAP://Server/DN
    '*      -   GC://Server/DN
    '*      -   LDAP://DN
    '*      -   GC://DN
    '*      -   DN
    '*
    '*      If it has no ldap:// or gc:// prefix then LDAP:// is added.
    Private Shared Function DoADBind(ByVal Username As String, ByVal Password As String, ByVal Domain As String, ByVal BindOptions As AuthenticationTypes, ByVal Connectionstring As String, ByVal is55 As Boolean) As DirectoryEntry
        'This function contains common code that attempts to bind to the DE

        Dim StrNewUsername As String
        Dim DeBoundDE As DirectoryEntry

        ' For a 5.5 directory, the username becomes an X.500 name and the bind options are reduced
        ' to ServerBind alone. Example: user@dom gives cn=user,dc=dom,cn=admin, and a bare name
        ' with Domain d gives cn=name,dc=d,cn=admin. Otherwise, Domain is prefixed as
        ' Domain\Username when it is given.
        If is55 Then
            If Username.Contains("@") Then
                StrNewUsername = "cn=" & Username.Split("@"c)(0) & ",dc=" & Username.Split("@"c)(1) & ",cn=admin"
            ElseIf Username.Contains("/") Then
                StrNewUsername = "cn=" & Username.Split("/"c)(1) & ",dc=" & Username.Split("/"c)(0) & ",cn=admin"
            ElseIf Username.Contains("\") Then
                StrNewUsername = "cn=" & Username.Split("\"c)(1) & ",dc=" & Username.Split("\"c)(0) & ",cn=admin"
            Else
                StrNewUsername = "cn=" & Username & ",dc=" & domain & ",cn=admin"
            End If
            BindOptions = System.DirectoryServices.AuthenticationTypes.ServerBind
        Else
            If String.IsNullOrEmpty(domain) Then
                StrNewUsername = Username
            Else
                StrNewUsername = domain & "\" & Username
            End If
        End If

        If String.IsNullOrEmpty(Username) OrElse (String.IsNullOrEmpty(domain) AndAlso Username.IndexOfAny("@\/".ToCharArray) = -1) Then
            'Without a username, or with a bare name and no domain, bind without explicit credentials.
            DeBoundDE = New DirectoryEntry(Connectionstring)
        Else
            If Not Connectionstring.StartsWith("LDAP://cn=", StringComparison.OrdinalIgnoreCase) Then
                DeBoundDE = New DirectoryEntry(Connectionstring, StrNewUsername, Password, BindOptions Or AuthenticationTypes.ServerBind)
            Else
                DeBoundDE = New DirectoryEntry(Connectionstring, StrNewUsername, Password, BindOptions)
            End If
        End If

        ' GC paths and 5.5 directories skip the forced bind, so their failures only appear when
        ' the returned entry is first used.
        If Not Connectionstring.Contains("GC://") AndAlso Not is55 Then
            'Force the bind so that a failure surfaces here.
            Dim guid As String = DeBoundDE.NativeGuid
        End If

        Return DeBoundDE
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty or Nothing DN. When all three bind attempts fail, it also
    ''' returns Nothing and sets refEx, which holds only the last attempt's exception.
    ''' ServerLessBind adds ReadonlyServer to the Secure option that every attempt uses.
    ''' </summary>
    Public Shared Function GetAdObject(ByVal ObjectDN As String, Optional ByVal domain As String = "", Optional ByVal Username As String = "", Optional ByVal Password As String = "", Optional ByVal Is55 As Boolean = False, Optional ByVal ServerLessBind As Boolean = False, Optional ByRef refEx As Exception = Nothing) As DirectoryEntry
        Dim DE As DirectoryEntry = Nothing

        If ObjectDN = String.Empty Then
            Return Nothing
        End If

        Dim ConnectionString As String
        Dim BindOptions As AuthenticationTypes = AuthenticationTypes.Secure

        If ServerLessBind Then BindOptions = AuthenticationTypes.ReadonlyServer Or AuthenticationTypes.Secure

        If ObjectDN.Contains("LDAP://") Or ObjectDN.Contains("GC://") Then
            ConnectionString = ObjectDN
        Else
            'Could be in format cn=xxxx,dc=Domain,dc=com OR
            'server/o=xxxxx|cn=xxxxx/ou=xxx/dc=example
            ConnectionString = "LDAP://" & ObjectDN
        End If

        Try
            DE = DoADBind(Username, Password, domain, BindOptions, ConnectionString, Is55)
        Catch
            ' The retry uses TranslateDNPath's output, which escapes reserved characters in each
            ' RDN value. If the translation itself throws, control falls to the encryption
            ' attempt, which then reuses the untranslated string.
            Try
                'Try and figure out an appropriate ADSPath by parsing the object DN
                'given.
                ConnectionString = TranslateDNPath(ConnectionString)

                DE = DoADBind(Username, Password, domain, BindOptions, ConnectionString, Is55)
            Catch ex1 As Exception
                Try
                    ' The last attempt adds Encryption to the options used before.
                    BindOptions = BindOptions Or AuthenticationTypes.Encryption

                    DE = DoADBind(Username, Password, domain, BindOptions, ConnectionString, Is55)
                Catch ex As Exception
                    refEx = ex
                    DE = Nothing
                End Try
            End Try
        End Try

        Return DE
    End Function


    '* TranslateDNPath
    '* COMMENTS:
    '* Translates X500 distinguished name to the Win2k distinguished name.
    '* This function will translate the most commonly occurring special characters.
    '* To support all meta characters see. section 2.4 of rfc 2253
    '*  " + , ; < = > \
    '*
    '* PARAMETERS:
    '*      inputStr (String)  - A string containing the X500 DN to be translated.
    '*
    '* RETURN VALUES:
    '*      String - The translated ADsPath.
    Public Shared Function TranslateDNPath(ByVal inputStr As String) As String

        ' Only values that follow these attribute types are recognized. rdnPattern takes a value
        ' up to the next comma that starts another known type, or up to the end, so commas inside
        ' a value stay with it. Example: CN=Sales, East,OU=Groups,DC=a yields the values "Sales,
        ' East", "Groups" and "a".
        Dim commonAttributes As [String] = "DC|CN|OU|O|STREET|L|ST|C|UID"
        ' Create regex to find common attributes and value up to an unescaped , preceded  by ,
        Dim rdnPattern As String = String.Format("(?<=(?:,|^)(?<precede>{0})=).+?(?:(?=,(?:{0})=)|$)", commonAttributes)
        Dim token As String = ""
        Dim server As String = ""
        Dim port As String = ""
        Dim connectionType As String = ""

        'Extract any server, port, or connectionType present in inputStr
        Dim TargetDN As String = ExtractDN(inputStr, server, port, connectionType)
        Dim ADSPrefix As String = ""

        ' Begin reassembling the LDAP string with meta tags reinserted.
        If connectionType <> "" Then
            ADSPrefix = connectionType & "://"
            If server <> "" Then
                ADSPrefix = ADSPrefix & server
                If port <> "" Then
                    ADSPrefix = ADSPrefix & ":" & port
                End If
                ADSPrefix = ADSPrefix & "/"
            End If
        End If

        Dim sb As StringBuilder
        Try

            Dim r As New Regex(rdnPattern, RegexOptions.Compiled Or RegexOptions.Singleline Or RegexOptions.IgnoreCase)

            Dim m As MatchCollection = r.Matches(TargetDN)
            sb = New StringBuilder("")
            If m.Count > 0 Then
                ' The translateToken routine will perform all necessary escape sequences.


                For Each mat As Match In m
                    ' TranslateToken returns Nothing or an empty string on failure, and that is
                    ' turned into an ArgumentException naming the bad RDN. Attribute types keep
                    ' the casing they had in the input.
                    token = TranslateToken(mat.Value)
                    If String.IsNullOrEmpty(token) Then
                        Throw New System.ArgumentException(String.Format("TranslateDNPath: invalid RDN {0}", mat.Value))
                    End If
                    If sb.Length > 0 Then
                        ' Each RDN is rejoined with a comma, and the first has none before it.
                        ' Example: CN=Sales, East,OU=Groups,DC=a comes out as CN=Sales\2C
                        ' East,OU=Groups,DC=a.
                        sb.Append(String.Format(",{0}={1}", mat.Groups("precede").Value, token))
                    Else
                        ' For the first pass, no comma precedes value.
                        sb.Append(String.Format("{0}={1}", mat.Groups("precede").Value, token))
                    End If
                Next mat
            End If
        Catch x As Exception
            Throw
        End Try
        Return ADSPrefix & sb.ToString
    End Function

    '* TranslateToken
    '* COMMENTS:
    '* Translates a token of the X500 comma delimited path into ADS equivalent token.
    '* escape any special characters (not already escaped) that occurs in the value.
    '* This function will translate the most commonly occurring special characters.
    '* To support all meta characters see. section 2.4 of rfc 2253
    '*  " + , ; < = > \
    '* PARAMETERS:
    '*      inputStr (String)  - A string containing the X500 DN token to be translated.
    '* RETURN VALUES:
    '*      String - containing the encoded ldap compliant value segment.
    Public Shared Function TranslateToken(ByVal inputStr As String) As String
        ' Nothing or empty input gives Nothing, which TranslateDNPath treats as invalid.
        If inputStr Is Nothing OrElse inputStr = "" Then
            Return Nothing
        End If

        ' Begin by checking for the 2 special cases
        ' escaping leading and trailing space or # chars
        If inputStr.StartsWith(" ") Then
            ' A leading space or #, and a trailing space, are replaced by their hex escapes \20
            ' and \23. A trailing space that already follows a backslash is left alone. Example: "
            ' a " becomes "\20a\20".
            inputStr = "\" & Asc(" ").ToString("X2") & inputStr.Substring(1)
        ElseIf inputStr.StartsWith("#") Then
            inputStr = "\" & Asc("#").ToString("X2") & inputStr.Substring(1)
        End If
        If inputStr.EndsWith(" ") Then
            If Not inputStr.EndsWith("\ ") Then ' Don't add escape to an existing escaped space
                inputStr = inputStr.Substring(0, inputStr.Length - 1) & "\20"
            End If
        End If

        ' Do quick regex test for the presence of special characters.
        If Not Regex.IsMatch(inputStr, "[/<>;""=,+\r\n*]") Then
            ' A value with no character from the reserved set needs no escaping. A backslash alone
            ' does not trigger the encoding passes.
            Return inputStr
        End If
        ' Example of the two passes: in a\,b the comma is already escaped, so the first pass
        ' writes it as hex after the existing backslash, giving a\2Cb. The second pass leaves \2C
        ' alone and would turn an unescaped + into \2B. Any regex failure returns an empty string.
        Try
            ' NOTE: The following 2 functions must be called in this order to perform all escapes correctly.

            ' The first function (de-escape) is used to detect bogus double escape (for ex. \\* instead of \*)
            ' For that reason "\" is ignored here.
            '
            '  The second function perform the escape for everything else on the first pass. (missing escapes)
            '
            Return EncodeTokenIntoHexByPattern(EncodeTokenIntoHexByPattern(inputStr, "(?<=\\)(?<reserved>[/<>;""=,+\r\n*])|(?<=\\)(?<reserved>\\)(?![/<>;""=,+\r\n*])", "reserved", True), "(?<!\\)(?<reserved>[/<>;""=,+\r\n*])|(?<reserved>\\)(?![1-9a-f]{2})", "reserved", False)
        Catch
            Return String.Empty
        End Try

    End Function

    Private Shared Function ExtractDN(ByVal inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String
        Dim retVal As String = ""
        Dim m As Match = Regex.Match(inputStr, "(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:CN|OU|DC|O|STREET|L|ST|C|UID)=.+)", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        If m.Success Then
            retVal = m.Groups("dn").Value
            If m.Groups("ConnType").Success Then
                connectionType = m.Groups("ConnType").Value.ToUpper
            End If
            If m.Groups("server").Success Then
                server = m.Groups("server").Value
            End If
            If m.Groups("port").Success Then
                port = m.Groups("port").Value
            End If
        Else
            Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Rewrites each character captured by the replGrp group as two hex digits and copies the text
    ''' between matches unchanged. With ignoreBackSlash True the hex follows the backslash already
    ''' in the input; with False a new backslash is written first. Each match replaces exactly one
    ''' character, because the index moves one past it. Example: a,b with the unescaped-character
    ''' pattern gives a\2Cb.
    ''' </summary>
    Private Shared Function EncodeTokenIntoHexByPattern(ByVal inputStr As String, ByVal pattern As String, ByVal replGrp As String, Optional ByVal ignoreBackSlash As Boolean = True, Optional ByVal regexOptions As RegexOptions = RegexOptions.Singleline Or RegexOptions.IgnoreCase) As String
        Dim m As MatchCollection = Regex.Matches(inputStr, pattern, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Dim sb As New StringBuilder
        Dim mat As Match
        If m.Count > 0 Then
            Dim ind As Integer = 0
            For Each mat In m
                Dim reservedCharStart As Integer = mat.Groups(replGrp).Captures.Item(0).Index
                sb.Append(inputStr.Substring(ind, reservedCharStart - ind))
                If ignoreBackSlash Then
                    sb.Append(Asc(mat.Groups(replGrp).Value).ToString("X2"))
                Else
                    sb.Append("\")
                    sb.Append(Asc(mat.Groups(replGrp).Value).ToString("X2"))
                End If
                ind = mat.Groups(replGrp).Captures.Item(0).Index + 1
            Next
            sb.Append(inputStr.Substring(ind, inputStr.Length - ind))

        Else
            sb.Append(inputStr)
        End If
        Return sb.ToString
    End Function
#End Region


    ''' <summary>
    ''' Dispatch interface of the large-integer COM object that holds 64-bit attribute values.
    ''' GetProp and GetInt64Prop test for it and combine HighPart and LowPart into an Int64.
    ''' </summary>
    <Runtime.InteropServices.ComImport(), _
     Runtime.InteropServices.Guid("9068270B-0939-11D1-8BE1-00C04FD8D503"), _
     Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)> _
    Private Interface IADLargeInt
        Property HighPart() As Integer
        Property LowPart() As Integer
    End Interface

    'Due to .NET converting the I8 Adsintype to a string, we must create a fake
    'COM object and create it using CoClass semantics.
    <Runtime.InteropServices.ComImport(), _
     Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None), _
     Runtime.InteropServices.Guid("927971F5-0939-11D1-8BE1-00C04FD8D503"), _
     Runtime.InteropServices.TypeLibType(Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)> _
    Private Class ADLargeInt
        Implements IADLargeInt
        ''' <summary>
        ''' SetProp creates this class to write Long values, and the DispIds tie each property to
        ''' the COM object's dispatch members.
        ''' </summary>
        <Runtime.InteropServices.DispId(2)>
        Public Property HighPart() As Integer Implements IADLargeInt.HighPart
        <Runtime.InteropServices.DispId(3)>
        Public Property LowPart() As Integer Implements IADLargeInt.LowPart
    End Class

    ''' <summary>
    ''' 64-bit flag values of msExchRecipientTypeDetails. ExchangeMailbox compares against
    ''' PublicFolderMailbox for equality, and the public folder mailbox search in
    ''' ExchServersAndDatabases uses that member's decimal value, 68719476736.
    ''' AllUniqueRecipientTypes sets every bit up to and including GroupMailbox's.
    ''' </summary>
    <Flags()>
    Public Enum RecipientTypeDetails As Long
        None = &H0
        UserMailbox = &H1
        LinkedMailbox = &H2
        SharedMailbox = &H4
        LegacyMailbox = &H8
        RoomMailbox = &H10
        EquipmentMailbox = &H20
        MailContact = &H40
        MailUser = &H80
        MailUniversalDistributionGroup = &H100
        MailNonUniversalGroup = &H200
        MailUniversalSecurityGroup = &H400
        DynamicDistributionGroup = &H800
        PublicFolder = &H1000
        SystemAttendantMailbox = &H2000
        SystemMailbox = &H4000
        MailForestContact = &H8000
        User = &H10000
        Contact = &H20000
        UniversalDistributionGroup = &H40000
        UniversalSecurityGroup = &H80000
        NonUniversalGroup = &H100000
        DisabledUser = &H200000
        MicrosoftExchange = &H400000
        ArbitrationMailbox = &H800000
        MailboxPlan = &H1000000
        LinkedUser = &H2000000
        RoomList = &H10000000
        DiscoveryMailbox = &H20000000
        RoleGroup = &H40000000
        RemoteUserMailbox = &H80000000
        Computer = &H100000000
        RemoteRoomMailbox = &H200000000L
        RemoteEquipmentMailbox = &H400000000L
        RemoteSharedMailbox = &H800000000L
        PublicFolderMailbox = &H1000000000L
        TeamMailbox = &H2000000000L
        RemoteTeamMailbox = &H4000000000L
        MonitoringMailbox = &H8000000000L
        GroupMailbox = &H10000000000L
        AllUniqueRecipientTypes = &H1FFFFFFFFFFL
    End Enum

#Region " Search Related Methods "
    ''' <summary>
    ''' Returns a bound entry for every match of searchFilter in searchRoot's subtree. All
    ''' attributes are requested because no property list is passed, and the caller owns the
    ''' entries.
    ''' </summary>
    Public Shared Function FindDirectoryObject(ByVal searchRoot As DirectoryEntry, ByVal searchFilter As String) As DirectoryEntry()
        Dim RetList As New List(Of DirectoryEntry)
        Using DS = CreateDirectorySearcher(True, searchRoot, SearchScope.Subtree, searchFilter)
            Using SRC = DS.FindAll()
                For Each SR As SearchResult In SRC
                    RetList.Add(SR.GetDirectoryEntry)
                Next
            End Using
        End Using

        Return RetList.ToArray()
    End Function

    ''' <summary>
    ''' Searches everything under RootDE with the match-all filter (objectClass=*).
    ''' </summary>
    Public Shared Function CreateDirectorySearcher(ByVal CacheResults As Boolean, ByVal RootDE As DirectoryEntry, ByVal Scope As SearchScope) As DirectorySearcher
        Return CreateDirectorySearcher(CacheResults, RootDE, Scope, "(objectClass=*)")
    End Function

    ''' <summary>
    ''' Factory for every search in this class. When PropertiesToLoad is empty, the list stays
    ''' empty, and the searcher then returns all attributes. PageSize 99 turns on paged results, so
    ''' FindAll can return more entries than a single page. Referrals are chased only when external,
    ''' and the server, client and page time limits are all five minutes. The searcher uses RootDE's
    ''' server and credentials, and the caller should dispose it.
    ''' </summary>
    Public Shared Function CreateDirectorySearcher(ByVal CacheResults As Boolean, ByVal RootDE As DirectoryEntry, ByVal Scope As SearchScope, ByVal Filter As String, ParamArray PropertiesToLoad() As String) As DirectorySearcher
        If RootDE Is Nothing Then Throw New ArgumentNullException("RootDE parameter is null")
        ' ParamArray gives an empty array when no names are passed, so this check throws only when
        ' Nothing is passed explicitly.
        If PropertiesToLoad Is Nothing Then Throw New ArgumentNullException("PropertiesToLoad parameter is null or empty.")

        Dim DS As New DirectorySearcher(RootDE)
        With DS
            .PropertiesToLoad.Clear()
            If Not PropertiesToLoad Is Nothing AndAlso Not PropertiesToLoad.Length = 0 Then
                .PropertiesToLoad.AddRange(PropertiesToLoad)
            End If
            .SearchScope = Scope
            .PageSize = 99
            .ReferralChasing = ReferralChasingOption.External

            .Filter = Filter
            .ServerTimeLimit = New TimeSpan(0, 5, 0)
            .CacheResults = CacheResults
            .ClientTimeout = New TimeSpan(0, 5, 0)
            .ServerPageTimeLimit = New TimeSpan(0, 5, 0)
        End With

        Return DS
    End Function

#End Region

    ''' <summary>
    ''' Lazily yields every value of a multi-valued attribute using ranged reads of 1024 values, so
    ''' a caller that stops early avoids further round trips. A range with fewer than 1024 values
    ''' ends the loop. Example: 2500 values load as 0-1023, 1024-2047 and 2048-3071, and the last
    ''' range gives 452. Nothing values are yielded as Nothing, and all other values as their
    ''' ToString text.
    ''' </summary>
    Public Shared Iterator Function GetLargeStringPropArray(ByVal entry As DirectoryEntry, ByVal propertyName As String) As IEnumerable(Of String)
        Dim pageSize As Integer = 1024
        Dim low As Integer = 0
        Dim high As Integer = low + pageSize - 1
        Dim rangeCount As Integer = 0
        Dim rangeValue As String
        Dim readRemainder As Boolean

        Do
            rangeValue = String.Format("{0};range={1}-{2}", propertyName, low, high)
            rangeCount = 0

            Try
                entry.RefreshCache(New String() {rangeValue})
                Dim propCollection As PropertyValueCollection = entry.Properties(propertyName)

                For Each addr In propCollection
                    Yield If(addr Is Nothing, Nothing, addr.ToString())
                    rangeCount += 1
                Next

                If rangeCount < pageSize Then
                    Exit Do
                Else
                    low = high + 1
                    high = low + pageSize - 1
                End If
            Catch ex As DirectoryServicesCOMException
                ' When the server reports NoSuchObjectOnServer for a range, the remainder is read
                ' once with the open-ended range low-*. Any other directory error is rethrown.
                ' Values yielded before the error have already reached the caller.
                If ex.ErrorCode = Utilities.ErrorCode.NoSuchObjectOnServer Then
                    readRemainder = True
                Else
                    Throw
                End If
                Exit Do
            End Try
        Loop

        If readRemainder Then
            rangeValue = String.Format("{0};range={1}-*", propertyName, low)
            entry.RefreshCache(New String() {rangeValue})
            Dim starCollection As PropertyValueCollection = entry.Properties(propertyName)
            For Each addr In starCollection
                Yield If(addr Is Nothing, Nothing, addr.ToString())
            Next
        End If
    End Function

End Class
