' My.Resources: the icon and images FrmRollBack shows (blank placeholders).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()> Friend Module Resources
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("ellerix.utils.Resources", GetType(Resources).Assembly)
        Friend ReadOnly Property NP_Icon As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("NP_Icon"), Global.System.Drawing.Icon)
            End Get
        End Property
        Friend ReadOnly Property UserIcon1 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UserIcon1"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property delete2 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete2"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property export1 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("export1"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property form_blue As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("form_blue"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property information As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("information"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
