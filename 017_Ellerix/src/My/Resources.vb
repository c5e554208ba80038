' My.Resources of the wizard framework: the status images its pages and icon labels show.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' One ResourceManager, reading the "Ellerix.Resources" base name from the assembly that
        ''' holds this module, serves every image property below.
        ''' </summary>
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("Ellerix.Resources", GetType(Resources).Assembly)
        Private Function Img(name As String) As Global.System.Drawing.Bitmap
            ' GetObject gives Nothing for an unknown name, so the property then returns Nothing; a
            ' resource that is not a Bitmap makes CType throw InvalidCastException.
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function
        ''' <summary>
        ''' Each property looks up the exact string it passes, and lookups are case-sensitive, so
        ''' renaming a resource means changing that string too.
        ''' </summary>
        Friend ReadOnly Property question As Global.System.Drawing.Bitmap
            Get
                Return Img("question")
            End Get
        End Property
        Friend ReadOnly Property round_ok As Global.System.Drawing.Bitmap
            Get
                Return Img("round_ok")
            End Get
        End Property
        Friend ReadOnly Property GreenCheck As Global.System.Drawing.Bitmap
            Get
                Return Img("GreenCheck")
            End Get
        End Property
        Friend ReadOnly Property loadinfo As Global.System.Drawing.Bitmap
            Get
                Return Img("loadinfo")
            End Get
        End Property
        Friend ReadOnly Property warning As Global.System.Drawing.Bitmap
            Get
                Return Img("warning")
            End Get
        End Property
    End Module
End Namespace
