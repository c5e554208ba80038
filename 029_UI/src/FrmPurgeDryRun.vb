' Shows how many existing dry run users were created by this computer, by other computers, or by
' an unrecorded host, and records which purge the user picks. The caller sets DryRunUsers before
' showing the form, and the Load handler counts them and writes the totals into the message label.
' Each button sets DialogResult and OperationRequested before closing, so the caller reads
' OperationRequested once the dialog returns.
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Public Class FrmPurgeDryRun
    Public DryRunUsers As List(Of EllerixADHelper.DryRunUser)
    ''' <summary>
    ''' Stays None unless OK_Button or Button1 is clicked, so closing the form any other way
    ''' requests no purge.
    ''' </summary>
    Public OperationRequested As Operation = Operation.None
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OperationRequested = Operation.AllObjects
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OperationRequested = Operation.None
        Me.Close()
    End Sub

    Private Sub FrmPurgeDryRun_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' A missing list cancels the dialog before any counting or label text is attempted.
        If DryRunUsers Is Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        If DryRunUsers.Count = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

        Dim createdByThisHost = 0
        Dim createdByOtherHosts = 0
        Dim createdByUnknownHost = 0

        For Each DryRunUser As EllerixADHelper.DryRunUser In DryRunUsers

            ' Host names are compared case-insensitively; on a machine named SRV1, users with
            ' hosts "srv1", "SRV1" and "" count as 2 by this host, 0 by others and 1 unknown.
            If Not DryRunUser.HostName = String.Empty Then
                If DryRunUser.HostName.ToLower = My.Computer.Name.ToLower Then
                    createdByThisHost += 1
                Else
                    createdByOtherHosts += 1
                End If
            Else
                createdByUnknownHost += 1
            End If
        Next


        Me.lblmessage.Text = "You have a total of " & DryRunUsers.Count.ToString & " existing dry run user(s) found in the target domain." & vbNewLine & vbNewLine
        Me.lblmessage.Text &= "Of the total " & DryRunUsers.Count.ToString & " user(s):" & vbNewLine & vbNewLine
        Me.lblmessage.Text &= createdByThisHost.ToString & " were created by this host" & vbNewLine
        Me.lblmessage.Text &= createdByOtherHosts.ToString & " were not created by this host" & vbNewLine
        Me.lblmessage.Text &= createdByUnknownHost.ToString & " have an unknown created by host." & vbNewLine & vbNewLine
        Me.lblmessage.Text &= "It's recommended you only purge dry run objects created by this host if others in the environment are also doing dry runs from other migration consoles. Please select the purge option below:"

        ' The this-host purge is offered only when at least one user came from this computer.
        If createdByThisHost = 0 Then
            Me.Button1.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OperationRequested = Operation.ThisHostOnly
        Me.Close()
    End Sub

    Public Enum Operation
        ThisHostOnly = 1
        AllObjects = 2
        None = 3
    End Enum

End Class
