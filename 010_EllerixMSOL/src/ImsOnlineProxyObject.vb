' Defines the serializable data classes that carry tenant users, organisation details,
' subscriptions, service plans, licence SKUs, company information and domains, plus the enums used
' when creating groups and mailboxes. Every class follows one conversion path. A widening operator
' from TypelessObject checks that the value is a ComplexType and casts it, which invokes the
' class's second widening operator from ComplexType. That operator creates a new instance and lets
' PropsToFields copy the incoming properties into its public fields. Any other TypelessObject
' throws NotSupportedException naming the actual type. MsolUser and MSOLDomain add read-only
' properties derived from the copied fields.
Imports Ellerix.Extensions, Ellerix.Extensions.Utils, Ellerix.Proxies

#Region "MSOL"


''' <summary>
''' Unlike the other classes here, both MsolUser conversions return Nothing for a Nothing input. A
''' ComplexType with no properties yields a blank user without calling PropsToFields.
''' </summary>
<Serializable()> _
Public Class MsolUser
    ''' <summary>
    ''' The list fields start as empty lists, so a freshly built MsolUser can be enumerated without
    ''' null checks.
    ''' </summary>
    Public OtherMails As New List(Of String)
    Public AccountEnabled As Boolean
    Public City As String
    Public Country As String
    Public Department As String
    Public DisplayName As String
    Public GivenName As String
    Public AssignedLicenses As New List(Of AssignedLicense)
    Public AssignedPlans As New List(Of AssignedPlan)
    Public CreatedDateTime As DateTime
    Public OnPremisesImmutableId As String
    Public OnPremisesLastSyncDateTime As DateTime
    Public OnPremisesSyncEnabled As Boolean
    Public Surname As String
    Public LastPasswordChangeDateTime As DateTime
    Public MobilePhone As String
    Public ID As String
    Public OfficeLocation As String
    Public PasswordPolicies As Boolean
    Public BusinessPhone As String
    Public PostalCode As String
    Public PreferredLanguage As String
    Public ProxyAddresses As New List(Of String)
    Public DeletedDateTime As DateTime
    Public State As String
    Public StreetAddress As String
    Public JobTitle As String
    Public UsageLocation As String
    Public UserPrincipalName As String
    Public Password As String

    Public AccountSkus As List(Of MSOLAccountSKU) = New List(Of MSOLAccountSKU)

    ''' <summary>
    ''' True as soon as AssignedLicenses holds at least one entry. AssignedPlans and AccountSkus are
    ''' not consulted.
    ''' </summary>
    Public ReadOnly Property IsLicensed As Boolean
        Get
            Return (AssignedLicenses.Count <> 0)
        End Get
    End Property

    Public Shared Widening Operator CType(obj As TypelessObject) As MsolUser
        If obj Is Nothing Then Return Nothing
        If TypeOf obj Is ComplexType Then
            ' The cast calls the ComplexType operator below, so both conversion routes share one
            ' fill path.
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MsolUser")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MsolUser
        If obj Is Nothing Then Return Nothing
        ' An empty property bag short-circuits to a fresh user whose list fields keep their empty
        ' initial lists.
        If obj.Properties.Count = 0 Then Return New MsolUser
        Dim msoluser As New MsolUser
        obj.PropsToFields(msoluser)
        ' Runs after the copy, so ProxyAddresses is never Nothing on a user returned from a
        ' non-empty ComplexType, even if the copy cleared it.
        If msoluser.ProxyAddresses Is Nothing Then msoluser.ProxyAddresses = New List(Of String)
        Return msoluser
    End Operator
End Class

<Serializable()>
Public Class Office365OrgInfo
    Public Name As String
    Public Guid As Guid
    Public MaxConcurrentMigrations As Integer
    Public IsExcludedFromOnboardMigration As Boolean
    Public IsExcludedFromOffboardMigration As Boolean
    Public LegacyExchangeDN As String
    Public IsTenantAccessBlocked As Boolean
    Public IsUpgradingOrganization As Boolean
    Public IsUpdatingServicePlan As Boolean
    Public ServicePlan As String
    Public DistinguishedName As String
    Public WhenChangedUTC As Date
    Public WhenCreatedUTC As Date

    Public Shared Widening Operator CType(obj As TypelessObject) As Office365OrgInfo
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to Office365OrgInfo")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As Office365OrgInfo
        Dim o As New Office365OrgInfo
        obj.PropsToFields(o)
        Return o
    End Operator

