' My.Resources of the directory browser: the tree's node images.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Reads the "Ellerix.TORRADORAdBrowser.Resources" base name from this module's assembly,
        ''' and this one manager serves all the image properties.
        ''' </summary>
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Ellerix.TORRADORAdBrowser.Resources", GetType(Resources).Assembly)
        Private Function Img(name As String) As Global.System.Drawing.Bitmap
            ' Nothing comes back for an unknown name; a resource that is not a Bitmap makes CType
            ' throw InvalidCastException.
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function
        Friend ReadOnly Property contact As Global.System.Drawing.Bitmap
            Get
                Return Img("contact")
            End Get
        End Property
        ''' <summary>
        ''' cont and contact are separate lookups, each by its own exact name.
        ''' </summary>
        Friend ReadOnly Property cont As Global.System.Drawing.Bitmap
            Get
                Return Img("cont")
            End Get
        End Property
        Friend ReadOnly Property computer As Global.System.Drawing.Bitmap
            Get
                Return Img("computer")
            End Get
        End Property
        Friend ReadOnly Property group As Global.System.Drawing.Bitmap
            Get
                Return Img("group")
            End Get
        End Property
        Friend ReadOnly Property user As Global.System.Drawing.Bitmap
            Get
                Return Img("user")
            End Get
        End Property
        ''' <summary>
        ''' Lookups are case-sensitive, so OU and FOREIGNSECURITY must match the casing of the
        ''' resource keys as written.
        ''' </summary>
        Friend ReadOnly Property OU As Global.System.Drawing.Bitmap
            Get
                Return Img("OU")
            End Get
        End Property
        Friend ReadOnly Property domain As Global.System.Drawing.Bitmap
            Get
                Return Img("domain")
            End Get
        End Property
        ''' <summary>
        ''' The property builds nothing itself; it returns whatever Img gives for the key, Nothing
        ''' included.
        ''' </summary>
        Friend ReadOnly Property FOREIGNSECURITY As Global.System.Drawing.Bitmap
            Get
                Return Img("FOREIGNSECURITY")
            End Get
        End Property
    End Module
End Namespace
