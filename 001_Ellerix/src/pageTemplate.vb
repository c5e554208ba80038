''' <summary>
''' An empty page that takes all its behaviour from ctlPageTemplate.
''' </summary>
Public Class pageTemplate
    Inherits ctlPageTemplate

End Class
