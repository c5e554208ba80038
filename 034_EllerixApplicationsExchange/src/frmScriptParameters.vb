''' <summary>
''' Shows a panel of labelled tokens whose help and copy text live in each control's Tag. Hovering a
''' token label puts its Tag text into lblDesc, and leaving the label clears it again. Clicking a
''' copy control puts that control's Tag on the clipboard. A user close only hides the form.
''' </summary>
Public Class frmScriptParameters

    Private Sub lblToken_Hover(sender As Object, e As EventArgs) Handles lblPriMbxWasUpdated.MouseHover, lblPriMbxWillUpdate.MouseHover, _
            lblProfMgrPath.MouseHover, lblLogsPath.MouseHover, _
            lblOSTFile.MouseHover, lblOutlookVersion.MouseHover, lblServiceNames.MouseHover, lblPstFileNames.MouseHover, _
            lblPstPvdrUIDs.MouseHover, lblPstSvcUIDs.MouseHover, lblSecMbxX500s.MouseHover, lblSecMbxPvdrUIDs.MouseHover, _
            lblPriMbxOAEnabled.MouseHover, lblPriMbxCached.MouseHover, lblPriMbxX500.MouseHover, lblPriMbxPvdrUID.MouseHover, lblPriMbxSvcUID.MouseHover, _
            lblGlobalSectionID.MouseHover, lblProfileName.MouseHover, _
            lblSecMbxsUpdatedPvdrUIDs.MouseHover, lblSecMbxsWillUpdateUIDs.MouseHover, _
            lblSecMbxsUpdatedX500.MouseHover, lblSecMbxsWillUpdateX500s.MouseHover, _
            lblPrimaryMailboxServer.MouseHover
        ' Tag is read late-bound from sender, so the one handler serves every label listed and
        ' shows whatever text that label's Tag holds.
        lblDesc.Text = sender.tag

    End Sub

    Private Sub lblToken_Leave(sender As Object, e As EventArgs) Handles lblPriMbxWasUpdated.MouseLeave, lblPriMbxWillUpdate.MouseLeave, _
            lblProfMgrPath.MouseLeave, lblLogsPath.MouseLeave, _
            lblOSTFile.MouseLeave, lblOutlookVersion.MouseLeave, lblServiceNames.MouseLeave, lblPstFileNames.MouseLeave, _
            lblPstPvdrUIDs.MouseLeave, lblPstSvcUIDs.MouseLeave, lblSecMbxX500s.MouseLeave, lblSecMbxPvdrUIDs.MouseLeave, _
            lblPriMbxOAEnabled.MouseLeave, lblPriMbxCached.MouseLeave, lblPriMbxX500.MouseLeave, lblPriMbxPvdrUID.MouseLeave, lblPriMbxSvcUID.MouseLeave, _
            lblGlobalSectionID.MouseLeave, lblProfileName.MouseLeave, _
            lblSecMbxsUpdatedPvdrUIDs.MouseLeave, lblSecMbxsWillUpdateUIDs.MouseLeave, lblPrimaryMailboxServer.MouseLeave, _
            lblSecMbxsUpdatedX500.MouseLeave, lblSecMbxsWillUpdateX500s.MouseLeave
        ' Clearing on leave means lblDesc only describes the label under the pointer; moving
        ' straight from one label to another raises Leave and then Hover, so the new text replaces
        ' the blank.
        lblDesc.Text = ""

    End Sub


    ''' <summary>
    ''' Each copy control carries its own token text in Tag, and Clipboard.SetText rejects a null or
    ''' empty string, so every listed control needs a non-empty Tag.
    ''' </summary>
    Private Sub copyToken_Click(sender As Object, e As EventArgs) Handles copyProfileName.Click, copyGlobalSectionUID.Click, copyPrimaryMailboxServiceUID.Click, copyPrimaryMailboxProviderUID.Click, copyPrimaryMailboxX500.Click, copyPrimaryMailboxCachedModeEnabled.Click, copyPrimaryMailboxOutlookAnywhereEnabled.Click, _
        copySecondaryMailboxProviderUID.Click, copySecondaryMailboxX500s.Click, copyPstServiceUIDs.Click, copyPstProviderUIDs.Click, copyPstFileNames.Click, copyServiceNames.Click, copyOutlookVersion.Click, _
        copyProfileManagerPath.Click, copyOSTFile.Click, copyPrimaryMailboxWasUpdated.Click, copySecondaryMailboxesUpdatedProviderUIDs.Click, copySecondaryMailboxesWillUpdateProviderUIDs.Click, _
        copyPrimaryMailboxWillUpdate.Click, copyLogsPath.Click, copySecondaryMailboxesUpdatedX500.Click, copySecondaryMailboxesWillUpdateX500.Click, copyPrimaryMbxServer.Click
        ' "Click to copy to the clipboard."
        Clipboard.SetText(sender.tag)

    End Sub

    ''' <summary>
    ''' A close request by the user is cancelled and the form is only hidden, so
    ''' the same instance stays alive and can be shown again.
    ''' </summary>
    Private Sub frmScriptParameters_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closes with any other reason, such as application exit or Windows shutdown, go ahead
        ' uncancelled so they are not blocked.
        If e.CloseReason <> CloseReason.UserClosing Then Return
        Me.Hide()
        e.Cancel = True

    End Sub

End Class
