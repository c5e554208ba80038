' Declares the per-instance state of a designer-generated partial form: status flags, script
' parameter collections, PowerShell helper instances, Exchange server and database lists, account
' picker forms, in-memory streams, a worker thread, and a native LoadLibrary entry point from
' kernel32.
Imports System.Threading
Imports System.IO
Imports Infragistics.Win.UltraWinTabControl
Imports Ellerix.Classes.ADObjectBrowser
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ScriptPickerControl As PowershellScriptingConfigurator.ctlScriptPicker
    Friend WithEvents KryptonLinkLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel


    ''' <summary>
    ''' Both flags start as False, as Visual Basic initializes Boolean fields, until code sets them.
    ''' </summary>
    Private cancelMapiTests As Boolean
    Private connectingResultsReviewed As Boolean

    Private smtpNamespaceOpt As SmtpNamespaceOptions

    Private langReader As Ellerix.TORRADORCommon.DomainObjects.LanguageSettings

    Private languageMapFile As MemoryStream

    Private autoScanDone As Boolean


    Private preScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private postScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private finalizeScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private PreBatchScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection

    Private languageSettings As Ellerix.TORRADORCommon.DomainObjects.LanguageSettings


    Private licCount As String

    Private _Exchange2010OrHigherPowerShellInstance As PowerShellHelper
    Private _SourceExchange2010OrHigherPowerShellInstance As PowerShellHelper

    Private _Exchange2010Servers As List(Of EX2010Server)
    Private _Exchange2010Databases As List(Of Ex2010Database)

    Private sourceBrowser As frmAccountPicker
    Private targetBrowser As frmAccountPicker


    Private _DefaultUISettingsConFig As MemoryStream


    Private _office365Domains As List(Of Ellerix.MSOL.MSOLDomain)



    ''' <summary>
    ''' With CharSet Auto this binds to LoadLibraryW on Unicode Windows; VBByRefStr passes the
    ''' string by reference, and SetLastError keeps the Win32 error for Marshal.GetLastWin32Error
    ''' when the call returns IntPtr.Zero.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="LoadLibrary", _
        CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Private Shared Function LoadLibrary( _
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
        ByRef libName As String) As IntPtr
    End Function


    Private thMapiTests As Thread

    ''' <summary>
    ''' Holds DateTime.MinValue until assigned, so an elapsed-time calculation made before
    ''' assignment yields a very large span.
    ''' </summary>
    Private Office365DataStartTime As DateTime


End Class
