' ADLDSSetup: the AD LDS instance (server, port, partition, account) the wizard records consoles and batches in; kept as app settings.
Imports Ellerix.TORRADORCommon.HelperClass

Public Class ADLDSSetup
    Inherits SimpleDialog
    Private ReadOnly _fields As New Dictionary(Of String, TextBox)

    Public Sub New()
        MyBase.New("AD LDS setup")
        For Each f In {({"ADLDSServer", "Server", ""}), ({"ADLDSPort", "Port", "389"}), ({"ADLDSPartition", "Partition", "O=Migration"}), ({"ADLDSDomain", "Domain", ""}), ({"ADLDSUserName", "User name", ""}), ({"ADLDSPassword", "Password", ""})}
            _fields(f(0)) = AddRow(f(1), New TextBox With {.Text = CStr(ObtainAppSetting(f(0), AppSettingType.String, "Control", False, f(2))), .UseSystemPasswordChar = f(0) = "ADLDSPassword"})
        Next
    End Sub

    Protected Overrides Function Accept() As Boolean
        For Each kv In _fields
            PersistAppSetting(kv.Key, kv.Value.Text.Trim)
        Next
        Return True
    End Function
End Class
