' A modal dialog that hosts a storage-group browser control. The caller sets the connection
' properties (domain controller, domain, credentials, LDAP port, target version) before showing
' it, and the first Load passes them to the browser's InitializeBrowser. The browser's
' SelectionMade and UserCanceled events then close the dialog. On a selection, the chosen store,
' group, mail store, server and server info are copied into fields, and the caller reads them back
' through Store, Group, MailStore, Server and Exserver after an OK result.
#Region " Imports "

Imports System.Net.Mail

Imports ComponentFactory.Krypton.Toolkit

Imports Migration.Common
Imports Migration.Common.Log_Operations_Logging
Imports Migration.Common.Parser

Imports Ellerix.TORRADORCommon.EllerixADHelperClass

#End Region

Public Class FormStorageBrowse

#Region "private members"
    Private oStartingPath As String = String.Empty

#End Region

#Region "Object Methods"

#Region "Properties and Browser Events"

    ''' <summary>
    ''' Set after the first Load so that InitializeBrowser is not called again.
    ''' </summary>
    Dim FormInitialized As Boolean = False

    Private SelectedObjectDN As String

    Private AllowContainerSelection As Boolean = False
    Private oLDAPPort As Integer

    Private oStore As EllerixADHelper.EXStore
    Private oServer As String
    Private oGroup As String
    Private oMailStore As String

    Private oDomainController As String = String.Empty
    Private oDomain As String = String.Empty

    Private oUserName As String = String.Empty
    Private oPassword As String = String.Empty
    Private _Exserver As EllerixADHelper.EXServerInfo = Nothing
    Private _targetVersion As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property Exserver() As EllerixADHelper.EXServerInfo
        Get
            Return _Exserver
        End Get
    End Property

    Public Property TargetVersion() As String
        Get
            Return _targetVersion
        End Get
        Set(ByVal value As String)
            _targetVersion = value
        End Set
    End Property


    Property Store() As EllerixADHelper.EXStore
        Get
            Return oStore
        End Get
        Set(ByVal value As EllerixADHelper.EXStore)
            oStore = value
        End Set
    End Property

    Property Server() As String
        Get
            Return oServer
        End Get
        Set(ByVal value As String)
            oServer = value
        End Set
    End Property

    Property Group() As String
        Get
            Return oGroup
        End Get
        Set(ByVal value As String)
            oGroup = value
        End Set
    End Property

    Property MailStore() As String
        Get
            Return oMailStore
        End Get
        Set(ByVal value As String)
            oMailStore = value
        End Set
    End Property


    Property DomainController() As String
        Get
            Return oDomainController
        End Get
        Set(ByVal value As String)
            oDomainController = value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return oDomain
        End Get
        Set(ByVal value As String)
            oDomain = value
        End Set
    End Property

    Property UserName() As String
        Get
            Return oUserName
        End Get
        Set(ByVal value As String)
            oUserName = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return oPassword
        End Get
        Set(ByVal value As String)
            oPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The property is a String over an Integer field, so the setter converts implicitly and a
    ''' non-numeric value throws there; Load converts it back with CInt.
    ''' </summary>
    Public Property LdapPort() As String
        Get
            Return oLDAPPort
        End Get
        Set(ByVal value As String)
            oLDAPPort = value
        End Set
    End Property

    Private Sub FormStorageBrowse_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' OEM builds replace the form icon before the browser is set up.
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

        If FormInitialized = False Then

            Dim previousCursor As Cursor
            previousCursor = Cursor.Current
            ' If initialization fails, the message is shown and the result is set to Cancel, which
            ' closes a modally shown dialog; FormInitialized is still set afterwards.
            Try
                Me.Cursor = Cursors.WaitCursor

                EllerixADStorageGroupBrowser1.InitializeBrowser(DomainController, _targetVersion, CInt(LdapPort), Domain, UserName, Password)
            Catch ex As Exception
                MsgBox(ex.Message.ToString)
                Me.DialogResult = DialogResult.Cancel

            Finally
                ' Restores the cursor captured before the wait cursor, whether initialization
                ' succeeded or threw.
                Me.Cursor = previousCursor
            End Try
            FormInitialized = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the browser's current selection into the fields behind the read-back properties, then
    ''' sets OK to close the dialog. Any exception, including one from casting Owner to
    ''' FormMigration, is shown with a message box and a beep, and the dialog stays open.
    ''' </summary>
    Private Sub EllerixADStorageGroupBrowser1_SelectionMade() Handles EllerixADStorageGroupBrowser1.SelectionMade
        Try
            Dim parentForm As FormMigration = CType(Owner, FormMigration)

            oStore = EllerixADStorageGroupBrowser1.SelectedMailboxStore
            oGroup = EllerixADStorageGroupBrowser1.SelectedGroup
            oMailStore = EllerixADStorageGroupBrowser1.SelectedStore
            oServer = EllerixADStorageGroupBrowser1.SelectedServer

            _Exserver = EllerixADStorageGroupBrowser1.ExServerInfo

            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MsgBox(ex.Message)
            Beep()
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling here leaves the selection fields holding whatever values they had before.
    ''' </summary>
    Private Sub EllerixADStorageGroupBrowser1_UserCanceled() Handles EllerixADStorageGroupBrowser1.UserCanceled

        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

#End Region

End Class
