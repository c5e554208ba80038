' TextWithLabel: the captioned text box of frmROHSettings, the one 034's profile config forms use.
Public Class TextWithLabel
    Inherits Ellerix.Applications.Exchange.TextWithLabel
End Class
