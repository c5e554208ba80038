Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.Win32
Imports System.Collections.Generic

Public Class frmLinkedCredentials

    ''' <summary>
    ''' Holds the DNs of rows removed from the grid since the last save. btnSave_Click deletes their
    ''' registry subkeys and then empties the list, so a removal only reaches the registry when Save
    ''' is pressed.
    ''' </summary>
    Private removedDomains As New List(Of String)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Opens the editor in "adding" mode and disables the main panel, so the grid can't change
    ''' while the editor is open. Each path that closes the editor enables the panel again.
    ''' </summary>
    Private Sub btnAddCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCredential.Click
        Me.grpNewCredential.Show()
        Me.grpNewCredential.Tag = "adding"
        Me.pnlMain.Enabled = False

    End Sub
    ''' <summary>
    ''' The DN field is enabled again here because editing locks it to keep the row's key fixed.
    ''' </summary>
    Private Sub ClearControls()

        Me.txtDomainDN.Clear()
        Me.txtDomainDN.Enabled = True
        Me.txtAccount.Clear()
        Me.txtLinkedDomainController.Clear()
        Me.txtPassword.Clear()


    End Sub
    ''' <summary>
    ''' Discards what was typed in the editor and leaves the grid untouched.
    ''' </summary>
    Private Sub btnCancelNewCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelNewCredential.Click

        ClearControls()
        Me.grpNewCredential.Hide()
        Me.pnlMain.Enabled = True

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks that all four fields are filled, then either updates the row whose first cell equals
    ''' the DN (a case-sensitive Equals) or adds a new row. The password is never shown in the grid;
    ''' it is kept in the Tag of the account cell (column 2), which Edit, Duplicate and Save read
    ''' back.
    ''' </summary>
    Private Sub btnSaveNewCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveNewCredential.Click

        If txtDomainDN.TextLength = 0 Then
            KryptonMessageBox.Show(Me, "The Domain Controller DN cannot be blank", "Failed Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If txtLinkedDomainController.TextLength = 0 Then
            KryptonMessageBox.Show(Me, "The Linked Domain Controller cannot be blank", "Failed Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If txtAccount.TextLength = 0 Then
            KryptonMessageBox.Show(Me, "Account cannot be blank", "Validation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If txtPassword.TextLength = 0 Then
            KryptonMessageBox.Show(Me, "Password cannot be blank", "Validation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        For Each r As DataGridViewRow In gridCredentials.Rows

            If r.Cells(0).Value.ToString.Equals(txtDomainDN.Text) Then
                ' In "editing" mode the DN field is locked to the selected row's DN, so a match is
                ' expected and is overwritten without asking. When adding or duplicating onto an
                ' existing DN, the user is asked first, and answering No leaves the editor open
                ' with the input still in it.
                If Me.grpNewCredential.Tag = "adding" OrElse Me.grpNewCredential.Tag = "duplicating" Then
                    If KryptonMessageBox.Show(Me, "There is already a credential for the domain, " & txtDomainDN.Text & ".  Do you want to overwrite it?", "Domain DN exists!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                r.Cells(1).Value = txtLinkedDomainController.Text
                r.Cells(2).Value = txtAccount.Text
                r.Cells(2).Tag = txtPassword.Text

                ClearControls()
                Me.grpNewCredential.Hide()
                Me.pnlMain.Enabled = True
                Exit Sub

            End If
        Next

        ' Rows.Add returns the new row's index, which is used to attach the password to that row's
        ' account cell.
        Dim rownum As Integer
        rownum = gridCredentials.Rows.Add(txtDomainDN.Text, txtLinkedDomainController.Text, txtAccount.Text)
        gridCredentials.Rows(rownum).Cells(2).Tag = txtPassword.Text

        ClearControls()
        Me.grpNewCredential.Hide()
        Me.pnlMain.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the first selected row into the editor and locks the DN, so saving finds and replaces
    ''' this same row instead of adding another.
    ''' </summary>
    Private Sub btnEditCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditCredential.Click
        If gridCredentials.SelectedRows.Count = 0 Then Exit Sub

        Me.grpNewCredential.Tag = "editing"
        txtDomainDN.Text = gridCredentials.SelectedRows(0).Cells(0).Value
        txtDomainDN.Enabled = False


        txtLinkedDomainController.Text = gridCredentials.SelectedRows(0).Cells(1).Value
        txtAccount.Text = gridCredentials.SelectedRows(0).Cells(2).Value
        txtPassword.Text = gridCredentials.SelectedRows(0).Cells(2).Tag
        Me.grpNewCredential.Show()
        Me.pnlMain.Enabled = False

    End Sub

    Private Sub btnRemoveCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveCredential.Click
        If gridCredentials.SelectedRows.Count = 0 Then Exit Sub

        If KryptonMessageBox.Show(Me, "Really remove the credential?", "Confirm Remove", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        ' The DN is recorded before the row is removed. If the same DN is added again before
        ' saving, Save deletes the old subkey first and then writes it again.
        removedDomains.Add(gridCredentials.SelectedRows(0).Cells(0).Value.ToString)
        gridCredentials.Rows.Remove(gridCredentials.SelectedRows(0))
    End Sub

    ''' <summary>
    ''' Copies only the account and password. The DN and linked domain controller start blank, so
    ''' the copy must be given a domain, and saving it follows the adding path.
    ''' </summary>
    Private Sub btnDuplicateCredential_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDuplicateCredential.Click
        If gridCredentials.SelectedRows.Count = 0 Then Exit Sub

        Me.grpNewCredential.Tag = "duplicating"
        txtDomainDN.Text = ""
        txtLinkedDomainController.Text = ""

        txtAccount.Text = gridCredentials.SelectedRows(0).Cells(2).Value
        txtPassword.Text = gridCredentials.SelectedRows(0).Cells(2).Tag
        Me.grpNewCredential.Show()
        Me.pnlMain.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletions are applied first, then each grid row is written to a subkey named by its DN under
    ''' LinkedMailboxOverrides. Rows are not compared with what was loaded, so every row is
    ''' rewritten on each save.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If removedDomains.Count > 0 Then
            Using parentKey As RegistryKey = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control\LinkedMailboxOverrides\", False, "")
                For Each dn As String In removedDomains
                    ' Checking the subkey names first skips DNs that were added and removed
                    ' without ever being saved; DeleteSubKeyTree throws for a subkey that doesn't
                    ' exist.
                    If Array.IndexOf(parentKey.GetSubKeyNames(), dn) >= 0 Then parentKey.DeleteSubKeyTree(dn)
                Next
            End Using
            removedDomains.Clear()
        End If

        For Each r As DataGridViewRow In gridCredentials.Rows
            Using adminKey As RegistryKey = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control\LinkedMailboxOverrides\" & r.Cells(0).Value, False, "")
                adminKey.SetValue("LinkedDomainController", r.Cells(1).Value, RegistryValueKind.String)

                ' Joins the account and password with a carriage return. For example, account
                ' "svc" and password "pw" become "svc" & vbCr & "pw", and the load handler splits
                ' on that same character.
                Dim s As String = r.Cells(2).Value & vbCr & r.Cells(2).Tag
                ' The provider and the key string passed to Encrypt must match those in
                ' frmLinkedCredentials_Load, or stored values can't be decrypted back into the
                ' grid.
                Dim setting As UI.Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                'encrypt
                Dim value As UI.Encryption.Symmetric.Encrypted = setting.Encrypt(New Encryption.Data(s), New Encryption.Data("SpecificLinkedCredential" & ChrW(160)))

                ' Only the encrypted bytes are stored, as a binary value next to the plain-text
                ' LinkedDomainController string.
                adminKey.SetValue("LinkedCredentials", value.Bytes, RegistryValueKind.Binary)


            End Using

        Next

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the registry, one row per subkey, using the subkey name as the DN.
    ''' Subkeys without a LinkedDomainController value are skipped. A row with no LinkedCredentials
    ''' value keeps an empty account cell and no password Tag.
    ''' </summary>
    Private Sub frmLinkedCredentials_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gridCredentials.Rows.Clear()

        Using RegkeyTypes As RegistryKey = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control\LinkedMailboxOverrides\", False, "")

            Dim Subkeys() As String = RegkeyTypes.GetSubKeyNames

            For Each subkey As String In Subkeys
                Using RegkeysubType As RegistryKey = RegkeyTypes.OpenSubKey(subkey, True)

                    If RegkeysubType.GetValue("LinkedDomainController") IsNot Nothing Then
                        Dim rownum As Integer = gridCredentials.Rows.Add(subkey, RegkeysubType.GetValue("LinkedDomainController"))
                        Dim dta() As Byte = CType(RegkeysubType.GetValue("LinkedCredentials", Nothing), Byte())

                        ' Reverses btnSave_Click: it decrypts with the same provider and key, then
                        ' splits on the carriage return to get the account in s(0) and the
                        ' password in s(1).
                        If dta IsNot Nothing Then
                            Dim setting As UI.Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                            'decrypt
                            Dim value As UI.Encryption.Data = setting.Decrypt(New Encryption.Data(dta), New Encryption.Data("SpecificLinkedCredential" & ChrW(160)))
                            'deserialize
                            Dim s() As String = value.Text.Split(CChar(vbCr))
                            gridCredentials.Rows(rownum).Cells(2).Value = s(0)
                            gridCredentials.Rows(rownum).Cells(2).Tag = s(1)


                        End If

                    End If

                End Using


            Next

        End Using

    End Sub

End Class
