' Rest of SolutionSettings: per-site CAS entries with use counts and exclusions, certificate names, and publishing the CASs found in Exchange's configuration.
Imports System.DirectoryServices

Namespace SolutionSettingsManager
    Partial Public Class SolutionSettings
        ''' <summary>
        ''' Each child of this node is a site holding one entry per CAS or CAS array. The lists
        ''' below are rebuilt on every access rather than cached.
        ''' </summary>
        Public Class CASLoadBalancingContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            ''' <summary>
            ''' Returns a wrapper, never Nothing, even for a name with no stored site.
            ''' </summary>
            Public Function GetChildObject(site As String) As CASLoadBalancedSite
                Return New CASLoadBalancedSite(Me, site)
            End Function
            Private Function Entries() As IEnumerable(Of CASLoadBalancedEntry)
                ' Flattens the entries of every child; AllCASs and AllCASArrays split this list by
                ' the IsCASArray flag.
                Return ChildNames.SelectMany(Function(s) GetChildObject(s).AllEntries)
            End Function
            Public ReadOnly Property AllCASs As List(Of CASLoadBalancedEntry)
                Get
                    Return Entries.Where(Function(e) Not e.IsArray).ToList
                End Get
            End Property
            Public ReadOnly Property AllCASArrays As List(Of CASLoadBalancedEntry)
                Get
                    Return Entries.Where(Function(e) e.IsArray).ToList
                End Get
            End Property
            Public ReadOnly Property CertificateNamesContainer As CASCertificateNamesContainer
                Get
                    ' A new wrapper for the child named "Certificate Names" is built on each read.
                    Return New CASCertificateNamesContainer(Me, "Certificate Names")
                End Get
            End Property
        End Class

        Public Class CASLoadBalancedSite
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            ''' <summary>
            ''' Builds fresh entry objects on each call, so every property read goes back to
            ''' Settings.
            ''' </summary>
            Friend Function AllEntries() As List(Of CASLoadBalancedEntry)
                Return ChildNames.Select(Function(n) New CASLoadBalancedEntry(Me, n)).ToList
            End Function
            Public ReadOnly Property Children As List(Of CASLoadBalancedEntry)
                Get
                    Return AllEntries.Where(Function(e) Not e.IsArray).ToList
                End Get
            End Property
            Public ReadOnly Property CASArrayToUse As String
                Get
                    ' Returns the FQDN of the first non-excluded array in child order, or Nothing
                    ' when the site has none.
                    Return AllEntries.Where(Function(e) e.IsArray AndAlso Not e.Excluded).Select(Function(e) e.FQDN).FirstOrDefault
                End Get
            End Property
            Public ReadOnly Property MustUseCASArray As Boolean
                Get
                    ' True only when the site's flag is set and an array is actually available, so
                    ' a flag left on after every array was excluded forces nothing.
                    Return Settings.Value("MustUseCASArray") = Boolean.TrueString AndAlso CASArrayToUse IsNot Nothing
                End Get
            End Property
            ' Least used entry of the version that is neither excluded nor marked unreachable in the last 30 minutes; its use count goes up by one.
            Public Function GetLeastUsedCAS(version As Utility.ExServerVersion) As CASLoadBalancedEntry
                ' Unreachable reads as Date.MinValue when never set, so such entries always pass
                ' the 30-minute test. OrderBy keeps child order among equal counts: with counts 3,
                ' 1, 1 the first entry with 1 is chosen and its count becomes 2.
                Dim e = Children.Where(Function(c) c.ExchangeVersion = version AndAlso Not c.Excluded AndAlso Date.Now.Subtract(c.Unreachable).TotalMinutes >= 30).OrderBy(Function(c) c.UseCount).FirstOrDefault
                ' The raised count is written back through the UseCount setter, so the next call
                ' sees it. When nothing qualifies, Nothing is returned and no count changes.
                If e IsNot Nothing Then e.UseCount += 1
                Return e
            End Function
        End Class

        Public Class CASLoadBalancedEntry
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            ''' <summary>
            ''' Set only when the stored text equals Boolean.TrueString; a missing value reads as
            ''' False.
            ''' </summary>
            Private Function Flag(key As String) As Boolean
                Return Settings.Value(key) = Boolean.TrueString
            End Function
            Friend ReadOnly Property IsArray As Boolean
                Get
                    Return Flag("IsCASArray")
                End Get
            End Property
            Public ReadOnly Property FQDN As String
                Get
                    ' Falls back to the entry's own name when no fqdn is stored.
                    ' PublishCASsToSolutionsContainer names entries by their FQDN.
                    Return If(Settings.Value("fqdn"), Name)
                End Get
            End Property
            Public ReadOnly Property ExchangeVersion As Utility.ExServerVersion
                Get
                    Dim v As Utility.ExServerVersion
                    ' Parsing ignores case. Missing or unrecognised text leaves v at zero, which
                    ' is Unknown.
                    [Enum].TryParse(Settings.Value("version"), True, v)
                    Return v
                End Get
            End Property
            Public ReadOnly Property Version As Utility.ExServerVersion
                Get
                    Return ExchangeVersion
                End Get
            End Property
            Public Property Excluded As Boolean
                Get
                    Return Flag("excluded")
                End Get
                Set(value As Boolean)
                    ' The exclusion moment is stored as ticks when excluding and cleared when
                    ' including again.
                    Settings.Value("excluded") = value.ToString
                    Settings.Value("dateexcluded") = If(value, Date.Now.Ticks.ToString, Nothing)
                End Set
            End Property
            Public Property UseCount As Integer
                Get
                    ' Val reads the leading number and gives 0 for missing or non-numeric text:
                    ' "7" gives 7, "" gives 0.
                    Return CInt(Val(Settings.Value("UseCount")))
                End Get
                Set(value As Integer)
                    ' A negative count is stored as 0.
                    Settings.Value("UseCount") = Math.Max(0, value).ToString
                End Set
            End Property
            Public Property Unreachable As Date
                Get
                    Dim t = Settings.Value("Unreachable")
                    ' The value is local-time ticks, and Date.MinValue when never set.
                    Return If(t Is Nothing, Date.MinValue, New Date(CLng(t)))
                End Get
                Set(value As Date)
                    Settings.Value("Unreachable") = value.Ticks.ToString
                End Set
            End Property
            Public ReadOnly Property UseHijack As Boolean
                Get
                    Return Flag("UseHijack")
                End Get
            End Property
            Public ReadOnly Property HijackedName As String
                Get
                    Return Settings.Value("HijackedName")
                End Get
            End Property
            Public ReadOnly Property HijackedIP As String
                Get
                    Return Settings.Value("HijackedIP")
                End Get
            End Property
            Public ReadOnly Property CertificatePrincipalName As String
                Get
                    Return Settings.Value("CertificatePrincipalName")
                End Get
            End Property
            Public ReadOnly Property CertificateNameToUse As String
                Get
                    Return Settings.Value("CertificateNameToUse")
                End Get
            End Property
            Public ReadOnly Property MustUseCertificateName As Boolean
                Get
                    Return Flag("MustUseCertificateName")
                End Get
            End Property
            Public ReadOnly Property MustUseMailboxServerShortName As Boolean
                Get
                    Return Flag("MustUseMailboxServerShortName")
                End Get
            End Property
            Public ReadOnly Property OutlookAnywhereAuthType As String
                Get
                    ' "Basic" is used when no type is stored.
                    Return If(Settings.Value("OutlookAnywhereAuthType"), "Basic")
                End Get
            End Property
            Public ReadOnly Property SSLRequired As Boolean
                Get
                    Return Flag("SSLRequired")
                End Get
            End Property
        End Class

        Public Class CASCertificateNamesContainer
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Public ReadOnly Property Children As List(Of CASCertificateName)
                Get
                    ' Like the site lists, this list is rebuilt from the child names on each read.
                    Return ChildNames.Select(Function(n) New CASCertificateName(Me, n)).ToList
                End Get
            End Property
            Public Function GetChildObject(name As String) As CASCertificateName
                ' Matches the name without regard to case. Unlike the site lookup, it returns
                ' Nothing when no such child exists.
                Return Children.FirstOrDefault(Function(c) c.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            End Function
            Public ReadOnly Property AllExcludedNames As String()
                Get
                    Return Children.Where(Function(c) c.Excluded).Select(Function(c) c.FQDN).ToArray
                End Get
            End Property
        End Class

        Public Class CASCertificateName
            Inherits DirObjectBase
            Friend Sub New(parent As DirObjectBase, name As String)
                MyBase.New(parent, name)
            End Sub
            Public ReadOnly Property FQDN As String
                Get
                    Return Name
                End Get
            End Property
            Public Property Excluded As Boolean
                Get
                    Return Settings.Value("excluded") = Boolean.TrueString
                End Get
                Set(value As Boolean)
                    Settings.Value("excluded") = value.ToString
                    Settings.Value("dateexcluded") = If(value, Date.Now.Ticks.ToString, Nothing)
                End Set
            End Property
            Public ReadOnly Property DateExcluded As Date
                Get
                    ' Date.MinValue when never excluded, or when the setter cleared the exclusion.
                    Dim t = Settings.Value("dateexcluded")
                    Return If(t Is Nothing, Date.MinValue, New Date(CLng(t)))
                End Get
            End Property
        End Class

        Public NotInheritable Class Utility
            ''' <summary>
            ''' Values follow declaration order from Unknown = 0. The short Ex names alias the full
            ''' ones, for example Ex2010 = Exchange2010 = 5, so either name parses to the same
            ''' value, and ToString may yield either name for such a value.
            ''' </summary>
            Public Enum ExServerVersion
                Unknown
                Exchange55
                Exchange2000
                Exchange2003
                Exchange2007
                Exchange2010
                Exchange2010SP2
                Exchange2010SP3
                Exchange2013
                Exchange2016
                Exchange2019
                ExchangeSE
                ExchangeOnline
                Ex2000 = Exchange2000
                Ex2003 = Exchange2003
                Ex2007 = Exchange2007
                Ex2010 = Exchange2010
                Ex2013 = Exchange2013
                Ex2016 = Exchange2016
                Ex2019 = Exchange2019
            End Enum

            ' Records every CAS of the version found in Exchange's configuration under this host's CAS container, by site; existing entries keep their counts and exclusions.
            Public Shared Sub PublishCASsToSolutionsContainer(version As ExServerVersion, config As DirectoryEntry)
                Dim filter As String
                ' Only the 2010 family, 2013, 2016, 2019 and SE have a filter; any other version
                ' returns before settings are opened. Each filter pairs a bitwise-AND test on
                ' msExchCurrentServerRoles (the 1.2.840.113556.1.4.803 matching rule) with a
                ' wildcard on the version text in serialNumber.
                Select Case version
                    Case ExServerVersion.Exchange2010, ExServerVersion.Exchange2010SP2, ExServerVersion.Exchange2010SP3 : filter = "(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=4)(serialNumber=*ersion 14*)"
                    Case ExServerVersion.Exchange2013 : filter = "(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.0*)"
                    Case ExServerVersion.Exchange2016 : filter = "(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.1*)"
                    Case ExServerVersion.Exchange2019, ExServerVersion.ExchangeSE : filter = "(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.2*)"
                    Case Else : Return
                End Select
                Using settings As New SolutionSettings(config)
                    ' Entries go under this host's CAS container, within the product named by the
                    ' running executable's ProductName.
                    Dim cas = settings.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).ThisHost.CASContainer
                    ' Searches the configuration naming context when one is known, else the
                    ' default one.
                    Dim nc = If(settings.NamingContext("configurationNamingContext"), settings.NamingContext("defaultNamingContext"))
                    Using ds As New DirectorySearcher(settings.Bind(nc), "(&(objectClass=msExchExchangeServer)" & filter & ")", {"msExchServerSite", "networkAddress"}, SearchScope.Subtree)
                        For Each r As SearchResult In ds.FindAll
                            If r.Properties("msExchServerSite").Count = 0 Then Continue For
                            Dim site = CStr(r.Properties("msExchServerSite")(0))
                            ' Keeps the first RDN value and assumes it begins with "CN=":
                            ' "CN=Site1,CN=Sites,CN=Configuration,DC=x" gives "Site1".
                            site = site.Substring(3, site.IndexOf(","c) - 3)
                            ' Takes the first address with the ncacn_ip_tcp: prefix and drops
                            ' those 13 characters, so "ncacn_ip_tcp:ex1.corp.local" gives
                            ' "ex1.corp.local". Servers without such an address are skipped.
                            Dim fqdn = r.Properties("networkAddress").Cast(Of Object).Select(Function(a) CStr(a)).Where(Function(a) a.StartsWith("ncacn_ip_tcp:", StringComparison.OrdinalIgnoreCase)).Select(Function(a) a.Substring(13)).FirstOrDefault
                            If fqdn Is Nothing Then Continue For
                            Dim entry As New CASLoadBalancedEntry(cas.GetChildObject(site), fqdn)
                            If entry.ldapEntry.Exists Then Continue For
                            ' Only fqdn and version are written, so a new entry's UseCount starts
                            ' empty and reads as 0.
                            entry.Settings.Value("fqdn") = fqdn
                            ' The stored version name is what ExchangeVersion parses back later.
                            entry.Settings.Value("version") = version.ToString
                        Next
                    End Using
                End Using
            End Sub
        End Class
    End Class
End Namespace
