' A wizard page that lets the user pick which source on-premises Exchange versions to work with.
' On activation it reads servers and databases from Active Directory on a background thread while
' still processing window messages. It shows the public folder option only when public folder
' databases or mailboxes were found, then shows one checkbox for each offered version. Checkbox
' changes write the shared selectedVersions set back into the same PageData key, and validation
' cancels while no version is checked.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.IO
Imports System.Threading
Imports Ellerix.CommonClasses.LDAP.Common

Public Class pageSourceOnPremExchangeVersions
    Private _sadb As ExchServersAndDatabases
    ''' <summary>
    ''' The same instance is stored in PageData on every checkbox change, so the reference test
    ''' before choosing the offered versions can tell a user selection apart from a freshly supplied
    ''' list.
    ''' </summary>
    Dim selectedVersions As New HashSet(Of Integer)
    Private _availableVersions As HashSet(Of Integer)

    Protected Overrides Sub OnPageActivated()

        ' Without this key the page is not set up at all, and the base OnPageActivated is not
        ' called.
        If PageData.ContainsKey("SourceExchangeVersions") = True Then

            Dim thdPageSetup As New Thread(AddressOf SetupPage)

            thdPageSetup.Name = "SetupPage"
            thdPageSetup.IsBackground = True

            thdPageSetup.Start()

            OnPageBusy(Me, True)
            ' SetupPage calls Me.Invoke, which waits for this UI thread, so a plain Join would
            ' deadlock; polling every 100 ms with DoEvents lets those calls run.
            While thdPageSetup.Join(100) = False
                Application.DoEvents()
            End While
            ' Read after setup because SetupPage may have shown or hidden the checkbox; a hidden
            ' checkbox always yields False.
            PageData("SourceSetupForPublicFolders") = (chkSetupForPublicFolders.Checked AndAlso chkSetupForPublicFolders.Visible)

            ' After any box is toggled, this key holds selectedVersions, so the versions offered
            ' are kept separately and taken from the key only when it holds a new list.
            If _availableVersions Is Nothing OrElse PageData("SourceExchangeVersions") IsNot selectedVersions Then
                _availableVersions = PageData("SourceExchangeVersions")
            End If
            Dim vers As HashSet(Of Integer) = _availableVersions
            ' A new Guid on each activation means tags left from an earlier activation no longer
            ' match, so boxes for versions not offered this time are hidden. For example, an offer
            ' of {2010, 2016} leaves only those two visible.
            Dim selectedTag As Guid = Guid.NewGuid

            For Each ver In vers
                ' A version other than these six gets no checkbox.
                Select Case ver
                    Case 2003
                        chkExchange2003.Visible = True
                        chkExchange2003.Tag = selectedTag
                    Case 2007
                        chkExchange2007.Visible = True
                        chkExchange2007.Tag = selectedTag
                    Case 2010
                        chkExchange2010.Visible = True
                        chkExchange2010.Tag = selectedTag
                    Case 2013
                        chkExchange2013.Visible = True
                        chkExchange2013.Tag = selectedTag
                    Case 2016
                        chkExchange2016.Visible = True
                        chkExchange2016.Tag = selectedTag
                    Case 2019
                        chkExchange2019.Visible = True
                        chkExchange2019.Tag = selectedTag
                End Select
            Next

            For Each ctl In grpExchVers.Panel.Controls
                ' A control whose Tag was never set converts to Guid.Empty, which never equals the
                ' new Guid, so it is hidden as well.
                If CType(ctl.Tag, Guid) <> selectedTag Then
                    ctl.Visible = False
                End If
            Next
            OnPageFree(Me)
            MyBase.OnPageActivated()
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so every control change goes through Me.Invoke.
    ''' </summary>
    Private Sub SetupPage()
        Dim configEntry As DirectoryEntry = PageData("SourceConfigEntry")

        Try
            Me.Invoke(Sub()
                          ' Starts from the no-public-folders state, so the option stays hidden if
                          ' the lookup fails.
                          lblNoPfs.Visible = True
                          lblHasPFs.Visible = False

                          chkSetupForPublicFolders.Visible = False
                      End Sub)

            _sadb = GetExchangeServersAndDatabases(configEntry)

            Me.Invoke(Sub()
                          If _sadb.PublicFolderDatabases.Length <> 0 OrElse _sadb.PublicFolderMailboxes.Length <> 0 Then
                              lblNoPfs.Visible = False
                              lblHasPFs.Visible = True

                              chkSetupForPublicFolders.Visible = True
                          End If

                      End Sub)

            ' Stored only when the lookup succeeds.
            PageData("SourceExchangeServersAndDatabases") = _sadb
        Catch ex As Exception
            ' On failure the error is logged to a file and shown on the version group; the waiting
            ' loop still ends and the page is freed.
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: pageSourceOnPremExchangeVersions.SetupPage" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
            Me.Invoke(Sub() ValidatorError.SetError(grpExchVers, "Failed to retrieve the exchange servers and databases from Active Directory: " & vbNewLine & ex.ToString))
        End Try

    End Sub

    ''' <summary>
    ''' One handler for all six boxes rebuilds the set from every box's current state, so the order
    ''' of events does not matter.
    ''' </summary>
    Private Sub chkExchange2003_CheckedChanged(sender As Object, e As EventArgs) Handles chkExchange2003.CheckedChanged, chkExchange2007.CheckedChanged, chkExchange2010.CheckedChanged, chkExchange2013.CheckedChanged, chkExchange2016.CheckedChanged, chkExchange2019.CheckedChanged

        If chkExchange2003.Checked = True Then
            selectedVersions.Add(2003)
        Else
            selectedVersions.Remove(2003)
        End If
        If chkExchange2007.Checked = True Then
            selectedVersions.Add(2007)
        Else
            selectedVersions.Remove(2007)
        End If
        If chkExchange2010.Checked = True Then
            selectedVersions.Add(2010)
        Else
            selectedVersions.Remove(2010)
        End If
        If chkExchange2013.Checked = True Then
            selectedVersions.Add(2013)
        Else
            selectedVersions.Remove(2013)
        End If
        If chkExchange2016.Checked = True Then
            selectedVersions.Add(2016)
        Else
            selectedVersions.Remove(2016)
        End If
        If chkExchange2019.Checked = True Then
            selectedVersions.Add(2019)
        Else
            selectedVersions.Remove(2019)
        End If

        PageData("SourceExchangeVersions") = selectedVersions
    End Sub

    Private Sub pageSourceOnPremExchangeVersions_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating

        ' Validation cancels while the set is empty.
        If selectedVersions.Count = 0 Then
            e.Cancel = True
            ValidatorError.SetError(grpExchVers, "At least one version of Exchange must be selected.")
        Else
            ValidatorError.SetError(grpExchVers, "")
        End If

    End Sub

    Private Sub chkSetupForPublicFolders_CheckedChanged(sender As Object, e As EventArgs) Handles chkSetupForPublicFolders.CheckedChanged

        ' Combined with Visible for the same reason as on activation.
        PageData("SourceSetupForPublicFolders") = (chkSetupForPublicFolders.Checked AndAlso chkSetupForPublicFolders.Visible)

    End Sub

End Class
