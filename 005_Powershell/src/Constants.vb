' The constant ProxyHostUI offers as the typed answer of a choice prompt, which the Visual Basic runtime's Constants lacks:
' vbDefault, 0 as in Visual Basic 6, the first choice.
Friend Module Constants
    Friend Const vbDefault As Integer = 0
End Module
