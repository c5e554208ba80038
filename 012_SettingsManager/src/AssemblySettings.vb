Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Per-user settings under HKEY_CURRENT_USER\Software\Company\Product. Company and product come
''' from the attributes of a given assembly or of the calling assembly.
''' </summary>
Public Class UserAssemblyProductSettings : Inherits Properties

    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    ''' <summary>
    ''' The executable name without extension. For example, C:\Apps\Tool.exe gives Tool.
    ''' </summary>
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    Private Shared Function GetAssmName() As String
        Return GetAssm().GetName.Name
    End Function

    Private Shared Function GetAssmName(assm As Assembly) As String
        Return assm.GetName.Name
    End Function

    Private Shared Function GetAssmProduct() As String
        Return GetAssmProduct(GetAssm)
    End Function

    Private Shared Function GetAssmProduct(assm As Assembly) As String
        ' Returns Nothing when the assembly has no AssemblyProductAttribute.
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyProductAttribute).FirstOrDefault?.Product
    End Function

    Private Shared Function GetAssmCompany(assm As Assembly) As String
        ' Returns Nothing when the assembly has no AssemblyCompanyAttribute.
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyCompanyAttribute).FirstOrDefault?.Company
    End Function

    Private Shared Function GetAssmCompany() As String
        Return GetAssmCompany(GetAssm)
    End Function

    Private Shared Function GetAssm() As Assembly
        ' Frame 0 is this method. The loop skips every frame whose method belongs to this
        ' library's assembly.
        Dim stacktrace As New StackTrace
        Dim i As Integer = 0
        Do While stacktrace.GetFrame(i).GetMethod.DeclaringType.Assembly Is GetType(AppSettings).Assembly
            i += 1
        Loop
        ' Takes frame i, the first one outside this library.
        Dim frm = stacktrace.GetFrame(i)
        Return frm.GetMethod.DeclaringType.Assembly
    End Function

    Public Sub New(parentSettings As Properties)
        ' Sets assm, assmName and assmVersionInfo from the calling assembly.
        MyBase.New(parentSettings, GetAssmName)
        assm = GetAssm()
        assmName = GetAssmName(assm)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Public Sub New(assembly As Assembly)
        ' The key path comes from assembly attributes, while CompanyName and ProductName read the
        ' file version resource. The two need not match.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany(assembly)}\{GetAssmProduct(assembly)}"))
        assm = assembly
        assmName = GetAssmName(assembly)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    ''' <summary>
    ''' Creates a per-user settings for the current product of the calling assembly of this method.
    ''' </summary>
    Public Sub New()
        ' GetAssmCompany, GetAssmProduct and GetAssm below each walk the stack again. They agree
        ' only while this constructor is called from the same place.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany}\{GetAssmProduct}"))
        assm = GetAssm()
        assmName = GetAssmName()
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Private ReadOnly assmName As String
    ''' <summary>
    ''' Convenience property that provides easy access of the name of this assembly
    ''' </summary>
    Public ReadOnly Property AssemblyName As String
        Get
            Return assmName
        End Get
    End Property

    Private ReadOnly assm As Assembly
    Private ReadOnly assmVersionInfo As FileVersionInfo

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current assembly
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return assmVersionInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current assembly
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return assmVersionInfo.ProductName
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

End Class

''' <summary>
''' The assembly product setting corresponds to the company and product of the assembly, where the assembly and application are not necessarily the same.
''' </summary>
Public Class AssemblyProductSettings : Inherits Properties

    ''' <summary>
    ''' The executable name without extension, for example Tool for Tool.exe.
    ''' </summary>
    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    Private Shared Function GetAssmName() As String
        Return GetAssm().GetName.Name
    End Function

    Private Shared Function GetAssmName(assm As Assembly) As String
        Return assm.GetName.Name
    End Function

    Private Shared Function GetAssmProduct() As String
        Return GetAssmProduct(GetAssm)
    End Function

    Private Shared Function GetAssmProduct(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyProductAttribute).FirstOrDefault?.Product
    End Function

    Private Shared Function GetAssmCompany(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyCompanyAttribute).FirstOrDefault?.Company
    End Function

    Private Shared Function GetAssmCompany() As String
        Return GetAssmCompany(GetAssm)
    End Function

    ''' <summary>
    ''' Skips frames in this library, then takes the first outside one.
    ''' </summary>
    Private Shared Function GetAssm() As Assembly
        Dim stacktrace As New StackTrace
        Dim i As Integer = 0
        Do While stacktrace.GetFrame(i).GetMethod.DeclaringType.Assembly Is GetType(AppSettings).Assembly
            i += 1
        Loop
        Dim frm = stacktrace.GetFrame(i)
        Return frm.GetMethod.DeclaringType.Assembly
    End Function

    Public Sub New(parentSettings As Properties)
        ' Sets assm, assmName and assmVersionInfo from the calling assembly.
        MyBase.New(parentSettings, GetAssmName)
        assm = GetAssm()
        assmName = GetAssmName(assm)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Public Sub New(assembly As Assembly)
        ' Machine-wide: HKEY_LOCAL_MACHINE\Software\Company\Product, taken from the given
        ' assembly's attributes. It needs write access to that hive.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany(assembly)}\{GetAssmProduct(assembly)}"))
        assm = assembly
        assmName = GetAssmName(assembly)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    ''' <summary>
    ''' Creates settings for the current product of the calling assembly of this method.
    ''' </summary>
    Public Sub New()
        ' Each name lookup walks the stack separately.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany}\{GetAssmProduct}"))
        assm = GetAssm()
        assmName = GetAssmName()
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Private ReadOnly assmName As String
    ''' <summary>
    ''' Convenience property that provides easy access of the name of this assembly
    ''' </summary>
    Public ReadOnly Property AssemblyName As String
        Get
            Return assmName
        End Get
    End Property

    Private ReadOnly assm As Assembly
    Private ReadOnly assmVersionInfo As FileVersionInfo

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current assembly
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            ' Read from the file version resource, not from the attributes that built the key
            ' path.
            Return assmVersionInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current assembly
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return assmVersionInfo.ProductName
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

