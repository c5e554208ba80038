' Lets the user edit the message classes to ignore, one per line: loading fills the text box from
' the "MessageClassesToIgnore" setting, and OK writes the lines back to the registry.
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon.HelperClass
Public Class frmMessageClassExclusions

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Using regkey As RegistryKey = GetAppSettingContainerFromRegistry("Control", False, "")
            ' A string array is stored as a multi-string value, matching the MultiStrings type
            ' read on load.
            regkey.SetValue("MessageClassesToIgnore", txtMessageClasses.Lines)
        End Using

        Me.Close()

    End Sub

    Private Sub frmMessageClassExclusions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtMessageClasses.Lines = ObtainAppSetting("MessageClassesToIgnore", AppSettingType.MultiStrings,
                                                   "Control", False, "")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closes without writing, so any edits are dropped.
        Me.Close()
    End Sub
End Class
