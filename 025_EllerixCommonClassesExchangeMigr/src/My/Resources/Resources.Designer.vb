Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Ellerix.CommonClasses.Exchange.Migration.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend ReadOnly Property Metrics2() As String
            Get
                Return ResourceManager.GetString("Metrics2", Nothing)
            End Get
        End Property
        Friend ReadOnly Property FolderRow() As String
            Get
                Return ResourceManager.GetString("FolderRow", Nothing)
            End Get
        End Property
        Friend ReadOnly Property TotalsRow() As String
            Get
                Return ResourceManager.GetString("TotalsRow", Nothing)
            End Get
        End Property
    End Module
End Namespace
