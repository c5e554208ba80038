' ADHelper: reads one level of a directory container for the browser, keeping the allowed classes; iObject is one entry as the browser and its hosts see it.
Imports System.DirectoryServices

Public Class ADHelper
    ''' <summary>
    ''' GetChildEntries fills only DN, ObjectClass, ObjectPath, ObjectName and DisplayName; the
    ''' other fields keep their defaults here.
    ''' </summary>
    Public Class iObject
        Public ObjectName As String = ""
        Public ObjectClass As String = ""
        Public ObjectPath As String = ""
        Public DN As String = ""
        Public DisplayName As String = ""
        Public FirstName, LastName, Office, Description, WebPage, Street, POBox, City, State, ZipCode, Country As String
        Public Department, SamAccountName, SourceMailboxDN, LegacyExchangeDN, Manager, HomeServer As String
        Public PrimarySMTP As String = ""
        Public EmailAddresses As New ArrayList
        Public UserAccountControl As Integer
        Public HasDelegates As Boolean
        Public Delegates As ArrayList
        Public HasFilled As Boolean
    End Class

    ''' <summary>
    ''' Keyed by ObjectPath and cleared at the start of each GetChildEntries call, so it holds only
    ''' the last level read.
    ''' </summary>
    Public ReadOnly Children As New Hashtable

    ' path: "LDAP://server[:port][/DN]"; without a DN the server's default naming context is read.
    Public Sub GetChildEntries(path As String, allowedClasses As ArrayList, auth As ADBrowserAuthPackage, exceptions As ArrayList, mode As AdBrowser.AllowedObjectTypes)
        Children.Clear()
        Dim rest = path.Substring(If(path.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase), 7, 0))
        Dim host = rest.Split("/"c)(0)
        Dim dn = If(rest.Contains("/"), rest.Substring(rest.IndexOf("/"c) + 1), "")
        ' A port is added only when the host has none and auth gives a nonzero one: with the
        ' default 389, "dc1" becomes "dc1:389".
        If Not host.Contains(":") AndAlso auth IsNot Nothing AndAlso auth.Port <> 0 Then host &= ":" & auth.Port
        If dn = "" Then dn = CStr(Bind("LDAP://" & host & "/RootDSE", auth).Properties("defaultNamingContext").Value)
        ' For {"user","group"} in mail-enabled mode the filter is
        ' (|(&(objectClass=user)(|(mail=*)(proxyAddresses=*)))(objectClass=group)); in other modes
        ' user stays a plain (objectClass=user) term.
        Dim classes = String.Join("", allowedClasses.Cast(Of String).Select(Function(c) If(c = "user" AndAlso mode = AdBrowser.AllowedObjectTypes.OnlyMailEnabledUsers, "(&(objectClass=user)(|(mail=*)(proxyAddresses=*)))", "(objectClass=" & c & ")")))
        ' OneLevel scope returns direct children only, and Using disposes both the bound entry and
        ' the searcher.
        Using parent = Bind("LDAP://" & host & "/" & dn, auth), ds As New DirectorySearcher(parent, "(|" & classes & ")", {"distinguishedName", "name", "displayName", "objectClass"}, SearchScope.OneLevel)
            For Each r As SearchResult In ds.FindAll
                Dim childDN = CStr(r.Properties("distinguishedName")(0))
                Dim rdn = childDN.Split(","c)(0)
                ' Exceptions are matched against the whole first RDN, such as "CN=Users", ignoring
                ' case.
                If exceptions IsNot Nothing AndAlso exceptions.Cast(Of String).Any(Function(x) x.Equals(rdn, StringComparison.OrdinalIgnoreCase)) Then Continue For
                ' Picks the last objectClass value that ArrayList.Contains finds in
                ' allowedClasses; Contains compares exactly, so a case mismatch leaves ObjectClass
                ' Nothing.
                Dim cls = r.Properties("objectClass").Cast(Of Object).Select(Function(v) CStr(v)).LastOrDefault(Function(c) allowedClasses.Contains(c))
                Dim o As New iObject With {.DN = childDN, .ObjectClass = cls, .ObjectPath = "LDAP://" & host & "/" & childDN,
                    .ObjectName = If(r.Properties("name").Count > 0, CStr(r.Properties("name")(0)), rdn.Substring(rdn.IndexOf("="c) + 1))}
                o.DisplayName = If(r.Properties("displayName").Count > 0, CStr(r.Properties("displayName")(0)), o.ObjectName)
                Children(o.ObjectPath) = o
            Next
        End Using
    End Sub

    Private Shared Function Bind(path As String, auth As ADBrowserAuthPackage) As DirectoryEntry
        If auth Is Nothing Then Return New DirectoryEntry(path)
        ' With auth, the bind uses Domain\UserName; the port reaches the bind only through the
        ' path.
        Return New DirectoryEntry(path, auth.Domain & "\" & auth.UserName, auth.Password, auth.authenticationType)
    End Function
End Class
