' My.Resources of the profile config editor: the folder button image (blank placeholder art).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Ellerix.Applications.Exchange.Resources", GetType(Resources).Assembly)
        Friend ReadOnly Property folder As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
