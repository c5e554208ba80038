' My.Resources of the licensing page: the copy button image (blank placeholder art).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
        Friend ReadOnly Property copy As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
