' SolutionSettingsManager.SolutionSettings: product, workstation and CAS load-balancing settings kept as containers under CN=Ellerix in the directory.
Imports System.DirectoryServices

Namespace SolutionSettingsManager
    Partial Public Class SolutionSettings
        Implements IDisposable
        ''' <summary>
        ''' Node for the CN=Ellerix container, whose parent entry is the bound search base; every
        ''' container object built by this class hangs below it.
        ''' </summary>
        Private ReadOnly _root As DirObjectBase
        ''' <summary>
        ''' Credentials and server address reused by Bind for every directory connection the
        ''' settings objects open.
        ''' </summary>
        Private ReadOnly _server, _user, _password As String

        Public Sub New(server As String, port As Integer, user As String, domain As String, password As String)
            ' Server "dc1" with port 389 becomes "dc1:389", the host part of every LDAP path built
            ' by Bind.
            _server = server & ":" & port
            ' An empty or Nothing domain keeps the bare user name; domain "CORP" with user "admin"
            ' gives "CORP\admin".
            _user = If(String.IsNullOrEmpty(domain), user, domain & "\" & user)
            _password = password
            ' FindRoot binds with _server, _user and _password, so it must run after all three are
            ' set.
            _root = FindRoot()
        End Sub

        Public Sub New(entry As DirectoryEntry)
            _server = entry.Path.Split("/"c)(2)
            _user = entry.Username
            ' The entry's password is read through reflection, trying a Password property of any
            ' visibility first and then a non-public GetPassword method; the constructor needs one
            ' of the two to exist.
            Dim pwd = entry.GetType.GetProperty("Password", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)?.GetGetMethod(True)
            If pwd Is Nothing Then pwd = entry.GetType.GetMethod("GetPassword", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            _password = CStr(pwd.Invoke(entry, Nothing))
            _root = FindRoot()
        End Sub

        Friend Function Bind(dn As String) As DirectoryEntry
            ' ServerBind tells ADSI the path names a specific server, which every path built here
            ' does.
            Return New DirectoryEntry("LDAP://" & _server & "/" & dn, _user, _password, AuthenticationTypes.ServerBind)
        End Function

        Friend Function NamingContext(name As String) As String
            ' Reads one attribute of the server's RootDSE, such as "configurationNamingContext";
            ' the result is Nothing when the server does not report it.
            Using rootDse = Bind("RootDSE")
                Return CStr(rootDse.Properties(name).Value)
            End Using
        End Function

        ' Settings live under CN=Ellerix in the Exchange organization container of the configuration partition (or in that partition itself).
        Private Function FindRoot() As DirObjectBase
            ' Falls back to the domain partition when the server reports no configuration
            ' partition.
            Dim nc = If(NamingContext("configurationNamingContext"), NamingContext("defaultNamingContext"))
            Dim baseDn = nc
            ' Any failure of the search leaves baseDn at the naming context itself, so a root is
            ' still returned.
            Try
                ' Subtree search for the organization container; FindOne gives Nothing when there
                ' is none, which also leaves baseDn unchanged.
                Using ds As New DirectorySearcher(Bind(nc), "(objectClass=msExchOrganizationContainer)", {"distinguishedName"}, SearchScope.Subtree)
                    Dim org = ds.FindOne
                    If org IsNot Nothing Then baseDn = CStr(org.Properties("distinguishedName")(0))
                End Using
            Catch ex As Exception
            End Try
            ' The root has no parent object, only a parent entry; CN=Ellerix itself is neither
            ' looked up nor created here but resolved lazily by Entry.
            Return New DirObjectBase(Nothing, Bind(baseDn), "Ellerix")
        End Function

        Public Function EllerixContainer() As Container
            ' Each call returns a new object at the root's position, with its own empty entry
            ' cache.
            Return New Container(_root)
        End Function

        Public ReadOnly Property Products As ProductsContainer
            Get
                ' Each read builds a new Products node, so its looked-up entry is not shared
                ' between reads.
                Return New ProductsContainer(_root, "Products")
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposes only the root's cached entry.
            _root.Dispose()
        End Sub

        ''' <summary>
        ''' A directory container identified by its CN under a parent; its DirectoryEntry is found
        ''' or created on demand and cached.
        ''' </summary>
        Public Class DirObjectBase
            Implements IDisposable
            ''' <summary>
            ''' When set, this entry is used instead of the parent object's entry; the root and the
            ''' children built by Delete rely on it.
            ''' </summary>
            Private ReadOnly _parentEntry As DirectoryEntry
            Private _entry As DirectoryEntry
            Public ReadOnly Property Name As String
            Public ReadOnly Property Parent As DirObjectBase

            Friend Sub New(parent As DirObjectBase, parentEntry As DirectoryEntry, name As String)
                Me.Parent = parent
                _parentEntry = parentEntry
                Me.Name = name
            End Sub

            Friend Sub New(parent As DirObjectBase, name As String)
                Me.New(parent, Nothing, name)
            End Sub

            Friend ReadOnly Property ParentEntry As DirectoryEntry
                Get
                    ' Without a stored parent entry this resolves Parent.Entry(True), which
                    ' creates missing ancestors.
                    Return If(_parentEntry, Parent.Entry(True))
                End Get
            End Property

            Public ReadOnly Property ldapEntry As EntryState
                Get
                    ' Exists reflects whether the entry could be found at the moment of the read;
                    ' this never creates it.
                    Return New EntryState(Entry(False) IsNot Nothing)
                End Get
            End Property

            ''' <summary>
            ''' Only a successful lookup is cached; a Nothing result is not, so a later call looks
            ''' again.
            ''' </summary>
            Friend Function Entry(create As Boolean) As DirectoryEntry
                If _entry IsNot Nothing Then Return _entry
                ' Recursion climbs to the root; with create set, missing ancestors are created
                ' top-down before this one.
                Dim pe = If(_parentEntry, Parent.Entry(create))
                If pe Is Nothing Then Return Nothing
                Try
                    ' Children.Find throws when no child has that CN; the filtered Catch then adds
                    ' a plain container only when create is set, and otherwise the error is
                    ' swallowed and Nothing is returned.
                    _entry = pe.Children.Find("CN=" & Name)
                Catch ex As Exception When create
                    _entry = pe.Children.Add("CN=" & Name, "container")
                    ' The new container is written at once, so children can be added beneath it in
                    ' the same pass.
                    _entry.CommitChanges()
                Catch ex As Exception
                End Try
                Return _entry
            End Function

            Public Sub create()
                Entry(True)
            End Sub

            Public Sub Delete()
                Dim e = Entry(False)
                If e Is Nothing Then Return
                ' The children are copied into a list first, so the loop does not walk the
                ' collection it removes from.
                For Each c As DirectoryEntry In e.Children.Cast(Of DirectoryEntry).ToList
                    ' A child name such as "CN=Products" loses its "CN=" prefix to "Products";
                    ' children are deleted depth-first, so this entry is empty by the time it is
                    ' removed.
                    Dim child As New DirObjectBase(Me, e, c.Name.Substring(3))
                    child.Delete()
                Next
                ParentEntry.Children.Remove(e)
                ' Clearing the cache makes a later Entry call look the container up again.
                _entry = Nothing
            End Sub

            Public ReadOnly Property Settings As SettingsManager
                Get
                    Return New SettingsManager(Me)
                End Get
            End Property

            Public Function objectClassContains(className As String) As Boolean
                Dim e = Entry(False)
                ' Case-insensitive match against every value of the multi-valued objectClass;
                ' False when the entry does not exist.
                Return e IsNot Nothing AndAlso e.Properties("objectClass").Cast(Of Object).Any(Function(c) String.Equals(CStr(c), className, StringComparison.OrdinalIgnoreCase))
            End Function

            Friend Function ChildNames() As List(Of String)
                Dim e = Entry(False)
                If e Is Nothing Then Return New List(Of String)
                ' Child CNs without the "CN=" prefix; an absent entry yields an empty list rather
                ' than creating it.
                Return e.Children.Cast(Of DirectoryEntry).Select(Function(c) c.Name.Substring(3)).ToList
            End Function

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Only this node's cached entry is disposed; parent entries are left open.
                If _entry IsNot Nothing Then _entry.Dispose()
                _entry = Nothing
            End Sub
        End Class

        Public Class EntryState
            ''' <summary>
            ''' Set once when the object is built, so it does not follow later changes in the
            ''' directory.
            ''' </summary>
            Public ReadOnly Exists As Boolean
            Friend Sub New(exists As Boolean)
                Me.Exists = exists
            End Sub
        End Class

        ' Values are "key=value" strings in the multi-valued extensionName attribute; a key not stored there falls back to the attribute of that name.
        Public Class SettingsManager
            Private Const Attr As String = "extensionName"
            Private ReadOnly _owner As DirObjectBase
            Friend Sub New(owner As DirObjectBase)
                _owner = owner
            End Sub

            Private Function Pairs() As List(Of String)
                Dim e = _owner.Entry(False)
                If e Is Nothing Then Return New List(Of String)
                ' RefreshCache reloads the attributes from the server, so values written through
                ' other instances are seen.
                e.RefreshCache()
                Return e.Properties(Attr).Cast(Of Object).Select(Function(v) CStr(v)).ToList
            End Function

            Private Function Find(key As String) As String
                ' Prefix match on key plus "=" ignoring case: key "Port" matches "port=389" but
                ' not "PortRange=1"; the first matching pair wins.
                Return Pairs.FirstOrDefault(Function(p) p.StartsWith(key & "=", StringComparison.OrdinalIgnoreCase))
            End Function

            Public Function ContainsKey(key As String) As Boolean
                Return Find(key) IsNot Nothing
            End Function

            Default Public Property Value(key As String) As String
                Get
                    Dim p = Find(key)
                    ' For key "Port" and pair "Port=389", Substring(5) gives "389".
                    If p IsNot Nothing Then Return p.Substring(key.Length + 1)
                    Dim e = _owner.Entry(False)
                    If e Is Nothing OrElse Not e.Properties.Contains(key) Then Return Nothing
                    ' Multiple values of the fallback attribute are joined with ";": values "a"
                    ' and "b" give "a;b".
                    Return String.Join(";", e.Properties(key).Cast(Of Object).Select(Function(v) CStr(v)))
                End Get
                Set(v As String)
                    ' Setting creates the entry chain if needed and removes the old pair first, so
                    ' a key keeps at most one pair.
                    Dim e = _owner.Entry(True)
                    Dim old = Find(key)
                    If old IsNot Nothing Then e.Properties(Attr).Remove(old)
                    ' Assigning Nothing only removes the pair, deleting the key.
                    If v IsNot Nothing Then e.Properties(Attr).Add(key & "=" & v)
                    ' Every assignment is committed to the directory immediately.
                    e.CommitChanges()
                End Set
            End Property
        End Class

        Public Class Container
            Inherits DirObjectBase
            Friend Sub New(root As DirObjectBase)
                MyBase.New(root.Parent, root.ParentEntry, root.Name)
            End Sub
        End Class

        Public Class ProductsContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Default Public ReadOnly Property Product(name As String) As ProductContainer
                Get
                    ' Callers pass their main module's product name, which is empty under Mono (the runtime is the main module): the programs then share one container.
                    Return New ProductContainer(Me, If(String.IsNullOrEmpty(name), "Mailbox Migration Manager", name))
                End Get
            End Property
        End Class

        Public Class ProductContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Public ReadOnly Property Workstations As WorkstationsContainer
                Get
                    Return New WorkstationsContainer(Me, "Workstations")
                End Get
            End Property
            Public ReadOnly Property ThisHost As WorkstationContainer
                Get
                    ' Uses this computer's name as the workstation CN.
                    Return Workstations.Workstation(Environment.MachineName)
                End Get
            End Property
        End Class

        Public Class WorkstationsContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Default Public ReadOnly Property Workstation(name As String) As WorkstationContainer
                Get
                    Return New WorkstationContainer(Me, name)
                End Get
            End Property
            Public ReadOnly Property WorkstationNames As String()
                Get
                    ' Names of existing workstation containers; an empty array when the
                    ' Workstations container does not exist.
                    Return ChildNames.ToArray
                End Get
            End Property
        End Class

        Public Class WorkstationContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Public ReadOnly Property CASContainer As CASLoadBalancingContainer
                Get
                    ' Each read gives a new node for the "CAS Load Balancing" child of this
                    ' workstation.
                    Return New CASLoadBalancingContainer(Me, "CAS Load Balancing")
                End Get
            End Property
        End Class
    End Class
End Namespace
