''' <summary>
''' Declares the pageWelcome class; this code gives it no members.
''' </summary>
Public Class pageWelcome


End Class
