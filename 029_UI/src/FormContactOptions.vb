''' <summary>
''' Dialog around a contacts control that gathers how contact SMTP addresses are named in a
''' migration. Done returns OK, enables the next button on FormMigration and only hides the dialog,
''' so its controls can still be read afterwards; Cancel closes it. GetSmtpOptions first reloads
''' saved settings from FormMigration.contactsCreationSettings when present, then turns the naming
''' radio choice and the namespace text into an SmtpNamespaceOptions object. SetSMTPOptions does the
''' reverse mapping from an option key to a radio index.
''' </summary>
Public Class FormContactOptions
    ''' <summary>
    ''' Handels the cancel cleicked event from this control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ContactsControl_CancelCliecked() Handles ContactsControl.CancelCliecked
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub ContactsControl_DoneClicked() Handles ContactsControl.DoneClicked
        Me.DialogResult = DialogResult.OK
        FormMigration.btnNext.Enabled = True
        ' Hiding rather than closing keeps the entered values available to a later GetSmtpOptions
        ' call.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Return smtp namespace options
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSmtpOptions() As Ellerix.TORRADORCommon.DomainObjects.SmtpNamespaceOptions
        Dim smtpOpt As New Ellerix.TORRADORCommon.DomainObjects.SmtpNamespaceOptions
        ' Saved settings are restored before reading, so they replace whatever is currently shown
        ' on screen.
        If UI.FormMigration.contactsCreationSettings IsNot Nothing Then
            Me.ContactsControl.ConfigSettingsManager1.LoadConfig(FormMigration.contactsCreationSettings)
            Me.ContactsControl.ConfigSettingsManager1.RestoreValues()
        End If
        ' Indexes 0 to 3 each set exactly one flag; any other index, such as -1 when nothing is
        ' checked, leaves all four flags false.
        If Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 0 Then
            smtpOpt.SameAsSource = True
        ElseIf Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 1 Then
            smtpOpt.SourceAlias = True
        ElseIf Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 2 Then
            smtpOpt.UseTargetSamAccountName = True
        ElseIf Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 3 Then
            smtpOpt.GenerateNewGuid = True
        End If

        smtpOpt.SmtpNamespace = Me.ContactsControl.txttargetNamespace.Text
        smtpOpt.AddTargetAddressAsSecondaryEmail = Me.ContactsControl.chkAddTargetAsSecondary.Checked
        Return smtpOpt
    End Function

    Public Sub SetSMTPOptions(ByVal SelectedOption As String, ByVal SmtpNamespace As String)
        Me.ContactsControl.txttargetNamespace.Text = SmtpNamespace
        ' Keys must match exactly in lower case; an unknown key leaves the radio selection as it
        ' was, though the namespace text is still set.
        Select Case SelectedOption
            Case "alias"
                Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 1
            Case "sameassource"
                Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 0
            Case "samaccount"
                Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 2
            Case "guid"
                Me.ContactsControl.rdoListNamingOptions.CheckedIndex = 3
        End Select
    End Sub

    Private Sub FormContactOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If
        ' Enter triggers the control's Done button and Escape triggers its Cancel button.
        Me.AcceptButton = ContactsControl.cmdDOne
        Me.CancelButton = Me.ContactsControl.CmdCancel
    End Sub
End Class
