Imports System.Net
Imports Microsoft.Win32

''' <summary>
''' Per-user settings stored under HKEY_CURRENT_USER\Software\Company\Product, taken from the
''' running process's main module rather than from any calling assembly.
''' </summary>
Public Class UserProductSettings : Inherits Properties

    ''' <summary>
    ''' Shared, so it is read once per type. It is separate from the copy held by ProductSettings.
    ''' </summary>
    Private Shared applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    ''' <summary>
    ''' Cached at type load and only refreshed when HostName is read with RequeryForChange set to
    ''' True.
    ''' </summary>
    Private Shared thisHostName As String = Dns.GetHostName

    ''' <summary>
    ''' Convenience property that provides easy access of the host name, where specifying a new computer name requeries for the host name.
    ''' </summary>
    ''' <param name="RequeryForChange">Set to True when specifying a computer name to query for the host name.</param>
    ''' <returns>The current computer name.</returns>
    Public ReadOnly Property HostName(Optional RequeryForChange As Boolean = False) As String
        Get
            ' A requery updates the shared cache, so every instance sees the new name afterwards.
            If RequeryForChange Then thisHostName = Dns.GetHostName()
            Return thisHostName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the CompanyName value of the assembly information of this product's process.
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return applicationInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the ProductName value of the assembly information of this product's process.
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return applicationInfo.ProductName
        End Get
    End Property

    Public Sub New()
        ' Uses the 64-bit view on a 64-bit OS so that 32-bit and 64-bit processes share one key.
        ' CreateSubKey opens the key if it already exists.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{applicationInfo.CompanyName}\{applicationInfo.ProductName}"))
    End Sub

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="name"/> base user product settings.
    ''' </summary>
    ''' <param name="name">The name of the settings container.</param>
    ''' <returns>The collection of settings in the given named container of the base product object.</returns>
    Public ReadOnly Property NamedSettings(name As String) As CustomSettings
        Get
            ' Builds a new CustomSettings on every access. It is a child key of this product key
            ' and nothing is cached.
            Return New CustomSettings(Me, name)
        End Get
    End Property

    Dim _appSettings As AppSettings
    ''' <summary>
    ''' Convenience property that provides easy access to the settings of the current executable.
    ''' </summary>
    Public ReadOnly Property AppSettings As AppSettings
        Get
            ' Created lazily, once per instance. AppSettings always opens a key under
            ' HKEY_LOCAL_MACHINE, even when reached from this per-user class.
            If _appSettings Is Nothing Then
                _appSettings = New AppSettings
            End If
            Return _appSettings
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of per-user settings for a given <paramref name="assembly"/>.
    ''' </summary>
    ''' <param name="assembly">The assembly of the settings container. The default is the calling assembly.</param>
    Public ReadOnly Property AssemblySettings(Optional assembly As System.Reflection.Assembly = Nothing) As CustomSettings
        Get
            ' GetCallingAssembly here returns the assembly whose code read this property.
            If assembly Is Nothing Then assembly = System.Reflection.Assembly.GetCallingAssembly
            ' The container is named by simple assembly name only, so assemblies sharing that name
            ' share one container.
            Return New CustomSettings(Me, assembly.GetName.Name)
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of per-user settings for a given <paramref name="assemblyFromType"/>.
    ''' </summary>
    ''' <param name="assemblyFromType">The type that provides the assembly, that defines the settings container.</param>
    Public ReadOnly Property AssemblySettings(assemblyFromType As Type) As CustomSettings
        Get
            Return New CustomSettings(Me, assemblyFromType.Assembly.GetName.Name)
        End Get
    End Property

End Class

''' <summary>
''' Machine-wide settings stored under HKEY_LOCAL_MACHINE\Software\Company\Product of the process's
''' main module. Creating the key needs write access to that hive.
''' </summary>
Public Class ProductSettings : Inherits Properties

    ''' <summary>
    ''' Kept separate from the shared fields of UserProductSettings, though both read the same main
    ''' module.
    ''' </summary>
    Private Shared applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    Private Shared thisHostName As String = Dns.GetHostName

    ''' <summary>
    ''' Convenience property that provides easy access of the host name, where specifying a new computer name requeries for the host name.
    ''' </summary>
    ''' <param name="RequeryForChange">Set to True when specifying a computer name to query for the host name.</param>
    ''' <returns>The current computer name.</returns>
    Public ReadOnly Property HostName(Optional RequeryForChange As Boolean = False) As String
        Get
            If RequeryForChange Then thisHostName = Dns.GetHostName()
            Return thisHostName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the CompanyName value of the assembly information of this product's process.
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return applicationInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the ProductName value of the assembly information of this product's process.
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return applicationInfo.ProductName
        End Get
    End Property

    Public Sub New()
        ' Same path rule as UserProductSettings, but under HKEY_LOCAL_MACHINE.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{applicationInfo.CompanyName}\{applicationInfo.ProductName}"))
    End Sub

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="name"/> base product settings.
    ''' </summary>
    ''' <param name="name">The name of the settings container.</param>
    ''' <returns>The collection of settings in the given named container of the base product object.</returns>
    Public ReadOnly Property NamedSettings(name As String) As CustomSettings
        Get
            ' Builds a new CustomSettings on every access and caches nothing.
            Return New CustomSettings(Me, name)
        End Get
    End Property

    Dim _appSettings As AppSettings
    ''' <summary>
    ''' Convenience property that provides easy access to the settings of the current executable.
    ''' </summary>
    Public ReadOnly Property AppSettings As AppSettings
        Get
            ' Created lazily, once per instance.
            If _appSettings Is Nothing Then
                _appSettings = New AppSettings
            End If
            Return _appSettings
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="assembly"/>.
    ''' </summary>
    ''' <param name="assembly">The assembly of the settings container. The default is the calling assembly.</param>
    Public ReadOnly Property AssemblySettings(Optional assembly As System.Reflection.Assembly = Nothing) As CustomSettings
        Get
            ' GetCallingAssembly here returns the assembly whose code read this property.
            If assembly Is Nothing Then assembly = System.Reflection.Assembly.GetCallingAssembly
            Return New CustomSettings(Me, assembly.GetName.Name)
        End Get
    End Property

    ''' <summary>
    ''' Returns a collection of settings for a given <paramref name="assemblyFromType"/>.
    ''' </summary>
    ''' <param name="assemblyFromType">The type that provides the assembly, that defines the settings container.</param>
    Public ReadOnly Property AssemblySettings(assemblyFromType As Type) As CustomSettings
        Get
            Return New CustomSettings(Me, assemblyFromType.Assembly.GetName.Name)
        End Get
    End Property

End Class
