' Settings (app settings first, then the registry container), serialization and host checks used by every program.
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon.DomainObjects

Public Module HelperClass

    Public Enum AppSettingType
        Control
        Control_Setting = Control
        ControlSetting = Control
        ControlOnly = Control
        General = Control
        Standard = Control
        NotConfigured = Control
        System = Control
        SystemEnv = Control
        User = Control
        MagicString = Control
        MSS = Control
        [String] = 2
        Str = [String]
        Text = [String]
        StringSetting = [String]
        String_Value = [String]
        StringType = [String]
        IsString = [String]
        AppSettingString = [String]
        alphabetical = [String]
        [Boolean] = 1
        Bool = [Boolean]
        gbl_Bool = [Boolean]
        Flag = [Boolean]
        StringBool = [Boolean]
        YesNo = [Boolean]
        BooleanSetting = [Boolean]
        TypeBoolean = [Boolean]
        BooleanType = [Boolean]
        IsBoolean = [Boolean]
        Number = 3
        Int = Number
        [Integer] = Number
        IntegerSetting = Number
        Int32 = Number
        numerical = Number
        Numeric = Number
        gbl_Whole_Number = Number
        LargeInteger = Number
        TypeInteger = Number
        IntegerType = Number
        StringArray
        MultiString = StringArray
        MultiStrings = StringArray
        ArrayList = StringArray
        AppSettingStringArray = StringArray
        EmailSendList = StringArray
        Registry
        WorkingRegistry = Registry
        AppSetting
        App = AppSetting
        ExeConfig = AppSetting
        ConfigFile = AppSetting
        AppSettingConfigurationSection = AppSetting
    End Enum

    Public MapiDelay As Integer

    Private ReadOnly SettingsRoot As String = "Software\" & CompnayName() & "\" & ApplicationName() & " " & ApplicationDisplayVersion

    Private Function Hive(LocalMachine As Boolean) As RegistryKey
        Return If(LocalMachine, Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser)
    End Function

    ' What an unset setting reads as where its readers expect more than the type's empty value (other unset numbers read as 0):
    ' the worker count's -1 is the "unset" mark its readers test for (the wizards then store 4, the console takes 5);
    ' NotReadyTimeToFailInMinutes is the 60 minutes its reader's message names as the default.
    Private ReadOnly UnsetValues As New Dictionary(Of String, Object) From {{"ConsoleTotalWorkProcesses", -1}, {"NotReadyTimeToFailInMinutes", 60}}

    Public Function ObtainAppSetting(AppSettingName As String, Optional AppSetType As AppSettingType = AppSettingType.Control, Optional Section As String = "Control", Optional LocalMachine As Boolean = False, Optional DefaultValue As String = "") As Object
        Dim raw As Object = Nothing
        If AppSetType <> AppSettingType.Registry Then raw = ConfigurationManager.AppSettings(AppSettingName)
        If raw Is Nothing AndAlso AppSetType <> AppSettingType.AppSetting Then
            Using k = Hive(LocalMachine).OpenSubKey(SettingsRoot & "\" & Section)
                If k IsNot Nothing Then raw = k.GetValue(AppSettingName)
            End Using
        End If
        If raw Is Nothing AndAlso DefaultValue <> "" Then raw = DefaultValue
        If raw Is Nothing AndAlso UnsetValues.ContainsKey(AppSettingName) Then raw = UnsetValues(AppSettingName)
        Select Case AppSetType
            Case AppSettingType.Boolean
                Return raw IsNot Nothing AndAlso CBool(raw)
            Case AppSettingType.Number
                Return If(raw Is Nothing, 0L, CLng(raw))
            Case AppSettingType.String
                ' Unset reads as Nothing, which its readers take with Not (True), = 1 and = True (False), = String.Empty (True) and as a String(); "" threw in the first three.
                Return CStr(raw)
            Case AppSettingType.StringArray
                If raw Is Nothing Then Return New String() {}
                If TypeOf raw Is String() Then Return raw
                Return CStr(raw).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        End Select
        Return raw
    End Function

    Public Sub PersistAppSetting(Name As String, Value As Object, Optional LocalMachine As Boolean = False, Optional KeyPath As String = "")
        Using k = Hive(LocalMachine).CreateSubKey(If(KeyPath = "", SettingsRoot & "\Control", KeyPath))
            If TypeOf Value Is String() OrElse TypeOf Value Is Integer OrElse TypeOf Value Is Long OrElse TypeOf Value Is Byte() Then
                k.SetValue(Name, Value)
            Else
                k.SetValue(Name, CStr(Value))
            End If
        End Using
    End Sub

    Public Function GetAppSettingContainerFromRegistry(SubPath As String, Optional LocalMachine As Boolean = False, Optional RootPath As String = "") As RegistryKey
        Return Hive(LocalMachine).CreateSubKey(If(RootPath = "", SettingsRoot, RootPath) & "\" & SubPath)
    End Function

    Public Function GetRegistrySettingsKey(AppName As String, Version As String, Company As String, Section As String, Optional LocalMachine As Boolean = False, Optional Unused As String = "") As RegistryKey
        Return Hive(LocalMachine).CreateSubKey("Software\" & Company & "\" & AppName & " " & Version & "\" & Section)
    End Function

    Public Function Serialize(Obj As Object) As Byte()
        Using ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, Obj)
            Return ms.ToArray
        End Using
    End Function

    Public Function DESerialize(Data As Byte()) As Object
        Using ms As New MemoryStream(Data)
            Dim bf As New BinaryFormatter
            Return bf.Deserialize(ms)
        End Using
    End Function

    Public Function ByteArrayToString(Data As Byte()) As String
        Return Convert.ToBase64String(Data)
    End Function

    Public Function ConvertToByteArray(Data As String) As Byte()
        Return Convert.FromBase64String(Data)
    End Function

    Private Declare Auto Function GetShortPathName Lib "kernel32.dll" (LongPath As String, ShortPath As Text.StringBuilder, Buffer As Integer) As Integer

    Public Function GetShortName(LongPath As String) As String
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return LongPath
        Dim sb As New Text.StringBuilder(260)
        Return If(GetShortPathName(LongPath, sb, sb.Capacity) = 0, LongPath, sb.ToString)
    End Function

    Public Function IsPathValid(PathName As String) As Boolean
        Return File.Exists(PathName) OrElse IO.Directory.Exists(PathName)
    End Function

    Public Function VerifyWriteAccessToDir(PathName As String) As Boolean
        Dim dir As String = If(IO.Directory.Exists(PathName), PathName, Path.GetDirectoryName(PathName))
        Dim probe As String = Path.Combine(dir, Guid.NewGuid.ToString & ".tmp")
        Try
            File.WriteAllText(probe, "")
            File.Delete(probe)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function DoesMigrationServerHaveFreeDiskSpace(ByRef Drive As DriveInfo, BytesNeeded As Long) As Boolean
        Dim d As New DriveInfo(Path.GetPathRoot(AppDomain.CurrentDomain.BaseDirectory))
        If d.AvailableFreeSpace >= BytesNeeded Then Return True
        Drive = d
        Return False
    End Function

    Public Function Is64BitOperatingSystem() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

    Public Function MapiVersion() As FileVersionInfo
        Dim sysMapi As String = Path.Combine(Environment.SystemDirectory, "mapi32.dll")
        Dim mapiFile As String = If(File.Exists(sysMapi), sysMapi, Path.Combine(Path.GetDirectoryName(GetType(HelperClass).Assembly.Location), "Mapi.NET.dll"))
        Return FileVersionInfo.GetVersionInfo(mapiFile)
    End Function

    Public Function IsMapiOK(ShowMessage As Boolean, MinMajor As Integer, MaxMajor As Integer) As Boolean
        Dim v As FileVersionInfo = Nothing
        Try
            v = MapiVersion()
        Catch ex As FileNotFoundException
        End Try
        If v IsNot Nothing AndAlso v.FileMajorPart >= MinMajor AndAlso v.FileMajorPart <= MaxMajor Then Return True
        If ShowMessage Then MsgBox(String.Format("This migration needs MAPI (Outlook) version {0} to {1} on this host. Found: {2}.", MinMajor, MaxMajor, If(v Is Nothing, "none", v.FileVersion)), MsgBoxStyle.Critical, "MAPI")
        Return False
    End Function

    Public Function CheckForUpdates(Url As String, CurrentVersion As String) As Hashtable
        Dim ht As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Using wc As New WebClient
            For Each line In wc.DownloadString(Url).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim i = line.IndexOf("="c)
                If i > 0 Then ht(line.Substring(0, i).Trim) = line.Substring(i + 1).Trim
            Next
        End Using
        If ht.ContainsKey("Version") AndAlso New Version(CStr(ht("Version"))) > New Version(CurrentVersion) Then Return ht
        Return Nothing
    End Function

    Public Function ScriptParameters() As ParametersCollection
        Dim pc As New ParametersCollection
        Using k = GetAppSettingContainerFromRegistry("Control\ScriptParameters")
            If k.ValueCount = 0 Then
                For Each a In {"sAMAccountName", "mail", "distinguishedName", "displayName", "legacyExchangeDN", "userPrincipalName"}
                    k.SetValue("Source_" & a, a)
                    k.SetValue("Target_" & a, a)
                Next
            End If
            For Each n In k.GetValueNames
                Dim attr As String = CStr(k.GetValue(n))
                pc.Add(New ScriptParameter With {.Id = n, .Name = n, .ReplacementParameter = attr, .Enabled = True,
                       .Description = String.Format("The {0} attribute of the {1} object", attr, If(n.StartsWith("S", StringComparison.OrdinalIgnoreCase), "source", "target"))})
            Next
        End Using
        Return pc
    End Function

    Public Class SANinfo
        Public SANs As String() = New String() {}
        Public CertificatePrincipalName As String = ""
    End Class

    Public Function GetSANsFromCert(Url As String) As SANinfo
        Dim info As New SANinfo
        Dim req As HttpWebRequest = Nothing
        Try
            req = CType(WebRequest.Create(Url), HttpWebRequest)
            req.ConnectionGroupName = Guid.NewGuid.ToString
            req.GetResponse().Close()
        Catch ex As WebException
        Catch ex As UriFormatException
        End Try
        If req Is Nothing OrElse req.ServicePoint.Certificate Is Nothing Then Return info
        Dim cert As New X509Certificate2(req.ServicePoint.Certificate)
        info.CertificatePrincipalName = cert.GetNameInfo(X509NameType.SimpleName, False)
        Dim ext = cert.Extensions("2.5.29.17")
        If ext IsNot Nothing Then
            info.SANs = ext.Format(True).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Substring(l.IndexOf("="c) + 1).Trim).ToArray
        End If
        Return info
    End Function

End Module
