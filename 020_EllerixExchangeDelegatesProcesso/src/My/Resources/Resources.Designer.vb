' My.Resources: the icon frmMain and FrmDelegate show in OEM mode (a blank placeholder).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()> Friend Module Resources
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Ellerix.ExchangeDelegatesProcessor.Resources", GetType(Resources).Assembly)
        Friend ReadOnly Property NP_Icon As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("NP_Icon"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
