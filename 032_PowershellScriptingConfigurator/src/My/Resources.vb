' My.Resources of the script configurator: the highlighting definition the editor serves and the lock/unlock button images.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Resources are looked up by name in the PowershellScriptingConfigurator.Resources
        ''' manifest of this assembly. The manager is built once, when the module is first used.
        ''' </summary>
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("PowershellScriptingConfigurator.Resources", GetType(Resources).Assembly)
        ''' <summary>
        ''' A missing name makes GetObject return Nothing, which CType passes through. A stored
        ''' object of another type makes CType throw.
        ''' </summary>
        Friend ReadOnly Property Power_shell As Byte()
            Get
                Return CType(ResourceManager.GetObject("Power_shell"), Byte())
            End Get
        End Property
        Friend ReadOnly Property lock8_16x16x32 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lock8_16x16x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property unlock5_16x16x32 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("unlock5_16x16x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
