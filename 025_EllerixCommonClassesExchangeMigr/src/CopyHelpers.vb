Imports System.IO
Imports Mapi.NET

' One copied message: source entry ID (the key) and the target copy it produced.
Public Class DupeTableItem
    Public Property Modified As Date
    Public Property Subject As String
    Public Property ParentFolderEntryID As String
    Public Property SourceEntryID As String
    Public Property TargetEntryID As EntryID

    Public Sub New()
    End Sub

    Public Sub New(modified As Date, subject As String, parentFolderEntryID As String, sourceEntryID As String, targetEntryID As EntryID)
        Me.Modified = modified
        Me.Subject = subject
        Me.ParentFolderEntryID = parentFolderEntryID
        Me.SourceEntryID = sourceEntryID
        Me.TargetEntryID = targetEntryID
    End Sub
End Class

' XML form of a DupeTableItem kept in a folder's IPM.Ellerix.DupeTable.1 message.
Public Class SerializableDupeTableItem
    Public Modified As Date
    Public Subject As String
    Public ParentFolderEntryID As String
    Public SourceEntryID As String
    Public TargetEntryID As String

    Public Sub New()
    End Sub

    Public Sub New(item As DupeTableItem, key As String)
        Modified = item.Modified
        Subject = item.Subject
        ParentFolderEntryID = item.ParentFolderEntryID
        SourceEntryID = key
        TargetEntryID = item.TargetEntryID
    End Sub
End Class

' Per-folder restriction from the FolderRestrictions registry key: "maximum age in days,maximum size in bytes" (0 = none).
Public Class FolderRestriction
    Public ReadOnly MaxAgeInDays As Integer
    Public ReadOnly MaxSizeInBytes As Long

    Public Sub New(setting As String)
        Dim parts = setting.Split(","c)
        Integer.TryParse(parts(0), MaxAgeInDays)
        If parts.Length > 1 Then Long.TryParse(parts(1), MaxSizeInBytes)
    End Sub

    Public Function Allows(msg As Message) As Boolean
        Return (MaxAgeInDays <= 0 OrElse msg.LastModificationTime >= Today.AddDays(-MaxAgeInDays)) AndAlso (MaxSizeInBytes <= 0 OrElse msg.MessageSize <= MaxSizeInBytes)
    End Function
End Class

Public Class CopyMessageResult
End Class

' DataRecopyOption registry flags: what to do with a message already in the dupe table (0 = copy every message).
<Flags> Public Enum ExistingItemFlag
    OverwriteModified = 1
    SkipExisting = 2
    ValidateTargetExistsBeforeSkip = 4
    OverWriteExisting = 8
    CopyNonExisting = 16
    CopyNew = 32
End Enum

' Source folders met in this pass: when copied, their parent and the target folder.
Public Class FolderStructureHistory
    Public ReadOnly StoreGuid As Guid
    Public ReadOnly Folders As New Dictionary(Of String, (Copied As Date, ParentID As String, TargetID As String))

    Public Sub New(storeGuid As Guid)
        Me.StoreGuid = storeGuid
    End Sub

    Public Sub [Set](folderID As EntryID, copied As Date, parentID As EntryID, targetID As EntryID)
        Folders(folderID.ToString) = (copied, parentID.ToString, targetID.ToString)
    End Sub
End Class

' One cached folder permission, keyed by the delegate's legacyExchangeDN.
Public Class DelegateCacheItem
    Private _rights As Integer
    Public OriginalDelegateID As String
    Public ResolvedID As String = ""
    Public Restored As Boolean
    Public DateRestored As Date
    Public IsDirty As Boolean

    Public Property Rights As Integer
        Get
            Return _rights
        End Get
        Set(value As Integer)
            _rights = value
            IsDirty = True
        End Set
    End Property

    Public Shared Function FromACE(ace As Wrappers.AccessControlEntry) As DelegateCacheItem
        Return New DelegateCacheItem With {.OriginalDelegateID = ace.X500, .Rights = CInt(ace.Rights)}
    End Function

    Public Function ToBytes() As Byte()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(OriginalDelegateID)
            w.Write(If(ResolvedID, ""))
            w.Write(Restored)
            w.Write(DateRestored.ToBinary())
            w.Write(_rights)
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Narrowing Operator CType(data As Byte()) As DelegateCacheItem
        Using r As New BinaryReader(New MemoryStream(data))
            Return New DelegateCacheItem With {.OriginalDelegateID = r.ReadString(), .ResolvedID = r.ReadString(), .Restored = r.ReadBoolean(), .DateRestored = Date.FromBinary(r.ReadInt64()), ._rights = r.ReadInt32()}
        End Using
    End Operator
End Class

' Host name to address replacements for the MAPI connections (Outlook Anywhere behind a load balancer).
Public Class DnsShim
    Public Event Status(ByVal message As String)
    Public ReadOnly Replacements As New Dictionary(Of String, System.Net.IPAddress)(StringComparer.OrdinalIgnoreCase)
    Public Suspended As Boolean
    Private _enabled As Boolean

    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
            RaiseEvent Status(String.Format("DNS replacement {0}: {1}", If(value, "enabled", "disabled"), String.Join(", ", Replacements.Select(Function(kv) kv.Key & "=" & kv.Value.ToString()))))
        End Set
    End Property
End Class
