''' <summary>
''' Each property reads and writes the SettingNames member of its own name and passes its default to
''' GetValue. Adding a setting means adding a member to the enum and a matching property below.
''' </summary>
Public Class MapiSettings
    Inherits SettingsManager.UserAssemblyProductSettings

    Public Enum SettingNames
        AutoDiscoverSaveResultsFilePath
        AutoDiscoverSaveResults
        AutoDiscoverAllowRedirect
        AutoDiscoverUrlRootPath
        AutoDiscoverUrlForOffice365
        OutlookAnywhereOffice365ProxyServer
        CopyItemsTotalDelayMsBeforeFail
        CopyItemsRetryDelayIncreaseFactor
        CopyItemsRetryDelayMS
        ModernAuthAutoDiscoverHostsPattern
    End Enum

    ''' <summary>[SAVED SETTING]: 
    ''' When copying items and one item fails, it will retry.  This is the number of milliseconds it will add to the total milliseconds before failing.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("CopyItemsRetryDelayMS", 1000) ' 1 second
    '''       
    '''       'get the ticks from the settings applying the default value of 1000-ticks (1 second)
    '''       dim CopyItemsRetryDelayMS as integer = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of Integer)</see>("CopyItemsRetryDelayMS",1000) 'the value will be 1000 (1 second)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The number of milliseconds to wait between retrying the failed copy.  The default is 500 milliseconds or 1/2 second.</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("CopyItemsRetryDelayMS")</code></remarks>
    Public Property CopyItemsRetryDelayMS As Integer
        Get
            ' The default is 500 milliseconds, half a second.
            Return GetValue(Of Integer)(SettingNames.CopyItemsRetryDelayMS, 500)
        End Get
        Set(value As Integer)
            SetValue(SettingNames.CopyItemsRetryDelayMS, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When copying items and one item fails, it will retry.  This is the increasing factor that will multiply the current delay by before trying again. In this case 1.2, will the original wait time by 20%. Unlimited times until the  <see cref="CopyItemsTotalDelayMsBeforeFail">total delay before fail</see> value is reached.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("CopyItemsRetryDelayIncreaseFactor", 1.9) ' Double the wait-time (100%)
    '''       
    '''       'get the ticks from the settings applying the default value of 1000-ticks (1 second)
    '''       dim CopyItemsRetryDelayIncreaseFactor as double = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of double)</see>("CopyItemsRetryDelayIncreaseFactor",1.2) 'the value will be 1.2 (120%)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The factor to use to increase the retry delay by an exponentially.  The default is 1.2 or 120% of the current wait time.</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("CopyItemsRetryDelayIncreaseFactor")</code></remarks>
    Public Property CopyItemsRetryDelayIncreaseFactor As Single
        Get
            ' The value is read as a Double and narrowed to the Single return type, so the default
            ' 1.2 comes back as the nearest Single, about 1.20000005.
            Return GetValue(Of Double)(SettingNames.CopyItemsRetryDelayIncreaseFactor, 1.2)
        End Get
        Set(value As Single)
            SetValue(SettingNames.CopyItemsRetryDelayIncreaseFactor, CDbl(value))
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When copying items and one item fails, it will retry.  This is maximum amount of time in milliseconds to try to copy the item before it fails and
    ''' tries to move on without raising the error.  YOu can specifyes
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("CopyItemsTotalDelayMsBeforeFail", 1000) ' 1 second
    '''       
    '''       'get the ticks from the settings applying the default value of 1000-ticks (1 second)
    '''       dim CopyItemsTotalDelayMsBeforeFail as integer = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of Integer)</see>("CopyItemsTotalDelayMsBeforeFail",1000) 'the value will be 1000 (1 second)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The total number of milliseconds to try to copy an item and total time it takes before it fails with an
    ''' error from Mapi.  The default is 20000 milliseconds or 20-seconds.</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("CopyItemsTotalDelayMsBeforeFail")</code></remarks>
    Public Property CopyItemsTotalDelayMsBeforeFail As Integer
        Get
            ' The default is 20000 milliseconds, 20 seconds.
            Return GetValue(Of Integer)(SettingNames.CopyItemsTotalDelayMsBeforeFail, 20000)
        End Get
        Set(value As Integer)
            SetValue(SettingNames.CopyItemsTotalDelayMsBeforeFail, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When connecting via Exchange Web Services, here you can specify the host FQDN that outlook services (http post for Outlook Anywhere) proxy uses. 
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("OutlookAnywhereOffice365ProxyServer", "outlook.office365.us") ' GCC High
    '''       
    '''       'get the ticks from the settings applying the default value of outlook.office365.com (Office365 Worldwide)
    '''       dim OutlookAnywhereOffice365ProxyServer as string = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of String)</see>("OutlookAnywhereOffice365ProxyServer", "outlook.office365.com") 'the value will be outlook.office365.us (GCC High)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The FQDN of the outlook proxy server.  The default is <code>outlook.office365.com</code></returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("OutlookAnywhereOffice365ProxyServer")</code></remarks>
    Public Property OutlookAnywhereOffice365ProxyServer As String
        Get
            ' The default is the worldwide host outlook.office365.com.
            Return GetValue(Of String)(SettingNames.OutlookAnywhereOffice365ProxyServer, "outlook.office365.com")
        End Get
        Set(value As String)
            SetValue(SettingNames.OutlookAnywhereOffice365ProxyServer, value)
        End Set
    End Property
    ''' <summary>[SAVED SETTING]: 
    ''' When auto discovering using exchange auto discover, you can specify a particular auto discover endpoint to use.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("AutoDiscoverUrlForOffice365", "https://autodiscover-s.outlook.com/autodiscover/autodiscover.xml") ' Default Worldwide Office365 url
    '''       
    '''       'get the ticks from the settings applying the default value of
    '''       dim AutoDiscoverUrlForOffice365 as string = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of String)</see>("AutoDiscoverUrlForOffice365", "https://autodiscover-s.outlook.com/autodiscover/autodiscover.xml") 'the value will be <code>https://autodiscover-s.outlook.com/autodiscover/autodiscover.xml</code> (Default Worldwide Office365 Autodiscover Endpoint)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The exchange auto discovery url.  The default is <code>https://autodiscover-s.outlook.com/autodiscover/autodiscover.xml</code></returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("AutoDiscoverUrlForOffice365")</code></remarks>
    Public Property AutoDiscoverUrlForOffice365 As String
        Get
            ' The default is the worldwide autodiscover endpoint.
            Return GetValue(Of String)(SettingNames.AutoDiscoverUrlForOffice365, "https://autodiscover-s.outlook.com/autodiscover/autodiscover.xml")
        End Get
        Set(value As String)
            SetValue(SettingNames.AutoDiscoverUrlForOffice365, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When auto discovering using exchange auto discover, you can specify hosts pattern to trigger use of modern auth in the path of the autodiscover xml.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("ModernAuthAutoDiscoverHostsPattern", "outlook\.office365\.com|outlook\.office365\.us|autodiscover\.outlook\.com|autodiscover\.outlook\.us|autodiscover-s\.outlook\.com|autodiscover-s\.outlook\.us") ' Default Worldwide Office365 url
    '''       
    '''       'get the ticks from the settings applying the default value of
    '''       dim ModernAuthAutoDiscoverHostsPattern as string = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of String)</see>("ModernAuthAutoDiscoverHostsPattern", "outlook\.office365\.com|outlook\.office365\.us|autodiscover\.outlook\.com|autodiscover\.outlook\.us|autodiscover-s\.outlook\.com|autodiscover-s\.outlook\.us") 'the value will be <code> outlook\.office365\.com|outlook\.office365\.us|autodiscover\.outlook\.com|autodiscover\.outlook\.us|autodiscover-s\.outlook\.com|autodiscover-s\.outlook\.us</code> (Default Worldwide Office365 Autodiscover Endpoint)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The regular expression pattern of the hosts that use modern auth.  The default is <code>outlook\.office365\.com|outlook\.office365\.us|autodiscover\.outlook\.com|autodiscover\.outlook\.us|autodiscover-s\.outlook\.com|autodiscover-s\.outlook\.us</code></returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("ModernAuthAutoDiscoverHostsPattern")</code></remarks>
    Public Property ModernAuthAutoDiscoverHostsPattern As String
        Get
            ' This is a regular expression: dots are escaped and | separates alternatives. The
            ' default covers the .com and .us forms of three hosts, six alternatives in all.
            Dim pattern As String = GetValue(Of String)(SettingNames.ModernAuthAutoDiscoverHostsPattern, "outlook\.office365\.com|outlook\.office365\.us|autodiscover\.outlook\.com|autodiscover\.outlook\.us|autodiscover-s\.outlook\.com|autodiscover-s\.outlook\.us")

            ' A stored value equal to exactly this string is replaced by the broader pattern below
            ' and written back, so reading this property can change a saved setting. After the
            ' write the stored value no longer matches, so the rewrite happens once. Any other
            ' stored value is returned unchanged.
            If pattern = "outlook\.office365\.com|autodiscover\.outlook\.com|autodiscover-s\.outlook\com" Then
                ' Each non-capturing group lets one host accept .com, .us, .de or .cn. For
                ' example, autodiscover-s.outlook.de matches.
                pattern = "outlook\.office365\.(?:com|us|de|cn)|autodiscover\.outlook\.(?:com|us|de|cn)|autodiscover-s\.outlook\.(?:com|us|de|cn)"
                SetValue(SettingNames.ModernAuthAutoDiscoverHostsPattern, pattern)
            End If

            Return pattern
        End Get
        Set(value As String)
            SetValue(SettingNames.ModernAuthAutoDiscoverHostsPattern, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When auto discovering using exchange auto discover, you can specify the root path of the auto discover endpoint.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("AutoDiscoverUrlRootPath", "/autodiscover/autodiscover.xml")
    '''       
    '''       'get the value from the settings applying the default value
    '''       dim AutoDiscoverUrlRootPath as string = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of String)</see>("AutoDiscoverUrlRootPath", "/autodiscover/autodiscover.xml")
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The exchange auto discovery root path.  The default is <code>/autodiscover/autodiscover.xml</code></returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("AutoDiscoverUrlRootPath")</code></remarks>
    Public Property AutoDiscoverUrlRootPath As String
        Get
            ' The default root path is /autodiscover/autodiscover.xml.
            Return GetValue(Of String)(SettingNames.AutoDiscoverUrlRootPath, "/autodiscover/autodiscover.xml")
        End Get
        Set(value As String)
            SetValue(SettingNames.AutoDiscoverUrlRootPath, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' When auto discovering using exchange auto discover, you can specify if redirects are allowed.
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("AutoDiscoverAllowRedirect", True)
    '''       
    '''       'get the value from the settings applying the default value
    '''       dim AutoDiscoverAllowRedirect as boolean = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of Boolean)</see>("AutoDiscoverAllowRedirect", True)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>True or False.  Default is true</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("AutoDiscoverAllowRedirect")</code></remarks>
    Public Property AutoDiscoverAllowRedirect As Boolean
        Get
            ' Redirects are allowed unless set otherwise.
            Return GetValue(Of Boolean)(SettingNames.AutoDiscoverAllowRedirect, True)
        End Get
        Set(value As Boolean)
            SetValue(SettingNames.AutoDiscoverAllowRedirect, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' Specify if auto discover results should be saved
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("AutoDiscoverSaveResults", True)
    '''       
    '''       'get the ticks from the settings applying the default value of
    '''       dim AutoDiscoverSaveResults as boolean = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of Boolean)</see>("AutoDiscoverSaveResults", False)
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>True or False.  Default is false</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("AutoDiscoverSaveResults")</code></remarks>
    Public Property AutoDiscoverSaveResults As Boolean
        Get
            ' Off by default.
            Return GetValue(Of Boolean)(SettingNames.AutoDiscoverSaveResults, False)
        End Get
        Set(value As Boolean)
            SetValue(SettingNames.AutoDiscoverSaveResults, value)
        End Set
    End Property

    ''' <summary>[SAVED SETTING]: 
    ''' Specify the folder where auto discover results are saved
    ''' <code>
    '''   Imports Mapi.NET
    '''   
    '''   Sub Main()
    '''       'set the value
    '''       <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("AutoDiscoverSaveResultsFilePath", "C:\temp")
    '''       
    '''       'get the ticks from the settings applying the default value of
    '''       dim AutoDiscoverSaveResultsFilePath as string = <see cref="Utils.Settings.GetValue(Of T)(String,T)">Settings.GetValue(Of String)</see>("AutoDiscoverSaveResultsFilePath", Path.Combine(Environ("LOCALAPPDATA"), "Ellerix\AutoDiscoverResults")
    '''   End Sub
    '''   
    '''</code>
    ''' </summary>
    ''' <returns>The folder path.  Default is the AutoDiscoverResults folder in the local app data</returns>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("AutoDiscoverSaveResultsFilePath")</code></remarks>
    Public Property AutoDiscoverSaveResultsFilePath As String
        Get
            ' The default is a subfolder of the folder named by the LOCALAPPDATA environment
            ' variable.
            Dim FilePath As String = GetValue(Of String)(SettingNames.AutoDiscoverSaveResultsFilePath, IO.Path.Combine(Environ("LOCALAPPDATA"), "Ellerix\AutoDiscoverResults"))

            'Try to create folder if missing
            If Not IO.Directory.Exists(FilePath) Then
                ' Creation errors are swallowed, so the returned path may still not exist or may
                ' not be writable, and callers that write there must handle that. The existence
                ' check and creation attempt repeat on every read.
                Try
                    IO.Directory.CreateDirectory(FilePath)
                Catch ex As Exception
                End Try
            End If

            Return FilePath
        End Get
        Set(value As String)
            ' Blank or whitespace input stores the default folder instead, so this setter never
            ' saves an empty path.
            If String.IsNullOrWhiteSpace(value) Then
                value = IO.Path.Combine(Environ("LOCALAPPDATA"), "Ellerix\AutoDiscoverResults")
            End If
            SetValue(SettingNames.AutoDiscoverSaveResultsFilePath, value)
        End Set
    End Property

End Class