End Class

''' <summary>
''' The assembly setting corresponds to the company, product and assembly, where the assembly and application are not necessarily the same.
''' </summary>
Public Class UserAssemblySettings : Inherits Properties

    ''' <summary>
    ''' The executable name without extension, for example Tool for Tool.exe.
    ''' </summary>
    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    Private Shared Function GetAssmName() As String
        Return GetAssm().GetName.Name
    End Function

    Private Shared Function GetAssmName(assm As Assembly) As String
        Return assm.GetName.Name
    End Function

    Private Shared Function GetAssmProduct() As String
        Return GetAssmProduct(GetAssm)
    End Function

    Private Shared Function GetAssmProduct(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyProductAttribute).FirstOrDefault?.Product
    End Function

    Private Shared Function GetAssmCompany(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyCompanyAttribute).FirstOrDefault?.Company
    End Function

    Private Shared Function GetAssmCompany() As String
        Return GetAssmCompany(GetAssm)
    End Function

    ''' <summary>
    ''' Skips frames in this library, then takes the first outside one.
    ''' </summary>
    Private Shared Function GetAssm() As Assembly
        Dim stacktrace As New StackTrace
        Dim i As Integer = 0
        Do While stacktrace.GetFrame(i).GetMethod.DeclaringType.Assembly Is GetType(AppSettings).Assembly
            i += 1
        Loop
        Dim frm = stacktrace.GetFrame(i)
        Return frm.GetMethod.DeclaringType.Assembly
    End Function

    Public Sub New(parentSettings As Properties)
        ' Sets assm, assmName and assmVersionInfo from the calling assembly.
        MyBase.New(parentSettings, GetAssmName)
        assm = GetAssm()
        assmName = GetAssmName(assm)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Public Sub New(assembly As Assembly)
        ' Adds the simple assembly name as a third level:
        ' HKEY_CURRENT_USER\Software\Company\Product\AssemblyName.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany(assembly)}\{GetAssmProduct(assembly)}\{GetAssmName(assembly)}"))
        assm = assembly
        assmName = GetAssmName(assembly)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    ''' <summary>
    ''' Creates a per-user settings for the current product and assembly of the calling assembly of this method.
    ''' </summary>
    Public Sub New()
        ' Each name lookup walks the stack separately.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany}\{GetAssmProduct}\{GetAssmName}"))
        assm = GetAssm()
        assmName = GetAssmName()
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Private ReadOnly assmName As String
    ''' <summary>
    ''' Convenience property that provides easy access of the name of this assembly
    ''' </summary>
    Public ReadOnly Property AssemblyName As String
        Get
            Return assmName
        End Get
    End Property

    Private ReadOnly assm As Assembly
    Private ReadOnly assmVersionInfo As FileVersionInfo

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current assembly
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return assmVersionInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current assembly
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return assmVersionInfo.ProductName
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

End Class

''' <summary>
''' The assembly setting corresponds to the company, product and assembly, where the executable and assembly are not necessarily the same.
''' </summary>
Public Class AssemblySettings : Inherits Properties

    ''' <summary>
    ''' The executable name without extension, for example Tool for Tool.exe.
    ''' </summary>
    Private Shared ReadOnly applicationInfo As FileVersionInfo = Process.GetCurrentProcess.MainModule.FileVersionInfo
    Private Shared ReadOnly appName As String = Path.GetFileNameWithoutExtension(applicationInfo.FileName)

    Private Shared Function GetAssmName() As String
        Return GetAssm().GetName.Name
    End Function

    Private Shared Function GetAssmName(assm As Assembly) As String
        Return assm.GetName.Name
    End Function

    Private Shared Function GetAssmProduct() As String
        Return GetAssmProduct(GetAssm)
    End Function

    Private Shared Function GetAssmProduct(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyProductAttribute).FirstOrDefault?.Product
    End Function

    Private Shared Function GetAssmCompany(assm As Assembly) As String
        Return assm.GetCustomAttributes(False).OfType(Of AssemblyCompanyAttribute).FirstOrDefault?.Company
    End Function

    Private Shared Function GetAssmCompany() As String
        Return GetAssmCompany(GetAssm)
    End Function

    ''' <summary>
    ''' Skips frames in this library, then takes the first outside one.
    ''' </summary>
    Private Shared Function GetAssm() As Assembly
        Dim stacktrace As New StackTrace
        Dim i As Integer = 0
        Do While stacktrace.GetFrame(i).GetMethod.DeclaringType.Assembly Is GetType(AppSettings).Assembly
            i += 1
        Loop
        Dim frm = stacktrace.GetFrame(i)
        Return frm.GetMethod.DeclaringType.Assembly
    End Function

    Public Sub New(parentSettings As Properties)
        ' Sets assm, assmName and assmVersionInfo from the calling assembly.
        MyBase.New(parentSettings, GetAssmName)
        assm = GetAssm()
        assmName = GetAssmName(assm)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Public Sub New(assembly As Assembly)
        ' Machine-wide with the assembly level:
        ' HKEY_LOCAL_MACHINE\Software\Company\Product\AssemblyName. It needs write access to that
        ' hive.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany(assembly)}\{GetAssmProduct(assembly)}\{GetAssmName(assembly)}"))
        assm = assembly
        assmName = GetAssmName(assembly)
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    ''' <summary>
    ''' Creates settings for the current product and assembly of the calling assembly
    ''' </summary>
    Public Sub New()
        ' Each name lookup walks the stack separately.
        MyBase.New(RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Default)).CreateSubKey($"Software\{GetAssmCompany}\{GetAssmProduct}\{GetAssmName}"))
        assm = GetAssm()
        assmName = GetAssmName()
        assmVersionInfo = FileVersionInfo.GetVersionInfo(assm.Location)
    End Sub

    Private ReadOnly assmName As String
    ''' <summary>
    ''' Convenience property that provides easy access of the name of this assembly
    ''' </summary>
    Public ReadOnly Property AssemblyName As String
        Get
            Return assmName
        End Get
    End Property

    Private ReadOnly assm As Assembly
    Private ReadOnly assmVersionInfo As FileVersionInfo

    ''' <summary>
    ''' Convenience property that provides easy access to the Company property of the current assembly
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            ' Read from the file version resource, not from the attributes that built the key
            ' path.
            Return assmVersionInfo.CompanyName
        End Get
    End Property

    ''' <summary>
    ''' Convenience property that provides easy access to the Product property of the current assembly
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return assmVersionInfo.ProductName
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

End Class
