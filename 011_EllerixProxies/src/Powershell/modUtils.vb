' Declares an enumeration of seven PowerShell authentication choices inside a module; no member
' sets a value, so they take 0 through 6 in the order listed.
Imports System.Management.Automation
Imports EnEx
Imports ExtensionsAndUtils
Imports System.Enum
Imports System.Management.Automation.PowerShell
Imports System.Management.Automation.Runspaces
Imports System.Security.Permissions

Namespace Powershell
    Public Module modUtils
        Public Enum PowershellAuthTypes
            [Default]
            [Basic]
            [Negotiate]
            [NegotiateWithImplicitCredential]
            [Credssp]
            [Digest]
            [Kerberos]
        End Enum
    End Module
End Namespace
