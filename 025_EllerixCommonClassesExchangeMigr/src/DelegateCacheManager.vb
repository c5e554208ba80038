Imports Mapi.NET
Imports System.IO
Imports System.Threading

''' <summary>
''' In order for migration tools with Shared data stores to preform migration tasks within the datastore 
''' it requires that the individual rights for all users protected by that store can be cached. This is required due 
''' to the ability for exchange to remove the Delegatation rights from the object where the user no longer has rights 
''' to utilize the object themselves. 
''' The DelegateCacheManager provides the ability to maintain this information between calls that are destructive and 
''' is essential when migrating to UnifiedStore servers as the rights are stripped prior to any existing and capable third party 
''' tools being able to capture the information. 
''' </summary>
Public Class DelegateCacheManager

    ''' <summary>
    ''' The structure of this attribute is Folder, Dictionary<string,DelegateCacheItem>> where string is the Delegate DN
    ''' </summary>
    Private _delegates As Dictionary(Of String, Dictionary(Of String, DelegateCacheItem))
    ''' <summary>
    ''' True after LoadCache or SaveChanges had to create the cache message, or when LoadCache
    ''' found an empty stream or a zero folder count.
    ''' </summary>
    Private _isNew As Boolean
    Private _store As Store
    Private ReadOnly _streamLocker As Mutex

    Public Sub New(ByVal mailbox As Store)
        _store = mailbox
        ' Folder keys are EntryID.ToString values compared without case, so every lookup below
        ' must use that same ToString form.
        _delegates = New Dictionary(Of String, Dictionary(Of String, DelegateCacheItem))(System.StringComparer.OrdinalIgnoreCase)
    End Sub

    ''' <summary>
    ''' Wrapper method to add a single DelegateCacheItem instance into the collection of delegates for the referenced folder
    ''' </summary>
    Public Sub AddDelegate(ByVal folderID As EntryID, ByVal [delegate] As DelegateCacheItem)
        ' Goes through the bulk path so the rule of skipping entries already present applies
        ' to single adds too.
        AddDelegates(folderID, New DelegateCacheItem() {[delegate]})
    End Sub

    ''' <summary>
    ''' The AddDelegates funciton provides the ability bulk add new delegations against specific folders
    ''' </summary>
    ''' <param name="folderID">The Clear EntryID of the object that the specified delegate has delegated rights for</param>
    ''' <param name="delegates">An array of DelegateCacheItems, generated from an existing ACL to be added</param>
    ''' <returns>An integer defining the count of delegate entries added to the system.</returns>
    Public Function AddDelegates(ByVal folderID As EntryID, ByVal delegates() As DelegateCacheItem) As Integer
        'First check to verify whether this object has delegates assigned yet
        If Not _delegates.ContainsKey(folderID.ToString) Then
            ' The folder entry is created even when the array is empty, so
            ' HasDelegatesForFolder then returns True for a folder with no delegates.
            _delegates(folderID.ToString) = New Dictionary(Of String, DelegateCacheItem)(System.StringComparer.OrdinalIgnoreCase)
        End If
        Dim result As Integer
        'Now add the delegates IF they have not yet been added
        For Each entry As DelegateCacheItem In delegates
            ' An existing entry is kept, not replaced, and a repeated OriginalDelegateID
            ' within the same array is counted once. Example: two new items plus one already
            ' cached returns 2.
            If Not _delegates(folderID.ToString).ContainsKey(entry.OriginalDelegateID) Then
                _delegates(folderID.ToString)(entry.OriginalDelegateID) = entry
                result += 1
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Return a Dictionary object containing all Delegates within the cache collection.
    ''' </summary>
    Public Function GetAllDelegates() As Dictionary(Of EntryID, DelegateCacheItem())
        Dim result As New Dictionary(Of EntryID, DelegateCacheItem())
        For Each folderinstance In _delegates
            ' CType from String relies on a conversion defined by EntryID that turns the
            ' ToString key back into an EntryID.
            result(CType(folderinstance.Key, EntryID)) = folderinstance.Value.Values.ToArray
        Next
        Return result
    End Function

    ''' <summary>
    ''' The GetDelegate function provides the ability to retrieve individual delegate instances from Delegate Manager
    ''' </summary>
    ''' <param name="FolderID">The clear EntryID of the folder to perform the lookup on</param>
    ''' <param name="UserDN">The Exchange Distinguished name of the user</param>
    ''' <returns>Returns the DelegateCacheItem object if it exists or Nothing (Nil) if there is no delegate for the Folder Supplied</returns>
    Public Function GetDelegate(ByVal folderID As EntryID, ByVal userDN As String) As DelegateCacheItem
        'First determine if the folder has any delegates assigned 
        If Not _delegates.ContainsKey(folderID.ToString) Then Return Nothing
        'Next determine if the delegate user exists
        If Not _delegates(folderID.ToString).ContainsKey(userDN) Then Return Nothing
        ' Delegate keys are OriginalDelegateID values, compared without case.
        Return _delegates(folderID.ToString)(userDN)
    End Function

    ''' <summary>
    ''' The GetDelegates function allows the caller to specify the EntryID of an object and the system will return all delegates for that object with the ability to limit the results to just delegates that have not yet been restored.
    ''' </summary>
    ''' <param name="folderID">The Clear EntryID of the object to retrieve all delegates for</param>
    ''' <returns>A Dictionary(of String, DelegateCacheItem) object containing the collection of Delegates for the object and their current enabled rights. Where the string is a distinguished name of the delegation entry.</returns>
    Public Function GetDelegates(ByVal folderID As EntryID, ByVal OnlyUnrestored As Boolean) As Dictionary(Of String, DelegateCacheItem)
        ' An unknown folder yields a new empty dictionary rather than Nothing.
        If Not _delegates.ContainsKey(folderID.ToString) Then Return New Dictionary(Of String, DelegateCacheItem)
        If OnlyUnrestored Then
            ' Builds a copy, so changes made to it do not reach the cache.
            Return _delegates(folderID.ToString).Values.Where(Function(__) __.Restored = False).ToDictionary(Function(__) (__.OriginalDelegateID), System.StringComparer.OrdinalIgnoreCase)
        Else
            ' Returns the cache's own dictionary, so adding or removing entries through it
            ' changes the cache and what SaveChanges writes.
            Return _delegates(folderID.ToString)
        End If
    End Function

    ''' <summary>
    ''' The GetResolvedDelegate function allows the caller to specify the EntryID of the object to be referenced and the Resolved DN of the user that they are looking for, from the resolved DN the resolved SMTP given to the user will be provided with the matching delegate information.
    ''' </summary>
    Public Function GetResolvedDelegate(ByVal folderID As EntryID, ByVal resolvedDN As String) As DelegateCacheItem
        If Not _delegates.ContainsKey(folderID.ToString) Then Return Nothing
        ' When nothing matches, FirstOrDefault yields a default pair whose Value is Nothing.
        Return _delegates(folderID.ToString).FirstOrDefault(Function(__ As KeyValuePair(Of String, DelegateCacheItem)) __.Value.ResolvedID.Equals(resolvedDN, StringComparison.OrdinalIgnoreCase)).Value
    End Function

    ''' <summary>
    ''' Test if any delegates exist for the provided Folder ID
    ''' </summary>
    Public Function HasDelegatesForFolder(ByVal folderID As EntryID) As Boolean
        Return _delegates.ContainsKey(folderID.ToString)
    End Function

    ''' <summary>
    ''' Replaces the whole in-memory cache with what is stored in the hidden associated message
    ''' of the IPM subtree, creating that message if none exists. Anything added before this
    ''' call is lost.
    ''' </summary>
    Public Sub LoadCache()
        Dim CacheFolderClass As String = "Ellerix.DelegateCache.v2"
        'First check to verify whether the delegation cache folder exists in the target database.
        'Begin by attempting to open the folder and if it doesn't exist create it using the iterate eidsContents flag if possible
        Dim CacheMessage As Message = Nothing
        Dim openError As Exception = Nothing
        Try
            Using Subtree As Folder = _store.GetIPMSubtreeFolder(Flags.StoreOpenEntryFlags.IpmEntry Or Flags.StoreOpenEntryFlags.LoadHintedObjects Or Flags.StoreOpenEntryFlags.Modify)
                ' If several associated messages carry the cache class, the last one that
                ' opens is used.
                For Each Msg As Wrappers.MessageRow In Subtree.IterateAssociatedContents(Tags.PR_SUBJECT_W, Tags.PR_MESSAGE_CLASS_W)
                    If Msg.MessageClass = CacheFolderClass Then
                        Try
                            Dim opened As Message = _store.ItemFromID(Msg.EntryID, Flags.StoreOpenEntryFlags.IpmEntry Or Flags.StoreOpenEntryFlags.LoadHintedObjects Or Flags.StoreOpenEntryFlags.Modify)
                            If CacheMessage IsNot Nothing Then CacheMessage.Dispose()
                            CacheMessage = opened
                        Catch ex As Exception
                            openError = ex
                        End Try
                    End If
                Next

                'If the CacheMessage object is Nothing, then the folder and message doesn't exist so create it.
                If CacheMessage Is Nothing Then
                    ' An open failure is rethrown only when no matching message could be
                    ' opened, so a new cache message is not created beside one that exists but
                    ' failed to open.
                    If openError IsNot Nothing Then Throw openError
                    ' Created as an associated item so it stays out of the subtree's normal
                    ' contents.
                    CacheMessage = Subtree.NewItem(Flags.CreateMessageFlags.Associated, Flags.PR_MESSAGE_FLAGS.MSGFLAG_UNMODIFIED, "IPM.Note")
                    CacheMessage.MessageClass = CacheFolderClass
                    CacheMessage.SaveChanges(KeepOpen:=False)
                    _isNew = True
                End If
            End Using
            'We now know that the message and hidden folder exist and we have a handle to the message so attempt to load the delegates
            Using MessageStream As Wrappers.MapiStream = CacheMessage.PropStream(Tags.PR_BODY, False)
                Dim reader As BinaryReader = New BinaryReader(MessageStream, System.Text.Encoding.Default)
                ' Cleared before reading, so an exception part way through leaves only the
                ' folders read so far.
                _delegates = New Dictionary(Of String, Dictionary(Of String, DelegateCacheItem))(System.StringComparer.OrdinalIgnoreCase)
                ' Fewer than 4 bytes cannot hold the leading Int32 folder count, so the cache
                ' is treated as empty.
                If MessageStream.Length < 4 Then
                    _isNew = True
                    Return
                End If
                Dim FolderCount As Integer = reader.ReadInt32()
                If FolderCount = 0 Then
                    _isNew = True
                    Return
                End If
                ' The layout must mirror SaveChanges: an Int32 folder count, then per folder a
                ' length-prefixed string key and an Int32 delegate count, then per delegate an
                ' Int32 byte length followed by that many bytes.
                For Entry As Integer = 0 To FolderCount - 1
                    Dim FolderDN As String = reader.ReadString()
                    Dim DelegateDict As New Dictionary(Of String, DelegateCacheItem)(System.StringComparer.OrdinalIgnoreCase)
                    Dim DelegateCount As Integer = reader.ReadInt32()
                    For delegs As Integer = 0 To DelegateCount - 1
                        Dim length As Integer = reader.ReadInt32
                        ' Relies on a conversion from Byte() defined by DelegateCacheItem,
                        ' read back from the bytes ToBytes produced.
                        Dim DlgEntry As DelegateCacheItem = CType(reader.ReadBytes(length), DelegateCacheItem)
                        ' Add throws on a repeated OriginalDelegateID within one folder, and
                        ' the outer Add throws on a repeated folder key.
                        DelegateDict.Add(DlgEntry.OriginalDelegateID, DlgEntry)
                    Next
                    _delegates.Add(FolderDN, DelegateDict)
                Next
            End Using
        Finally
            ' The subtree is released by its Using block, so only the message is released
            ' here.
            If CacheMessage IsNot Nothing Then CacheMessage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The ACE is converted first, and the converted item must report IsDirty or
    ''' ModifyDelegates throws.
    ''' </summary>
    Public Sub ModifyDelegate(ByVal folderID As EntryID, ByVal dlg As Wrappers.AccessControlEntry)
        ModifyDelegates(folderID, New DelegateCacheItem() {DelegateCacheItem.FromACE(dlg)})
    End Sub

    ''' <summary>
    ''' Updates Rights only, and only for delegates already cached for the folder; unknown IDs
    ''' are skipped without error.
    ''' </summary>
    Public Sub ModifyDelegates(ByVal folderID As EntryID, ByVal delegates() As DelegateCacheItem)
        If Not _delegates.ContainsKey(folderID.ToString) Then Throw New ApplicationException("The no delegates exist to be updated for the selected folderID")
        ' An empty array also throws here, since All is True for no elements. Once any item is
        ' dirty, Rights is copied for every matching item, dirty or not.
        If delegates.All(Function(__) Not __.IsDirty) Then Throw New ApplicationException("None of the delegates supplied have values to be updated.")

        For Each dlg As DelegateCacheItem In delegates
            If _delegates(folderID.ToString).ContainsKey(dlg.OriginalDelegateID) Then
                _delegates(folderID.ToString)(dlg.OriginalDelegateID).Rights = dlg.Rights
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the whole in-memory cache into the body of the hidden cache message, finding or
    ''' creating that message the same way LoadCache does.
    ''' </summary>
    Public Sub SaveChanges()
        Dim CacheFolderClass As String = "Ellerix.DelegateCache.v2"
        'First check to verify whether the delegation cache folder exists in the target database.
        'Begin by attempting to open the folder and if it doesn't exist create it using the iterate eidsContents flag if possible
        Dim CacheMessage As Message = Nothing
        Dim ex As Exception = Nothing
        Try
            Using Subtree As Folder = _store.GetIPMSubtreeFolder(Flags.StoreOpenEntryFlags.IpmEntry Or Flags.StoreOpenEntryFlags.LoadHintedObjects Or Flags.StoreOpenEntryFlags.Modify)
                For Each Msg As Wrappers.MessageRow In Subtree.IterateAssociatedContents(Tags.PR_SUBJECT_W, Tags.PR_MESSAGE_CLASS_W)
                    If Msg.MessageClass = CacheFolderClass Then
                        Try
                            Dim opened As Message = _store.ItemFromID(Msg.EntryID, Flags.StoreOpenEntryFlags.IpmEntry Or Flags.StoreOpenEntryFlags.LoadHintedObjects Or Flags.StoreOpenEntryFlags.Modify)
                            If CacheMessage IsNot Nothing Then CacheMessage.Dispose()
                            CacheMessage = opened
                        Catch ex1 As Exception
                            ex = ex1
                        End Try
                    End If
                Next

                'If the CacheMessage object is Nothing, then the folder and message doesn't exist so create it.
                If CacheMessage Is Nothing Then
                    If ex IsNot Nothing Then Throw ex
                    CacheMessage = Subtree.NewItem(Flags.CreateMessageFlags.Associated, Flags.PR_MESSAGE_FLAGS.MSGFLAG_UNMODIFIED, "IPM.Note")
                    CacheMessage.MessageClass = CacheFolderClass
                    CacheMessage.SaveChanges(KeepOpen:=True)
                    _isNew = True
                End If
            End Using
            'We now know that the message and hidden folder exist and we have a handle to the message so attempt to save the delegates
            Using MessageStream As Wrappers.MapiStream = CacheMessage.PropStream(Tags.PR_BODY, True)
                ' Must use the same encoding as the BinaryReader in LoadCache or the folder
                ' keys will not read back.
                Dim writer As BinaryWriter = New BinaryWriter(MessageStream, System.Text.Encoding.Default)
                'Write the number of folders with entries
                writer.Write(_delegates.Count)
                For Each fldr In _delegates
                    'Write the folder DN
                    writer.Write(fldr.Key)
                    'Write the number of Delegates to be written
                    writer.Write(fldr.Value.Count)
                    For Each DelegateItem In fldr.Value
                        Dim data() As Byte = DelegateItem.Value.ToBytes
                        ' Each item is length-prefixed so LoadCache can read exactly its bytes
                        ' without knowing the item layout.
                        writer.Write(data.Length)
                        writer.Write(data)
                    Next
                Next
            End Using
            'Finally save the changes to the Message object
            CacheMessage.SaveChanges(KeepOpen:=False)
        Finally
            If CacheMessage IsNot Nothing Then CacheMessage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lets callers tell a first run, where nothing has been stored yet, from a cache that held
    ''' data.
    ''' </summary>
    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isNew
        End Get
    End Property


End Class