End Class

<Serializable()>
Public Class MSOLServiceStatus
    Public ProvisioningStatus As String
    ''' <summary>
    ''' serviceplan starts as a new MSOLServicePlan, so its fields can be read on a fresh instance
    ''' before any copy fills them.
    ''' </summary>
    Public serviceplan As New MSOLServicePlan

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLServiceStatus
        Dim o As New MSOLServiceStatus
        obj.PropsToFields(o)
        Return o
    End Operator

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLServiceStatus
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLServiceStatus")
        End If
    End Operator

End Class

<Serializable()>
Public Class MSOLServicePlan
    Public ServicePlanName As String
    Public ServicePlanID As String
    Public ProvisioningStatus As String
    Public AppliesTo As String

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLServicePlan
        Dim o As New MSOLServicePlan
        obj.PropsToFields(o)
        Return o
    End Operator

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLServicePlan
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLServicePlan")
        End If
    End Operator

End Class

<Serializable()>
Public Class MSOLSubscription
    Public DateCreated As DateTime
    Public NextLifecycleDate As DateTime
    Public ObjectId As String
    Public OcpSubscriptionId As String
    Public OwnerObjectId As String
    Public OwnerType As String
    ''' <summary>
    ''' Each MSOLServiceStatus here holds its own MSOLServicePlan, giving a subscription, then
    ''' status, then plan nesting.
    ''' </summary>
    Public ServiceStatus As New List(Of MSOLServiceStatus)
    Public SkuId As String
    Public SkuPartNumber As String
    Public Status As String
    Public TotalLicenses As Integer

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLSubscription
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLSubscription")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLSubscription
        Dim o As New MSOLSubscription
        obj.PropsToFields(o)
        Return o
    End Operator
End Class

<Serializable()>
Public Class LicenseUnits
    Public Enabled As Integer
    Public LockedOut As Integer
    Public Suspended As Integer
    Public Warning As Integer

    Public Shared Widening Operator CType(obj As TypelessObject) As LicenseUnits
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to LicenseUnits")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As LicenseUnits
        Dim o As New LicenseUnits
        obj.PropsToFields(o)
        Return o
    End Operator
End Class

<Serializable()>
Public Class MSOLAccountSKU
    Public AccountName As String
    Public AccountId As String
    Public AppliesTo As String
    Public CapabilityStatus As String
    Public ConsumedUnits As Integer
    ''' <summary>
    ''' Unlike the list fields, PrepaidUnits has no initialiser and stays Nothing on a new instance
    ''' until PropsToFields sets it.
    ''' </summary>
    Public PrepaidUnits As LicenseUnits
    Public ServicePlans As New List(Of MSOLServicePlan)
    Public ID As String
    Public SkuID As String
    Public SkuPartNumber As String
    Public SubscriptionIds As New List(Of String)

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLAccountSKU
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLAccountSKU")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLAccountSKU
        Dim o As New MSOLAccountSKU
        obj.PropsToFields(o)
        Return o
    End Operator

End Class

<Serializable()>
Public Class MSOLicense
    Public AccountSkuId As String
    Public ServiceStatus As New List(Of MSOLServiceStatus)

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLicense
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLicense")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLicense
        Dim o As New MSOLicense
        obj.PropsToFields(o)
        Return o
    End Operator

End Class

