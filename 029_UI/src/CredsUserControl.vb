' CredsUserControl: the light wizard's credential box (target AD/MAPI, Office 365), the same control as Ellerix.Components.ADCredentialSelector.
Public Class CredsUserControl
    Inherits Ellerix.Components.ADCredentialSelector
End Class
