' My.Settings of the console: the main form's saved Location (bound in FrmNewConsole.designer.vb).
Namespace My
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        ''' <summary>
        ''' Synchronized wraps the one shared instance, so settings reads and writes from several
        ''' threads go through a single synchronized object.
        ''' </summary>
        Private Shared ReadOnly defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        Public Shared ReadOnly Property [Default] As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        ''' <summary>
        ''' Location is stored per user. Until a value is saved, it is parsed from the "0, 0"
        ''' default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0, 0")>
        Public Property Location As Global.System.Drawing.Point
            Get
                ' The indexer key must match the setting's property name.
                Return CType(Me("Location"), Global.System.Drawing.Point)
            End Get
            Set(value As Global.System.Drawing.Point)
                Me("Location") = value
            End Set
        End Property
    End Class
End Namespace
