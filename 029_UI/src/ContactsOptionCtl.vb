' Collects the rule for naming contact addresses in a target SMTP namespace and shows a sample of
' the result. The namespace box is kept prefixed with "@", and edits to it or to the naming option
' rebuild the sample through GeneratePreviewAddress. Done checks the option and namespace, stores
' ConfigSettingsManager1's saved settings on FormMigration and raises DoneClicked. Cancel checks
' only a non-empty namespace before raising CancelCliecked. Load restores any settings stored
' earlier.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.Text.RegularExpressions
Public Class ContactsOptionCtl
    Dim lastStoredNamespace As String

    Public Event DoneClicked()
    Public Event CancelCliecked()
    Public Office365Domains As List(Of Ellerix.MSOL.MSOLDomain)

    Public Sub GeneratePreviewAddress()
        ' Once the text starts with "@" this test is false, so repeated calls do not stack
        ' prefixes.
        If Not txttargetNamespace.Text.StartsWith("@") Then
            txttargetNamespace.Text = "@" & txttargetNamespace.Text
        End If


        Try

            If Not rdoListNamingOptions.Value Is Nothing Then
                Select Case CSng(rdoListNamingOptions.Value)
                    Case 1
                        SampleAddress.Text = "<SOURCE>" & txttargetNamespace.Text
                    Case 2
                        SampleAddress.Text = "<SourceAlias>" & txttargetNamespace.Text
                    Case 3
                        SampleAddress.Text = "<TargetSamAccountName>" & txttargetNamespace.Text
                    Case 4
                        ' A new GUID is made on each call, so the sample changes every time it is
                        ' refreshed.
                        SampleAddress.Text = "<" & Guid.NewGuid.ToString & ">" & txttargetNamespace.Text
                End Select
            Else
                SampleAddress.Text = txttargetNamespace.Text
            End If
        Catch ex As Exception
            SampleAddress.Text = "Error generating sample address"
        End Try


    End Sub

    Private Sub NamingOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoListNamingOptions.ValueChanged
        GeneratePreviewAddress()
    End Sub

    Private Sub cmdDOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDOne.Click
        ' The checks run in order, and the first one that fails shows its message and returns
        ' before any event is raised.
        If rdoListNamingOptions.Value Is Nothing Then
            MsgBox("You must select a value for the naming options", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If txttargetNamespace.Text = String.Empty Then
            MsgBox("You must specify a value for the target namespace", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Not txttargetNamespace.Text.StartsWith("@") Then
            MsgBox("The value for target namespace is not correct. A valid namesapce should always start with an ampersat(@). Please check this value and try again.  (e.g. @domain.com)", MsgBoxStyle.Exclamation, "Coexistence Validation Failed")
            Exit Sub
        End If

        ' IsEmail checks the "@" again, but it is reached only for prefixed text, so this message
        ' covers the shape of the domain.
        If Not IsEmail(txttargetNamespace.Text) Then
            MsgBox("The value for target namespace does not seem to be in a valid SMTP format. Please check this value and try again.  (e.g. @domain.com)", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        Dim namespaceOptions As New DomainObjects.SmtpNamespaceOptions
        ' This uses the zero-based CheckedIndex, while the preview uses Value. An index outside 0
        ' to 3 leaves every flag false.
        If rdoListNamingOptions.CheckedIndex = 0 Then
            namespaceOptions.SameAsSource = True
        ElseIf rdoListNamingOptions.CheckedIndex = 1 Then
            namespaceOptions.SourceAlias = True
        ElseIf rdoListNamingOptions.CheckedIndex = 2 Then
            namespaceOptions.UseTargetSamAccountName = True
        ElseIf rdoListNamingOptions.CheckedIndex = 3 Then
            namespaceOptions.GenerateNewGuid = True
        End If


        namespaceOptions.SmtpNamespace = txttargetNamespace.Text
        namespaceOptions.AddTargetAddressAsSecondaryEmail = chkAddTargetAsSecondary.Checked


        ' The settings kept for later loads come from ConfigSettingsManager1, and
        ' ContactsOptionCtl_Load reads them back.
        FormMigration.contactsCreationSettings = ConfigSettingsManager1.SaveConfig
        'Fire  Event
        RaiseEvent DoneClicked()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Dim namespaceOptions As New DomainObjects.SmtpNamespaceOptions
        ' An empty namespace is accepted on cancel. A non-empty one must pass the same two checks
        ' as Done.
        If txttargetNamespace.Text <> "" Then
            If Not txttargetNamespace.Text.StartsWith("@") Then
                MsgBox("The value for target namespace is not correct. A valid namesapce should always start with an ampersat(@). Please check this value and try again.  (e.g. @domain.com)", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If Not IsEmail(txttargetNamespace.Text) Then
                MsgBox("The value for target namespace does not seem to be in a valid SMTP format. Please check this value and try again.  (e.g. @domain.com)", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If


        namespaceOptions.SmtpNamespace = txttargetNamespace.Text
        'Fire  Event
        RaiseEvent CancelCliecked()
    End Sub

    Private Sub txttargetNamespace_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txttargetNamespace.ValueChanged
        ' Empty text becomes "@", and typing "c" into an empty box gives "@c".
        If Not txttargetNamespace.Text.StartsWith("@") Then
            txttargetNamespace.Text = "@" & txttargetNamespace.Text
        End If
        GeneratePreviewAddress()
    End Sub


    Public Shared Function IsEmail(ByVal inputEmail As String) As Boolean
        If String.IsNullOrEmpty(inputEmail) Then Return False
        If Not inputEmail.StartsWith("@") Then Return False
        If inputEmail.Length < 2 Then Return False

        If inputEmail.Length = 2 Then
            If inputEmail = "@." OrElse inputEmail = "@ " Then
                Return False
            End If
        End If

        ' Each octet is 0 to 255 and is followed by a dot or the end of the text, exactly four
        ' times.
        Dim _ipaddressPattern As String = "^@((?:[0-1]?[0-9]?[0-9](?:\.|$))|(?:2[0-4][0-9](?:\.|$))|(?:25[0-5](?:\.|$))){4}$"
        ' Labels may hold letters, digits, underscore and hyphen. The pattern is anchored at both
        ' the start and the end.
        Dim _domainPattern As String = "^@(?:(?:[a-z0-9_-])+(?:\.|$))+$"

        If Regex.IsMatch(inputEmail, _ipaddressPattern, RegexOptions.Compiled) Then
            Return True
        End If

        ' IgnoreCase lets "@Contoso.COM" pass, since the character class lists only lower-case
        ' letters.
        If Regex.IsMatch(inputEmail, _domainPattern, RegexOptions.Compiled Or RegexOptions.IgnoreCase) Then
            Return True
        End If

        Return False
    End Function


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Dim _HasWarnedOnce As Boolean = False

    Private Sub ContactsOptionCtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Settings exist only after Done has stored them, so on first use the designer defaults
        ' stay.
        If Not FormMigration.contactsCreationSettings Is Nothing Then
            ConfigSettingsManager1.LoadConfig(FormMigration.contactsCreationSettings)
            ConfigSettingsManager1.RestoreValues()
        End If

        ' The option list is made visible only when this app setting converts to True. Otherwise
        ' its visibility is left as the designer set it.
        If CBool(ObtainAppSetting("EnableCoExistenceForwardingOptions", HelperClass.AppSettingType.Control, "Control", False, "")) = True Then
            rdoListNamingOptions.Visible = True
        End If
    End Sub
End Class
