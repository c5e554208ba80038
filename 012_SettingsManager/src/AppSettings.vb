Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Machine-wide settings under HKEY_LOCAL_MACHINE\Software\Company\Product\AppName, all taken from
''' the process's main module, whatever assembly creates it.
''' </summary>
Public Class AppSettings : Inherits Properties

    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    ''' <summary>
    ''' The executable name without extension. For example, C:\Apps\Tool.exe gives Tool.
    ''' </summary>
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    ''' <summary>
    ''' Creates settings for the current product and executable
    ''' </summary>
    Public Sub New()
        ' Creating the key needs write access to HKEY_LOCAL_MACHINE. The 64-bit view on a 64-bit
        ' OS gives 32-bit and 64-bit processes the same key.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{applicationInfo.CompanyName}\{applicationInfo.ProductName}\{appName}"))
    End Sub

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current executable
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return applicationInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current executable
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return applicationInfo.ProductName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access of the name of the application based on the name of the executable.
    ''' </summary>
    Public ReadOnly Property ApplicationName As String
        Get
            Return appName
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="name"/> product settings.
    ''' </summary>
    ''' <param name="name">The name of the settings container.</param>
    ''' <returns>The collection of settings in the given named container of the base product object.</returns>
    Default Public ReadOnly Property NamedSettings(name As String) As CustomSettings
        Get
            ' Default property, so settings("Name") returns the child container. A new object is
            ' built on every access.
            Return New CustomSettings(Me, name)
        End Get
    End Property

End Class

''' <summary>
''' Per-user twin of AppSettings, under HKEY_CURRENT_USER\Software\Company\Product\AppName.
''' </summary>
Public Class UserAppSettings : Inherits Properties

    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    ''' <summary>
    ''' The executable name without extension, for example Tool for Tool.exe.
    ''' </summary>
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    ''' <summary>
    ''' Creates a per user settings for the current product and executable
    ''' </summary>
    Public Sub New()
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{applicationInfo.CompanyName}\{applicationInfo.ProductName}\{appName}"))
    End Sub

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current executable
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return applicationInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current executable
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return applicationInfo.ProductName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access of the name of the application based on the name of the executable.
    ''' </summary>
    Public ReadOnly Property ApplicationName As String
        Get
            Return appName
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="name"/> user product settings.
    ''' </summary>
    ''' <param name="name">The name of the settings container.</param>
    ''' <returns>The collection of settings in the given named container of the base product object.</returns>
    Default Public ReadOnly Property NamedSettings(name As String) As CustomSettings
        Get
            ' Default property, so settings("Name") returns the child container. A new object is
            ' built on every access.
            Return New CustomSettings(Me, name)
        End Get
    End Property

End Class
