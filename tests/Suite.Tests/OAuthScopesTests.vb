Imports Powershell.PSGraph
Imports Xunit

Public Class OAuthScopesTests
    <Fact>
    Sub ScopesJoinInArgumentOrderWithCommaByDefault()
        ' With Nothing as the separator the scopes are joined with commas, in argument order.
        Assert.Equal("Mail.Read,Mail.Send", OAuthScopes.GetSelectedScopesAsString(Nothing, OAuthScopes.Scopes.Mail_Read, OAuthScopes.Scopes.Mail_Send))
        ' With no scopes given, the result is "User.Read.All".
        Assert.Equal("User.Read.All", OAuthScopes.GetSelectedScopesAsString(" ", Nothing))
    End Sub
End Class
