' Holds the line patterns and constructor of a Krypton-styled profile configuration form. Each
' Regex recognises one "key = value" line of a settings text, ignoring case. Multiline makes ^ and
' $ anchor at each line, so one pattern can be run against the whole text. The value is captured
' in the named group "val"; the script lines use "wait", "script" and "params" instead. All of
' these are fields with initializers, so they are built before New runs InitializeComponent.
Option Explicit On
Option Infer Off
Imports ComponentFactory.Krypton.Toolkit
Imports System.Text.RegularExpressions

Imports Ellerix.Common.ExchangeMigration
Partial Public Class frmProfConfig
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Class Vars"
    ''' <summary>
    ''' A single parameters form is created along with this form and kept for as long as it lives.
    ''' </summary>
    Private frmParams As New frmScriptParameters
    ''' <summary>
    ''' The range [ -ÿ] runs from the space character up to U+00FF, so the value cannot cross a line
    ''' break. Because that range includes the space character, trailing spaces stay inside "val",
    ''' while a trailing carriage return is left to \s*.
    ''' </summary>
    Private rxPUF As New Regex("^puffile\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' Adding the RegexOptions values acts like Or here, because each option is a separate bit.
    ''' </summary>
    Private rxShowDialog As New Regex("^showdialog\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The value is one of three words, and "default" is one of them. Anything else makes the line
    ''' fail to match as a whole.
    ''' </summary>
    Private rxRPCEncryption As New Regex("^enablerpcencryption\s*=\s*(?<val>yes|no|default)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxMapiAuthAnon As New Regex("^mapiauthanon\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxDialogText As New Regex("^dialogtext\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxDialogBitmap As New Regex("^dialogbitmap\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxRenameProfile As New Regex("^renameprofileafterupdate\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' Alternatives are tried in order under IgnoreCase, so "forceon" matches ForceOn. Since every
    ''' alternative must be followed by \s*$, a value such as "ForceOnX" does not match.
    ''' </summary>
    Private rxCachedMode As New Regex("^cachedmode\s*=\s*(?<val>PreserveExisting|ForceOn|ForceOff|ForceRemove)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxcachedModeDownloadOption As New Regex("^cachedModeDownloadOption\s*=\s*(?<val>Default|Full|HeadersOnly|HeadersThenFull)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxcachedModePFFavs As New Regex("^cachedModePFFavs\s*=\s*(?<val>DEFAULT|YES|NO)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxpstReconnectLoc As New Regex("^pstReconnectLoc\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxpstReconnectCopyLocal As New Regex("^pstReconnectCopyLocal\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxlogpath As New Regex("^logpath\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxGetMailboxDetails As New Regex("^GetMailboxDetails\s*=\s*(?<val>0|1)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The value is one to four digits, which allows 0 through 9999. A fifth digit, a sign or a
    ''' decimal point makes the line fail.
    ''' </summary>
    Private rxGetMailboxDetailsTimeout As New Regex("^GetMailboxDetailsTimeout\s*=\s*(?<val>[0-9]{1,4})\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxROHUpdateMode As New Regex("^ROHUpdateMode\s*=\s*(?<val>FORCEROH|FORCESTANDARD|ONLYIFROH|SKIPIFROH)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxUseRPConHTTPS As New Regex("^UseRPConHTTPS\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxExchangeProxyServer As New Regex("^ExchangeProxyServer\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxUseSSLonly As New Regex("^UseSSLonly\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxAuthenticatePrincipalName As New Regex("^AuthenticatePrincipalName\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxExchangePrincipalName As New Regex("^ExchangePrincipalName\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxHttpFirstOnFast As New Regex("^HttpFirstOnFast\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxHttpFirstOnSlow As New Regex("^HttpFirstOnSlow\s*=\s*(?<val>yes|no)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxProxyAuthStyle As New Regex("^ProxyAuthStyle\s*=\s*(?<val>ntlm|basic|negotiate)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxDoMapiBackup As New Regex("^DoMapiBackup\s*=\s*(?<val>[01])\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxDoRegistryBackup As New Regex("^DoRegistryBackup\s*=\s*(?<val>[01])\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The value may contain only letters, spaces and semicolons, for example "abc; def". Any digit
    ''' or other punctuation rejects the whole line.
    ''' </summary>
    Private rxRemoveServices As New Regex("^servicesToRemove\s*=\s*(?<val>[a-z ;]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The script field excludes "|" and so ends at the second pipe. The params field may itself
    ''' contain pipes. All three fields must be present, for example "WAIT | run.cmd | -x".
    ''' </summary>
    Private rxPreScript As New Regex("^preMigrationScript\s*=\s*(?<wait>WAIT|NOWAIT)\s*\|\s*(?<script>[^|]+)\s*\|\s*(?<params>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxPostScript As New Regex("^postMigrationScript\s*=\s*(?<wait>WAIT|NOWAIT)\s*\|\s*(?<script>[^|]+)\s*\|\s*(?<params>[ -ÿ]+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The first character must come from the set, and ".+" needs at least one more character after
    ''' it. A single-character value therefore never matches.
    ''' </summary>
    Private rxOSTSlider2013 As New Regex("^cachedmodesyncage2013\s*=\s*(?<val>[12369otsn].+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxOSTSlider2016 As New Regex("^cachedmodesyncage2016\s*=\s*(?<val>[12369otsn].+)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' Only the first character is checked against the set, and ".*" allows any further characters, so
    ''' "yes", "true" or "no" match and so does a lone "1", "0", "y" or "n".
    ''' </summary>
    Private rxOSTSliderPreserveSetting As New Regex("^cachedmodesyncagepreserveexisting\s*=\s*(?<val>[tfyn10o-].*)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' Same value rule as the sync-age preserve setting: first character from the set, any
    ''' characters after it.
    ''' </summary>
    Private rxOutlookRunningSkipUpdate As New Regex("^skipupdateifoutlookrunning\s*=\s*(?<val>[tfyn10o-].*)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' Uses the same value rule as the other Outlook-running flags: the first character comes from
    ''' the set, and anything may follow.
    ''' </summary>
    Private rxOutlookRunningForceClose As New Regex("^forcecloseoutlook\s*=\s*(?<val>[tfyn10o-].*)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxOutlookRunningPromptClose As New Regex("^promptcloseoutlook\s*=\s*(?<val>[tfyn10o-].*)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The delay is limited to four digits, so it can be at most 9999 seconds.
    ''' </summary>
    Private rxOutlookRunningPromptDelay As New Regex("^forcecloseoutlookafterpromptdelayseconds\s*=\s*(?<val>[0-9]{1,4})\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    Private rxOutlookRunningReopen As New Regex("^reopenoutlookafterclose\s*=\s*(?<val>[tfyn10o-].*)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The lazy ".+?" before \s*$ leaves trailing whitespace out of "val". The fields that use [
    ''' -ÿ]+ keep it.
    ''' </summary>
    Private rxOL2016AutoDiscover As New Regex("^TargetAutoDiscoverURL\s*=\s*(?<val>.+?)\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)
    ''' <summary>
    ''' The value must be 32 to 36 hex digits or hyphens, so a GUID is accepted with or without its
    ''' hyphens. A GUID wrapped in braces is rejected.
    ''' </summary>
    Private rxSourceEnvironmentGuid As New Regex("^SourceEnvironmentGuid\s*=\s*(?<val>[a-f0-9-]{32,36})\s*$", RegexOptions.Compiled + RegexOptions.IgnoreCase + RegexOptions.Multiline)

    ''' <summary>
    ''' Starts as False for each new instance of the form.
    ''' </summary>
    Private _DontPromptClose As Boolean = False

#End Region

    ''' <summary>
    ''' Field initializers have already run by this point, so every pattern exists before the
    ''' designer controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
