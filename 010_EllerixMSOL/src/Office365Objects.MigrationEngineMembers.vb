' Members of the Office 365 records that the migration engine (024) reads: mail-user GUID and type, the mailbox's link attribute, the domain capability names it tests.
Partial Public Class Office365Mailbox
    Public CustomAttribute1, CustomAttribute2, CustomAttribute3, CustomAttribute4, CustomAttribute5, CustomAttribute6, CustomAttribute7, CustomAttribute8,
        CustomAttribute9, CustomAttribute10, CustomAttribute11, CustomAttribute12, CustomAttribute13, CustomAttribute14, CustomAttribute15 As String

    Public Function GetLinkAttribute(AttributeName As String) As String
        Dim f = Me.GetType.GetField(AttributeName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
        Return If(f Is Nothing, Nothing, CStr(f.GetValue(Me)))
    End Function
End Class

Partial Public Class Office365MailUser
    Public ExchangeGuid As Guid
    Public RecipientType As String
End Class

Partial Public Class MSOLDomain
    Public Enum DomainCapability
        Email = DomainCapabilities.Email
        EXCH = Email
    End Enum
End Class
