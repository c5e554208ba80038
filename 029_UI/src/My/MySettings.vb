' My.Settings of the migration wizard: the settings-file preference, the last credentials entered (no passwords) and the package control file.
Namespace My
    ''' <summary>
    ''' Each property reads and writes the ApplicationSettingsBase indexer, using its own name as
    ''' the key. UserScopedSetting stores the values per user, and changes last only after Save is
    ''' called on this instance.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        ''' <summary>
        ''' Synchronized wraps the one shared instance so its indexer can be used from more than one
        ''' thread. Every caller gets this same object.
        ''' </summary>
        Private Shared ReadOnly defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        Public Shared ReadOnly Property [Default] As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        ''' <summary>
        ''' DefaultSettingValue supplies the value until the user's configuration holds one. The
        ''' text "False" is converted to Boolean.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property UseSettingsFile As Boolean
            Get
                ' The indexer returns Object, and CType converts it to the property's type. The
                ' key string must match the property name exactly, or the lookup fails.
                Return CType(Me("UseSettingsFile"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseSettingsFile") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property useDefaultFile As Boolean
            Get
                Return CType(Me("useDefaultFile"), Boolean)
            End Get
            Set(value As Boolean)
                Me("useDefaultFile") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property settingsFilePath As String
            Get
                Return CType(Me("settingsFilePath"), String)
            End Get
            Set(value As String)
                Me("settingsFilePath") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property sourceCredentials As String
            Get
                Return CType(Me("sourceCredentials"), String)
            End Get
            Set(value As String)
                Me("sourceCredentials") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property targetCredentials As String
            Get
                Return CType(Me("targetCredentials"), String)
            End Get
            Set(value As String)
                Me("targetCredentials") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property sourceMapiCredentials As String
            Get
                Return CType(Me("sourceMapiCredentials"), String)
            End Get
            Set(value As String)
                Me("sourceMapiCredentials") = value
            End Set
        End Property
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property targetMapiCredentials As String
            Get
                Return CType(Me("targetMapiCredentials"), String)
            End Get
            Set(value As String)
                Me("targetMapiCredentials") = value
            End Set
        End Property
        ''' <summary>
        ''' Until the user saves another value, the control file name is this bare file name with no
        ''' folder.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("MigrationPackages.xml")>
        Public Property controlFile As String
            Get
                Return CType(Me("controlFile"), String)
            End Get
            Set(value As String)
                Me("controlFile") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' This exposes the synchronized shared instance, so My.Settings and MySettings.Default are
        ''' the same object.
        ''' </summary>
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
