' My.Resources of the latency controls: the header and host label images.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Looks resources up by name in the Ellerix.UI.Controls.CtlNetLatency.Resources manifest
        ''' of this assembly.
        ''' </summary>
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Ellerix.UI.Controls.CtlNetLatency.Resources", GetType(Resources).Assembly)
        ''' <summary>
        ''' A missing name gives Nothing, and a stored object that is not a Bitmap makes CType
        ''' throw.
        ''' </summary>
        Friend ReadOnly Property all_reports_16 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("all_reports_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property workstation_network As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("workstation_network"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
