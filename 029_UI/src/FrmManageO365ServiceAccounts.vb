' FrmManageO365ServiceAccounts: shows the Office 365 service accounts of the light wizard's tenant and lets the user drop some from the batch.
Imports Ellerix.TORRADORCommon.DomainObjects

Public Class FrmManageO365ServiceAccounts
    Inherits SimpleDialog
    ''' <summary>
    ''' The setter adds one row per account, every row starting checked, so row i stands for
    ''' _accounts(i). CheckOnClick toggles a box on the first click instead of first selecting the
    ''' row.
    ''' </summary>
    Private ReadOnly lstAccounts As CheckedListBox = AddRow("Service accounts used", New CheckedListBox With {.Height = 200, .CheckOnClick = True})
    ''' <summary>
    ''' This holds the caller's list itself, not a copy. Accept edits it in place, so the caller
    ''' sees the removals through its own reference.
    ''' </summary>
    Private _accounts As List(Of EllerixOffice365ServiceAccount)
    Public Property Proxy As Ellerix.MSOL.PowershellProxyInstance
    Public Property Office365Helper As Office365Helper
    Public Property DefaultDomain As String
    Public Property WorkstationGUID As Guid

    Public Sub New()
        MyBase.New("Office 365 service accounts")
    End Sub

    Public Property ServiceAccounts As List(Of EllerixOffice365ServiceAccount)
        Get
            Return _accounts
        End Get
        Set(value As List(Of EllerixOffice365ServiceAccount))
            _accounts = value
            ' Clearing first keeps a second assignment from appending to the old rows. Rows are
            ' then added in list order so positions keep matching _accounts.
            lstAccounts.Items.Clear()
            For Each a In value
                lstAccounts.Items.Add(a.DispalyName & " <" & a.UPN & ">", True)
            Next
        End Set
    End Property

    Protected Overrides Function Accept() As Boolean
        ' Checked rows map back to accounts by position. For example, with three accounts and the
        ' middle one unchecked, the indices are 0 and 2, so the first and third are kept.
        ' ServiceAccounts must be set before OK is pressed.
        Dim keep = lstAccounts.CheckedIndices.Cast(Of Integer).Select(Function(i) _accounts(i)).ToList
        ' keep is already built by ToList, so clearing _accounts does not empty the selection
        ' being copied back.
        _accounts.Clear() : _accounts.AddRange(keep)
        Return True
    End Function
End Class
