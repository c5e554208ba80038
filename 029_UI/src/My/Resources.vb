' My.Resources of the migration wizard: images and icon (blank placeholder art) and the texts its dialogs show.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Lookups read the embedded resource set named "UI.Resources" in this assembly and follow
        ''' the current UI culture. If that name does not match the embedded resource, lookups throw
        ''' MissingManifestResourceException.
        ''' </summary>
        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("UI.Resources", GetType(Resources).Assembly)
        ''' <summary>
        ''' GetObject returns Nothing for a name that is not present, and CType passes Nothing
        ''' through. An entry of another type throws InvalidCastException here.
        ''' </summary>
        Private Function Img(name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function
        ''' <summary>
        ''' Each image property passes its key as a string literal, separate from the property name.
        ''' Renaming a property is therefore harmless, but the literal must keep matching the
        ''' resource entry.
        ''' </summary>
        Friend ReadOnly Property AddrBookIcon As Global.System.Drawing.Bitmap
            Get
                Return Img("AddrBookIcon")
            End Get
        End Property
        Friend ReadOnly Property Alert_note As Global.System.Drawing.Bitmap
            Get
                Return Img("Alert_note")
            End Get
        End Property
        Friend ReadOnly Property browse As Global.System.Drawing.Bitmap
            Get
                Return Img("browse")
            End Get
        End Property
        Friend ReadOnly Property Browse_button As Global.System.Drawing.Bitmap
            Get
                Return Img("Browse_button")
            End Get
        End Property
        Friend ReadOnly Property clear_all_16 As Global.System.Drawing.Bitmap
            Get
                Return Img("clear_all_16")
            End Get
        End Property
        Friend ReadOnly Property client_network As Global.System.Drawing.Bitmap
            Get
                Return Img("client_network")
            End Get
        End Property
        Friend ReadOnly Property clientprofile As Global.System.Drawing.Bitmap
            Get
                Return Img("clientprofile")
            End Get
        End Property
        Friend ReadOnly Property cloud_loading_32 As Global.System.Drawing.Bitmap
            Get
                Return Img("cloud_loading_32")
            End Get
        End Property
        ''' <summary>
        ''' The key must keep every underscore exactly, because ResourceManager does not ignore case
        ''' or spacing by default.
        ''' </summary>
        Friend ReadOnly Property database_2______16_x_16_x_32 As Global.System.Drawing.Bitmap
            Get
                Return Img("database_2______16_x_16_x_32")
            End Get
        End Property
        Friend ReadOnly Property DryRun As Global.System.Drawing.Bitmap
            Get
                Return Img("DryRun")
            End Get
        End Property
        Friend ReadOnly Property EllerixLogo175X43 As Global.System.Drawing.Bitmap
            Get
                Return Img("EllerixLogo175X43")
            End Get
        End Property
        Friend ReadOnly Property Exchange As Global.System.Drawing.Bitmap
            Get
                Return Img("Exchange")
            End Get
        End Property
        Friend ReadOnly Property expandallicon As Global.System.Drawing.Bitmap
            Get
                Return Img("expandallicon")
            End Get
        End Property
        Friend ReadOnly Property exportlisticon As Global.System.Drawing.Bitmap
            Get
                Return Img("exportlisticon")
            End Get
        End Property
        Friend ReadOnly Property exportrecips As Global.System.Drawing.Bitmap
            Get
                Return Img("exportrecips")
            End Get
        End Property
        Friend ReadOnly Property external_link_16 As Global.System.Drawing.Bitmap
            Get
                Return Img("external_link_16")
            End Get
        End Property
        Friend ReadOnly Property FindFolderIcon As Global.System.Drawing.Bitmap
            Get
                Return Img("FindFolderIcon")
            End Get
        End Property
        Friend ReadOnly Property folder_startup As Global.System.Drawing.Bitmap
            Get
                Return Img("folder_startup")
            End Get
        End Property
        Friend ReadOnly Property foldertreeviewicon As Global.System.Drawing.Bitmap
            Get
                Return Img("foldertreeviewicon")
            End Get
        End Property
        Friend ReadOnly Property import_selections_from_file As Global.System.Drawing.Bitmap
            Get
                Return Img("import_selections_from_file")
            End Get
        End Property
        Friend ReadOnly Property ImportfromPUF As Global.System.Drawing.Bitmap
            Get
                Return Img("ImportfromPUF")
            End Get
        End Property
        ''' <summary>
        ''' licenses_smal2l and licenses_small are separate keys, each with its own entry.
        ''' </summary>
        Friend ReadOnly Property licenses_smal2l As Global.System.Drawing.Bitmap
            Get
                Return Img("licenses_smal2l")
            End Get
        End Property
        Friend ReadOnly Property licenses_small As Global.System.Drawing.Bitmap
            Get
                Return Img("licenses_small")
            End Get
        End Property
        Friend ReadOnly Property Mail_queue As Global.System.Drawing.Bitmap
            Get
                Return Img("Mail_queue")
            End Get
        End Property
        Friend ReadOnly Property matching As Global.System.Drawing.Bitmap
            Get
                Return Img("matching")
            End Get
        End Property
        Friend ReadOnly Property migoptions As Global.System.Drawing.Bitmap
            Get
                Return Img("migoptions")
            End Get
        End Property
        Friend ReadOnly Property migrate As Global.System.Drawing.Bitmap
            Get
                Return Img("migrate")
            End Get
        End Property
        Friend ReadOnly Property MigType As Global.System.Drawing.Bitmap
            Get
                Return Img("MigType")
            End Get
        End Property
        Friend ReadOnly Property MigTypeIcon As Global.System.Drawing.Bitmap
            Get
                Return Img("MigTypeIcon")
            End Get
        End Property
        Friend ReadOnly Property NotOK16 As Global.System.Drawing.Bitmap
            Get
                Return Img("NotOK16")
            End Get
        End Property
        Friend ReadOnly Property OEM_Splash As Global.System.Drawing.Bitmap
            Get
                Return Img("OEM_Splash")
            End Get
        End Property
        Friend ReadOnly Property options As Global.System.Drawing.Bitmap
            Get
                Return Img("options")
            End Get
        End Property
        Friend ReadOnly Property RemoveALLIcon As Global.System.Drawing.Bitmap
            Get
                Return Img("RemoveALLIcon")
            End Get
        End Property
        Friend ReadOnly Property removefolericon As Global.System.Drawing.Bitmap
            Get
                Return Img("removefolericon")
            End Get
        End Property
        Friend ReadOnly Property report_button_small As Global.System.Drawing.Bitmap
            Get
                Return Img("report_button_small")
            End Get
        End Property
        Friend ReadOnly Property Right_Arrow_blue As Global.System.Drawing.Bitmap
            Get
                Return Img("Right_Arrow_blue")
            End Get
        End Property
        Friend ReadOnly Property secury______16_x_16_x_32 As Global.System.Drawing.Bitmap
            Get
                Return Img("secury______16_x_16_x_32")
            End Get
        End Property
        Friend ReadOnly Property selectall As Global.System.Drawing.Bitmap
            Get
                Return Img("selectall")
            End Get
        End Property
        Friend ReadOnly Property SelectedIconSmall As Global.System.Drawing.Bitmap
            Get
                Return Img("SelectedIconSmall")
            End Get
        End Property
        Friend ReadOnly Property Selections As Global.System.Drawing.Bitmap
            Get
                Return Img("Selections")
            End Get
        End Property
        Friend ReadOnly Property server As Global.System.Drawing.Bitmap
            Get
                Return Img("server")
            End Get
        End Property
        Friend ReadOnly Property SG As Global.System.Drawing.Bitmap
            Get
                Return Img("SG")
            End Get
        End Property
        Friend ReadOnly Property shell_script_icone_8854_96_1_ As Global.System.Drawing.Bitmap
            Get
                Return Img("shell_script_icone_8854_96_1_")
            End Get
        End Property
        Friend ReadOnly Property SourceTarget As Global.System.Drawing.Bitmap
            Get
                Return Img("SourceTarget")
            End Get
        End Property
        Friend ReadOnly Property splash_bg_640x400 As Global.System.Drawing.Bitmap
            Get
                Return Img("splash_bg_640x400")
            End Get
        End Property
        Friend ReadOnly Property targetprops As Global.System.Drawing.Bitmap
            Get
                Return Img("targetprops")
            End Get
        End Property
        Friend ReadOnly Property unknown As Global.System.Drawing.Bitmap
            Get
                Return Img("unknown")
            End Get
        End Property
        Friend ReadOnly Property UserIcon As Global.System.Drawing.Bitmap
            Get
                Return Img("UserIcon")
            End Get
        End Property
        Friend ReadOnly Property Warning_4______16_x_16_x_32 As Global.System.Drawing.Bitmap
            Get
                Return Img("Warning_4______16_x_16_x_32")
            End Get
        End Property
        Friend ReadOnly Property Welcome As Global.System.Drawing.Bitmap
            Get
                Return Img("Welcome")
            End Get
        End Property
        Friend ReadOnly Property world As Global.System.Drawing.Bitmap
            Get
                Return Img("world")
            End Get
        End Property
        ''' <summary>
        ''' This entry is cast to Icon directly rather than through Img, because a Bitmap cast would
        ''' fail on an Icon entry.
        ''' </summary>
        Friend ReadOnly Property NP_32x32 As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("NP_32x32"), Global.System.Drawing.Icon)
            End Get
        End Property
        ''' <summary>
        ''' GetString returns Nothing when the name is absent and throws InvalidOperationException
        ''' when the entry is not a string.
        ''' </summary>
        Friend ReadOnly Property AADC As String
            Get
                Return ResourceManager.GetString("AADC")
            End Get
        End Property
        Friend ReadOnly Property HTML_BODY As String
            Get
                Return ResourceManager.GetString("HTML_BODY")
            End Get
        End Property
        Friend ReadOnly Property MigratorScriptingDetail As String
            Get
                Return ResourceManager.GetString("MigratorScriptingDetail")
            End Get
        End Property
        ''' <summary>
        ''' Like every text here, this is looked up on each read, so it follows the UI culture in
        ''' effect at that moment.
        ''' </summary>
        Friend ReadOnly Property WIZARD_BACK_WARNING As String
            Get
                Return ResourceManager.GetString("WIZARD_BACK_WARNING")
            End Get
        End Property
    End Module
End Namespace
