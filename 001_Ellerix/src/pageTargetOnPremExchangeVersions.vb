' Builds the wizard page where the user picks target on-premises Exchange versions and public
' folder setup. On activation it reads the target servers and databases from Active Directory on a
' background thread while the UI thread pumps messages. It then shows only the version boxes for
' years listed under TargetExchangeVersions. Ticking boxes writes the ticked set back under that
' key, and validation blocks leaving with nothing ticked or when the source needs public folders
' the target lacks.
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.LDAP
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Threading

Public Class pageTargetOnPremExchangeVersions

    ''' <summary>
    ''' Servers and databases from the last successful lookup; the same object is also stored under
    ''' TargetExchangeServersAndDatabases.
    ''' </summary>
    Dim _sadb As Common.ExchServersAndDatabases

    ''' <summary>
    ''' The same object is stored in PageData, which is how OnPageActivated tells it apart from a
    ''' freshly found list.
    ''' </summary>
    Private selectedVersions As HashSet(Of Int32) = New HashSet(Of Int32)

    ''' <summary>
    ''' Years found in the target; kept across visits once the PageData entry holds selectedVersions
    ''' instead.
    ''' </summary>
    Private foundVersions As HashSet(Of Int32)

    Private Sub chkExchange2003_CheckedChanged(sender As Object, e As EventArgs) Handles chkExchange2007.CheckedChanged, chkExchange2019.CheckedChanged, chkExchange2016.CheckedChanged, chkExchange2013.CheckedChanged, chkExchange2010.CheckedChanged, chkExchange2003.CheckedChanged
        ' All six boxes are re-read whichever box fired, so the set always matches them; Add and
        ' Remove ignore years already present or absent.
        If chkExchange2003.Checked Then
            selectedVersions.Add(2003)
        Else
            selectedVersions.Remove(2003)
        End If
        If chkExchange2007.Checked Then
            selectedVersions.Add(2007)
        Else
            selectedVersions.Remove(2007)
        End If
        If chkExchange2010.Checked Then
            selectedVersions.Add(2010)
        Else
            selectedVersions.Remove(2010)
        End If
        If chkExchange2013.Checked Then
            selectedVersions.Add(2013)
        Else
            selectedVersions.Remove(2013)
        End If
        If chkExchange2016.Checked Then
            selectedVersions.Add(2016)
        Else
            selectedVersions.Remove(2016)
        End If
        If chkExchange2019.Checked Then
            selectedVersions.Add(2019)
        Else
            selectedVersions.Remove(2019)
        End If
        ' The ticked set replaces the list of found versions under this key, and OnPageActivated
        ' keeps the found list aside before it is replaced, to decide which boxes to show.
        PageData("TargetExchangeVersions") = selectedVersions
    End Sub

    Protected Overrides Sub OnPageActivated()
        ' Without the key there is nothing to offer, so no lookup runs and the base activation is
        ' skipped.
        If Me.PageData.ContainsKey("TargetExchangeVersions") Then
            Dim thrd As New Thread(AddressOf SetupPage) With
                {
                    .Name = "SetupPage",
                    .IsBackground = True
                }
            thrd.Start()
            ctlPageTemplate.OnPageBusy(Me, True)

            ' Messages keep pumping while waiting because SetupPage uses Me.Invoke, which would
            ' never return against a UI thread blocked in a plain Join.
            While Not thrd.Join(100)
                Application.DoEvents()
            End While

            ' A reference test: on a first visit the entry is the found list and is saved; on a
            ' revisit after ticking, it is selectedVersions itself and the saved list stays.
            If PageData("TargetExchangeVersions") IsNot selectedVersions Then
                foundVersions = PageData("TargetExchangeVersions")
            End If
            Dim exchVers As HashSet(Of Integer) = foundVersions
            ' A new Guid each activation marks this visit's boxes, so a box tagged on an earlier
            ' visit but not found now fails the match below.
            Dim TargetPageId As Guid = Guid.NewGuid()

            For Each exVers As Integer In exchVers

                Select Case exVers
                    Case 2003
                        chkExchange2003.Visible = True
                        chkExchange2003.Tag = TargetPageId
                    Case 2007
                        chkExchange2007.Visible = True
                        chkExchange2007.Tag = TargetPageId
                    Case 2010
                        chkExchange2010.Visible = True
                        chkExchange2010.Tag = TargetPageId
                    Case 2013
                        chkExchange2013.Visible = True
                        chkExchange2013.Tag = TargetPageId
                    Case 2016
                        chkExchange2016.Visible = True
                        chkExchange2016.Tag = TargetPageId
                    Case 2019
                        chkExchange2019.Visible = True
                        chkExchange2019.Tag = TargetPageId
                End Select
            Next

            For Each ctrl In grpExchVers.Panel.Controls
                ' A control with no tag converts to Guid.Empty, which never equals the new Guid,
                ' so it is hidden.
                Dim Id As Guid = ctrl.Tag
                If Id <> TargetPageId Then
                    ctrl.Visible = False
                End If
            Next
            ctlPageTemplate.OnPageFree(Me)
            MyBase.OnPageActivated()
        End If
    End Sub

    Private Sub SetupPage()
        ' Works on a clone, disposed in Finally, so the entry held in PageData is not the one
        ' disposed.
        Dim cloneRoot As DirectoryEntry = LDAP.Common.CloneDirEntry(PageData("TargetConfigEntry"), "", "")
        Try
            ' Starts in the no-public-folders state, so a failed lookup or one without public
            ' folders leaves the flag False.
            Me.Invoke(
                Sub()
                    lblNoPfs.Visible = True
                    lblHasPFs.Visible = False
                    chkSetupForPublicFolders.Visible = False
                    PageData("TargetSetupForPublicFolders") = False
                End Sub
            )

            ' The query runs outside Invoke, on the background thread, so the UI stays responsive.
            _sadb = LDAP.Common.GetExchangeServersAndDatabases(cloneRoot)

            Me.Invoke(
                Sub()
                    If (_sadb.PublicFolderDatabases.Length <> 0 OrElse
                        _sadb.PublicFolderMailboxes.Length <> 0) Then

                        lblNoPfs.Visible = False
                        lblHasPFs.Visible = True
                        chkSetupForPublicFolders.Visible = True
                        PageData("TargetSetupForPublicFolders") = chkSetupForPublicFolders.Checked

                        ' The target must match a source set up for public folders, so the box is
                        ' forced on and locked; setting Checked raises
                        ' chkSetupForPublicFolders_CheckedChanged.
                        If PageData.ContainsKey("SourceSetupForPublicFolders") AndAlso PageData("SourceSetupForPublicFolders") Then
                            chkSetupForPublicFolders.Checked = True
                            chkSetupForPublicFolders.Enabled = False
                        End If
                    End If
                End Sub
            )

            ' Reached only after a successful lookup; after an exception this key keeps its
            ' earlier value.
            PageData("TargetExchangeServersAndDatabases") = _sadb

        Catch ex As Exception
            Me.Invoke(
                Sub()
                    ValidatorError.SetError(grpExchVers, "Failed to retrieve the exchange servers and databases from Active Directory: " + vbNewLine + ex.ToString)
                End Sub
            )
        Finally
            If cloneRoot IsNot Nothing Then cloneRoot.Dispose()
        End Try
    End Sub

    Private Sub pageTargetOnPremExchangeVersions_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        If selectedVersions.Count = 0 Then
            e.Cancel = True
            ValidatorError.SetError(grpExchVers, "At least one version of Exchange must be selected.")

        ElseIf (PageData.ContainsKey("SourceSetupForPublicFolders") AndAlso PageData("SourceSetupForPublicFolders")) Then
            ' If we selected to migrate source Public Folders, the target must also have PFs.
            If Not chkSetupForPublicFolders.Visible Then
                ' A hidden public folder box means SetupPage found neither public folder databases
                ' nor mailboxes.
                ValidatorError.SetError(lblNoPfs, $"The source environment has Public Folders and was selected for setup. {vbCrLf}This target environment, however, does not have appear to have public folders. {vbCrLf}Please review your Exchange setup and then re-run this wizard.")
                PageValidated = False
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub chkSetupForPublicFolders_CheckedChanged(sender As Object, e As EventArgs) Handles chkSetupForPublicFolders.CheckedChanged
        ' Including Visible means a ticked but hidden box stores False.
        PageData($"TargetSetupForPublicFolders") = chkSetupForPublicFolders.Checked AndAlso chkSetupForPublicFolders.Visible
    End Sub
End Class
