' My.Settings accessor for the settings class in MySettings.Designer.vb.
Namespace My
    ''' <summary>
    ''' My.Settings hands back MySettings.Default on every access instead of creating a settings
    ''' object.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As Global.Ellerix.ExchangeDelegatesProcessor.My.MySettings
            Get
                Return Global.Ellerix.ExchangeDelegatesProcessor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