<Serializable()>
Public Class MSOLCompanyInfo
    Public DisplayName As String
    Public PreferredLanguage As String
    Public Street As String
    Public City As String
    Public State As String
    Public PostalCode As String
    Public Country As String
    Public CountryLetterCode As String
    Public BusinessPhones As New List(Of String)
    Public MarketingNotificationEmails As New List(Of String)
    Public TechnicalNotificationEmails As New List(Of String)
    Public AdditionalProperties As Hashtable
    Public OnPremisesLastSyncDateTime As Date
    Public OnPremisesSyncEnabled As Boolean

    ''' <summary>
    ''' Builds a multi-line summary that starts with an empty line and ends with one more. Phones
    ''' are joined with "; ", so {"1", "2"} prints as "TelephoneNumber: 1; 2".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine()
        sb.AppendLine("DisplayName: " & DisplayName)
        sb.AppendLine("Street: " & Street)
        sb.AppendLine("City: " & City)
        sb.AppendLine("State: " & State)
        sb.AppendLine("PostalCode: " & PostalCode)
        sb.AppendLine("TelephoneNumber: " & String.Join("; ", BusinessPhones))
        sb.AppendLine("")
        Return sb.ToString
    End Function
    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLCompanyInfo
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLCompanyInfo")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLCompanyInfo
        Dim o As New MSOLCompanyInfo
        obj.PropsToFields(o)
        Return o
    End Operator

End Class

#End Region

#Region "Exchange"

<Serializable()>
Public Class MSOLDomain
    Public Id As String
    Public IsDefault As Boolean
    Public IsInitial As Boolean
    Public IsVerified As Boolean
    Public SupportedServices As String()
    Public AuthenticationType As String

    Public ReadOnly Property Name() As String
        Get
            ' Name is only an alias for Id, which is also what the single-argument constructor
            ' sets.
            Return Me.Id
        End Get
    End Property

    ''' <summary>
    ''' Derived from IsVerified alone, so this getter never yields PendingDeletion.
    ''' </summary>
    Public ReadOnly Property Status() As DomainStatus
        Get
            If Me.IsVerified Then
                Return DomainStatus.Verified
            Else
                Return DomainStatus.Unverified
            End If
        End Get
    End Property

    Public ReadOnly Property Capabilities() As DomainCapabilities
        Get
            Dim caps As DomainCapabilities
            ' A Nothing SupportedServices array is treated as empty, leaving caps at its default
            ' of None (0).
            For Each service As String In (If(SupportedServices, New String() {}))
                Dim cap As DomainCapabilities
                ' Names that do not parse are skipped silently and the rest are ORed together. For
                ' example, {"Email", "Sharepoint", "Unknown"} gives 1 Or 2 = 3 (Email,
                ' Sharepoint). TryParse also accepts numeric strings such as "8".
                If [Enum].TryParse(Of DomainCapabilities)(service, cap) Then
                    caps = (caps Or cap)
                End If
            Next
            Return caps
        End Get
    End Property

    Public ReadOnly Property Authentication() As String
        Get
            Return Me.AuthenticationType
        End Get
    End Property


    Public Enum DomainStatus
        Unverified
        Verified
        PendingDeletion
    End Enum

    <Flags()> _
    Public Enum DomainCapabilities
        None = 0
        Email = 1
        Sharepoint = 2
        EmailInternalRelayOnly = 4
        OfficeCommunicationsOnline = 8
        SharePointDefaultDomain = 16
        FullRedelegation = 32
        SharePointPublic = 64
        OrgIdAuthentication = 128
        Yammer = 256
        Intune = 512

        ''' <summary>
        ''' Evaluates to 2+1+8+4+16+32+128+256+512 = 959. It includes every named flag except None
        ''' and SharePointPublic (64).
        ''' </summary>
        [AllCapabilities] = ((((((((Sharepoint Or Email) _
                    Or OfficeCommunicationsOnline) _
                    Or EmailInternalRelayOnly) _
                    Or SharePointDefaultDomain) _
                    Or FullRedelegation) _
                    Or OrgIdAuthentication) _
                    Or Yammer) _
                    Or Intune)
    End Enum

    ''' <summary>
    ''' The conversion operator below builds its instance through this parameterless constructor
    ''' before filling the fields.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(Name As String)
        Me.Id = Name
    End Sub

    Public Shared Widening Operator CType(obj As TypelessObject) As MSOLDomain
        If TypeOf obj Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to MSOLDomain")
        End If
    End Operator

    Public Shared Widening Operator CType(obj As ComplexType) As MSOLDomain
        Dim d As New MSOLDomain
        obj.PropsToFields(d)
        Return d
    End Operator

End Class

#End Region

<Serializable()>
Public Enum NewGroupType
    Distribution = 1
    [Security] = 2
End Enum

<Serializable()>
Public Enum NewMailboxType
    Equipment = 1
    Room = 2
    Normal = 0
    SharedMailbox = 3
End Enum
