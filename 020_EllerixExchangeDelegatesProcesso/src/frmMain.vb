' Builds connection settings for one of three scenarios: on-premises LDAP, Office 365 only, or
' Office 365 with an on-premises directory. The result is a DelegateResolverInstructionPackage
' stored in the shared FrmDelegate.infopkg. The start button validates the active scenario's
' fields, builds the package and closes the form with OK; the save button builds the same package
' and writes it to a file instead. Loading a package file reverses this by filling the matching
' fields and checking that scenario's option. The CheckedChanged handler then shows the matching
' panel.
Imports Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.TORRADORCommon
Imports System.Text.RegularExpressions
Public Class frmMain
    ''' <summary>
    ''' Both buttons share this handler, and the sender decides between closing and saving.
    ''' Validation stops at the first empty field, so fields after it keep whatever border they had
    ''' before.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click, btnSaveInfo.Click
        If optOnPremisesMigration.Checked Then
            'Do a check to see that everything is filled in.
            If txtDomainController.TextLength = 0 Then txtDomainController.Focus() : txtDomainController.Appearance.BorderColor = Color.Red : Exit Sub
            txtDomainController.Appearance.BorderColor = Nothing

            If txtUsername.TextLength = 0 Then txtUsername.Focus() : txtUsername.Appearance.BorderColor = Color.Red : Exit Sub
            txtUsername.Appearance.BorderColor = Nothing

            If txtDomainName.TextLength = 0 Then txtDomainName.Focus() : txtDomainName.Appearance.BorderColor = Color.Red : Exit Sub
            txtDomainName.Appearance.BorderColor = Nothing

            If txtPassword.TextLength = 0 Then txtPassword.Focus() : txtPassword.Appearance.BorderColor = Color.Red : Exit Sub
            txtPassword.Appearance.BorderColor = Nothing

            ' The MAPI account of a loaded on-premises package has no field here, so it is carried over.
            Dim loaded = If(FrmDelegate.infopkg IsNot Nothing AndAlso Not FrmDelegate.infopkg.IsOffice365, FrmDelegate.infopkg, Nothing)
            FrmDelegate.infopkg = New DelegateResolverInstructionPackage("LDAP://" & txtDomainController.Text & If(txtRootDN.TextLength > 0, "/" & txtRootDN.Text, ""), _
                                                                         txtDomainName.Text, txtUsername.Text, txtPassword.Text, loaded?.MAPIAccount, loaded?.MAPIPassword)
        ElseIf optO365WithDirSync.Checked Then
            'Check necessary values for On-Prem Migration in Office365 DirSync Scenario 
            If txtO365SyncGlobalAdmin.TextLength = 0 Then txtO365SyncGlobalAdmin.Focus() : txtO365SyncGlobalAdmin.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncGlobalAdmin.Appearance.BorderColor = Nothing

            If txtO365SyncGlobalAdminPass.TextLength = 0 Then txtO365SyncGlobalAdminPass.Focus() : txtO365SyncGlobalAdminPass.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncGlobalAdminPass.Appearance.BorderColor = Nothing

            If txtO365SyncOnPremDC.TextLength = 0 Then txtO365SyncOnPremDC.Focus() : txtO365SyncOnPremDC.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncOnPremDC.Appearance.BorderColor = Nothing

            If txtO365SyncOnPremUser.TextLength = 0 Then txtO365SyncOnPremUser.Focus() : txtO365SyncOnPremUser.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncOnPremUser.Appearance.BorderColor = Nothing

            If txtO365SyncOnPremDomain.TextLength = 0 Then txtO365SyncOnPremDomain.Focus() : txtO365SyncOnPremDomain.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncOnPremDomain.Appearance.BorderColor = Nothing

            If txtO365SyncOnPremPass.TextLength = 0 Then txtO365SyncOnPremPass.Focus() : txtO365SyncOnPremPass.Appearance.BorderColor = Color.Red : Exit Sub
            txtO365SyncOnPremPass.Appearance.BorderColor = Nothing

            ' Domain and user are joined with a backslash, so "CORP" and "admin" become
            ' "CORP\admin". The loader splits on that same character.
            FrmDelegate.infopkg = New DelegateResolverInstructionPackage(txtO365SyncGlobalAdmin.Text, txtO365SyncGlobalAdminPass.Text, _
                                                                         txtO365SyncOnPremDC.Text, txtO365SyncOnPremDomain.Text & "\" & txtO365SyncOnPremUser.Text, txtO365SyncOnPremPass.Text)
        Else
            'Do a check to see that everything is filled in.
            If txtOffice365User.TextLength = 0 Then txtOffice365User.Focus() : txtOffice365User.Appearance.BorderColor = Color.Red : Exit Sub
            txtOffice365User.Appearance.BorderColor = Nothing

            If txtOffice365Password.TextLength = 0 Then txtOffice365Password.Focus() : txtOffice365Password.Appearance.BorderColor = Color.Red : Exit Sub
            txtOffice365Password.Appearance.BorderColor = Nothing

            FrmDelegate.infopkg = New DelegateResolverInstructionPackage(txtOffice365User.Text, txtOffice365Password.Text)
        End If

        ' The package has already replaced FrmDelegate.infopkg at this point. Cancelling the save
        ' dialog therefore still leaves the new package in place.
        If sender Is btnSaveInfo Then
            With SFD
                ' The default name is the machine name, then the year, two-digit month and
                ' two-digit day with no separators, then the .drpkg extension.
                .FileName = Environment.MachineName & "." & Today.Year & Today.Month.ToString("D2") & Today.Day.ToString("D2") & ".drpkg"
                If .ShowDialog = Windows.Forms.DialogResult.Cancel OrElse .FileName.Length = 0 Then Exit Sub
                FileIO.FileSystem.WriteAllText(.FileName, DelegateResolverInstructionPackage.GetInstructionString(FrmDelegate.infopkg), False)
                MsgBox("Delegate Resolver InfoPackage saved.", MsgBoxStyle.Information, "Save completed")
            End With
        Else
            ' An OK result tells whoever showed this form that FrmDelegate.infopkg holds the
            ' package to use.
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub btnLoadInfoPackage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadInfoPackage.Click
        With OFD
            If .ShowDialog = Windows.Forms.DialogResult.Cancel OrElse .FileName.Length <= 0 Then Exit Sub

            'Instantiate the InfoPackage.
            Try
                ' Any exception from reading or parsing the file, or from filling the fields, ends
                ' in the Catch below. The shared package is replaced before the fields are filled.
                FrmDelegate.infopkg = DelegateResolverInstructionPackage.GetInstructionPackage(FileIO.FileSystem.ReadAllText(.FileName))
                With FrmDelegate.infopkg
                    ' IsNewO365Pattern is tested before IsOffice365, so a package that reports
                    ' both loads as the directory-sync scenario.
                    If FrmDelegate.infopkg.IsNewO365Pattern Then
                        txtO365SyncGlobalAdmin.Text = .MAPIAccount
                        txtO365SyncGlobalAdminPass.Text = .MAPIPassword
                        txtO365SyncOnPremDC.Text = .RootDirectoryEntryPath
                        ' If AuthUsername has no backslash, the index (1) on the next line throws,
                        ' and that lands in the Catch below.
                        txtO365SyncOnPremDomain.Text = .AuthUsername.Split("\"c)(0)
                        txtO365SyncOnPremUser.Text = .AuthUsername.Split("\"c)(1)
                        txtO365SyncOnPremPass.Text = .AuthPassword
                        optO365WithDirSync.Checked = True
                    ElseIf FrmDelegate.infopkg.IsOffice365 Then
                        txtOffice365Password.Text = FrmDelegate.infopkg.AuthPassword
                        txtOffice365User.Text = FrmDelegate.infopkg.AuthUsername
                        optOffice365Migration.Checked = True
                    Else
                        txtDomainController.Text = Regex.Match(FrmDelegate.infopkg.RootDirectoryEntryPath, "(?<=LDAP://).*?(?=/|$)", RegexOptions.IgnoreCase).Groups(0).Value
                        ' This takes everything after the first slash that follows the host, so
                        ' the earlier example yields "DC=corp". A path with no such slash yields
                        ' an empty string.
                        txtRootDN.Text = Regex.Match(FrmDelegate.infopkg.RootDirectoryEntryPath, "(?<=LDAP://.*?/).+", RegexOptions.IgnoreCase).Value
                        txtUsername.Text = FrmDelegate.infopkg.AuthUsername
                        txtDomainName.Text = FrmDelegate.infopkg.AuthDomainName
                        txtPassword.Text = FrmDelegate.infopkg.AuthPassword
                        optOnPremisesMigration.Checked = True
                    End If
                End With
            Catch ex As Exception
                ' Fields set before the failure keep their new values, and the shared package may
                ' already have been replaced.
                MsgBox("There was a problem opening the package.  You should probably build a new one.", MsgBoxStyle.Information, "Failed to open:")
                Exit Sub
            End Try
        End With
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title is used as a format string, so its placeholder receives the company name
        ' chosen by the OEM flag.
        If My.Application.IsOem Then Me.Icon = My.Resources.NP_Icon
        Me.Text = String.Format(Me.Text, EnumAndConstant.CompnayName(My.Application.IsOem))
    End Sub

    ''' <summary>
    ''' One handler serves all three options, and it runs for both the option being unchecked and
    ''' the one being checked. It therefore derives the visible panel from the current state rather
    ''' than from the sender. The Else branch covers the on-premises option.
    ''' </summary>
    Private Sub optOffice365Migration_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optO365WithDirSync.CheckedChanged, optOnPremisesMigration.CheckedChanged, optOffice365Migration.CheckedChanged
        If optOffice365Migration.Checked Then
            pnlLDAP.Hide()
            pnlO365WithSync.Hide()
            pnlOffice365.Show()
        ElseIf optO365WithDirSync.Checked Then
            pnlLDAP.Hide()
            pnlOffice365.Hide()
            pnlO365WithSync.Show()
        Else
            pnlLDAP.Show()
            pnlO365WithSync.Hide()
            pnlOffice365.Hide()
        End If
    End Sub
End Class
