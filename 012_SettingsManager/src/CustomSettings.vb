Imports System.Data
Imports Microsoft.Win32
Imports System.Linq

''' <summary>
''' A named container stored as a subkey of its parent's key. Containers can nest to any depth.
''' </summary>
Public Class CustomSettings : Inherits Properties

    Public Sub New(parentSettings As Properties, SettingsName As String)
        MyBase.New(parentSettings, SettingsName)
        ' Here ContainerName is just the given name.
        ContainerName = SettingsName
    End Sub

    Friend Sub New(key As RegistryKey)
        MyBase.New(key)
        ' Here ContainerName is the full key path, such as HKEY_CURRENT_USER\Software\A\B, not
        ' just B.
        ContainerName = key.Name
    End Sub

    Public ReadOnly Property ContainerName As String

    ''' <summary>
    ''' Returns the settings of the named child container.
    ''' </summary>
    ''' <param name="name">The name of the child container.</param>
    Default Public ReadOnly Property NamedSettings(name As String) As CustomSettings
        Get
            Return New CustomSettings(Me, name)
        End Get
    End Property

    ''' <summary>
    ''' Renames the settings container within its parent.
    ''' </summary>
    ''' <param name="newName">The new name of the container.</param>
    ''' <exception cref="DuplicateNameException"/>
    Public Sub ChangeContainerName(newName As String)
        ' Rejects newName when the parent already has a child of that name, ignoring case as
        ' registry key names do.
        If Parent.Children.Any(Function(__) __.Equals(newName, StringComparison.OrdinalIgnoreCase)) Then _
            Throw New DuplicateNameException($"A value already exists with the name '{newName}'.")
        ' The copy comes before the delete, so if copying throws, the old container is still
        ' intact.
        Dim key = _rk.CopySubTree(Parent._rk, newName)
        Parent.RemoveChild(_rk.Name.Substring(_rk.Name.LastIndexOf("\"c) + 1))
        _ContainerName = newName
        ' Repointed so that later reads and writes go to the renamed key.
        _rk = key
    End Sub

    Public Function RemoveChild(ContainerName As String) As Boolean
        ' The match ignores case. Returns False, deleting nothing, when no such child exists.
        If _rk.GetSubKeyNames.Any(Function(__) __.Equals(ContainerName, StringComparison.OrdinalIgnoreCase)) Then
            _rk.DeleteSubKeyTree(ContainerName, False)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Convenience property that determines if the given key/value at the current container has children
    ''' </summary>
    Public ReadOnly Property HasChildren As Boolean
        Get
            Return _rk.GetSubKeyNames.Length <> 0
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that returns the names of the children of the given key/value at the current container.
    ''' </summary>
    Public ReadOnly Property Children As String()
        Get
            Return _rk.GetSubKeyNames
        End Get
    End Property

    Public ReadOnly Property ChildSettings(name As String) As CustomSettings
        Get
            Return New CustomSettings(Me, name)
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that returns the child settings for each of the children of the given key/value at the current container.
    ''' </summary>
    Public ReadOnly Iterator Property ChildSettings As IEnumerable(Of CustomSettings)
        Get
            ' Yields lazily, one new CustomSettings per subkey name read when enumeration starts.
            For Each child In _rk.GetSubKeyNames.Select(Function(__) New CustomSettings(Me, __))
                Yield child
            Next
        End Get
    End Property

End Class
