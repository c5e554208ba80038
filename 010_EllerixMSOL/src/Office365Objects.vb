' Office 365 records read from Exchange Online and Graph output, filled field by field from the property bag like the other records of this part.
Imports Ellerix.Proxies

<Serializable>
Public Class Office365Recipient
    ''' <summary>
    ''' These fields are filled by name, case ignored, through ComplexType.PropsToFields, so each
    ''' field name must match the PowerShell property it should receive; a field with no matching
    ''' property keeps its default.
    ''' </summary>
    Public Identity, Name, DisplayName, [Alias], SamAccountName, UserPrincipalName, PrimarySmtpAddress, ExternalDirectoryObjectId As String
    Public DistinguishedName, OrganizationalUnit, LegacyExchangeDN, RecipientTypeDetails As String
    Public Guid As Guid
    ''' <summary>
    ''' Starts as an empty list, so a recipient whose output has no EmailAddresses property still
    ''' gives an empty list; when the property is present, the converter replaces it with a new list
    ''' built from the value, and a single value becomes one element.
    ''' </summary>
    Public EmailAddresses As New List(Of String)

    Public ReadOnly Property MailAlias As String
        Get
            Return [Alias]
        End Get
    End Property

    ''' <summary>
    ''' Shared by the derived records' conversion operators. A Nothing input gives Nothing, and any
    ''' kind other than ComplexType (a CoreType or a ComplexList, for example) throws
    ''' NotSupportedException. Otherwise a new T is created and filled from the properties.
    ''' </summary>
    Protected Shared Function Fill(Of T As {Office365Recipient, New})(obj As TypelessObject) As T
        If obj Is Nothing Then Return Nothing
        If Not TypeOf obj Is ComplexType Then Throw New NotSupportedException("Cannot convert type '" & obj.GetType.Name & "' to " & GetType(T).Name)
        Dim o As New T
        DirectCast(obj, ComplexType).PropsToFields(o)
        Return o
    End Function
End Class

<Serializable>
Public Class Office365Mailbox
    Inherits Office365Recipient
    Public ExchangeGuid As Guid
    Public Database, ServerName, ServerLegacyDN As String

    Public Shared Widening Operator CType(obj As TypelessObject) As Office365Mailbox
        Return Fill(Of Office365Mailbox)(obj)
    End Operator
End Class

<Serializable>
Public Class Office365MailUser
    Inherits Office365Recipient
    Public ExternalEmailAddress As String

    Public Shared Widening Operator CType(obj As TypelessObject) As Office365MailUser
        Return Fill(Of Office365MailUser)(obj)
    End Operator
End Class

<Serializable>
Public Class Office365ExchangeGroup
    Inherits Office365Recipient
    Public GroupType As String

    Public Shared Widening Operator CType(obj As TypelessObject) As Office365ExchangeGroup
        Return Fill(Of Office365ExchangeGroup)(obj)
    End Operator
End Class

<Serializable>
Public Class AssignedLicense
    Public SkuId As String
    Public DisabledPlans As New List(Of String)
End Class

<Serializable>
Public Class AssignedPlan
    Public AssignedDateTime As Date
    Public CapabilityStatus, Service, ServicePlanId, ServicePlanName As String
End Class
