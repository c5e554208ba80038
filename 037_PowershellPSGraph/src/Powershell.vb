' Powershell.PSGraph.Powershell: a PSBridge with the Microsoft Graph modules, signed in with Connect-MgGraph (the sign-in asks the host for the credential).
Imports System.Management.Automation.Host

Public Class Powershell
    Inherits Global.Powershell.PSBridge
    Private Shared ReadOnly GraphModules As String() = {"Microsoft.Graph.Authentication", "Microsoft.Graph.Users", "Microsoft.Graph.Identity.DirectoryManagement", "Microsoft.Graph.Applications"}

    Public Sub New(host As PSHost)
        MyBase.New(GraphModules, "", Nothing, host)
    End Sub

    ' Imports the Graph modules once; throws when they are not available.
    Public Shared Sub CheckModule()
        Using p As New Powershell(Nothing)
            p.ThrowInvocationErrors = True
            p.CallScript("Get-Module")
        End Using
    End Sub

    Public Sub Connect()
        SyncLock ExecutionSyncLocker
            ThrowInvocationErrors = True
            Try
                Variable("graphScopes") = OAuthScopes.GetSelectedScopesAsString(",", OAuthScopes.Scopes.User_ReadWrite_All, OAuthScopes.Scopes.Directory_ReadWrite_All,
                                                                                OAuthScopes.Scopes.Application_ReadWrite_All, OAuthScopes.Scopes.RoleManagement_ReadWrite_Directory,
                                                                                OAuthScopes.Scopes.Domain_Read_All, OAuthScopes.Scopes.Organization_Read_All).Split(","c)
                CallScript("Connect-MgGraph -Scopes $graphScopes -NoWelcome")
            Finally
                ThrowInvocationErrors = False
                Variable("graphScopes") = Nothing
            End Try
        End SyncLock
    End Sub
End Class
