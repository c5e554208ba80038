' Lets the user choose Exchange CAS hosts to exclude, and saves those exclusions into the CAS
' load-balancing container when the dialog closes with OK. The shared ShowDialog sets the Exchange
' version and directory container on a new form and shows it modally. The Shown handler builds a
' version-specific tree skeleton and starts Setup on a background thread. Status text from that
' thread goes through SetWaitText. GetCurrentExclusions reads the entries already marked excluded
' into Exclusion objects. After OK, ShowDialog clears every Excluded flag and rebuilds them from
' the form's _currentExclusions.
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings
Imports Ellerix.CommonClasses
Imports System.Reflection
Imports TypelessObject.ObjectLoader
Imports System.Threading
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.CommonClasses.LDAP
Imports UI.LDAP
Imports System.DirectoryServices
Imports UI.Common

Partial Public Class frmCASSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The version, the config container and the cancel flag are set before the form is shown,
    ''' because the Shown handler and background work read them. Any result other than OK is
    ''' returned without touching the directory objects.
    ''' </summary>
    Public Overloads Shared Function ShowDialog(ByVal owner As Form, ByVal config As DirectoryEntry, ByVal ExchangeVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion) As System.Windows.Forms.DialogResult
        Dim dlg As New frmCASSelector
        dlg._exVersion = ExchangeVersion
        dlg._config = GetConfigContainer(config, "")
        dlg._canceled = False
        ' This blocks until the form closes. The code below then reads _torradorSettings and
        ' _currentExclusions from the closed form instance.
        Dim result As System.Windows.Forms.DialogResult = dlg.ShowDialog(owner)
        '  Execute any delete or modify statements once the user clicks SAVE
        If result = Windows.Forms.DialogResult.OK Then
            ' Reset all excludes to false
            Dim casLoadInfo As CASLoadBalancingContainer = dlg._torradorSettings.ThisHost.CASContainer
            ' Every flag is cleared first, so only hosts still listed in _currentExclusions end up
            ' excluded. A host the user removed from the list is left with Excluded = False.
            For Each c In casLoadInfo.AllCASs
                c.Excluded = False
            Next
            For Each c In casLoadInfo.AllCASArrays
                c.Excluded = False
            Next

            '  For CAS2013, we saved certNames containers with the cas as one of the entries.
            '  For CAS2010, those objects were used with an excluded attribute set with a delete date instead.

            Select Case ExchangeVersion
                ' Certificate-name flags are cleared only for 2013, 2016 and 2019. For 2010 the
                ' certificate names keep whatever Excluded value they already had.
                Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2013, Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2016, Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2019
                    For Each c As CASCertificateName In casLoadInfo.CertificateNamesContainer.Children
                        c.Excluded = False
                    Next
            End Select

            ' Each exclusion is either deleted outright or marked excluded, depending on
            ' DeleteOnSave.
            For Each ex In dlg._currentExclusions
                ' We remove the newly added FullMigration or SmartRelink
                If ex.DeleteOnSave Then
                    ' Find and remove cas name from load balance object
                    '    object class can be either user or twoDomainName
                    Dim casToDelete As CASLoadBalancedEntry = casLoadInfo.AllCASs.FirstOrDefault(Function(c) c.Parent.Parent.Name = ex.Host AndAlso (c.objectClassContains("User") OrElse c.objectClassContains("TwoDomainName")))
                    If Not casToDelete Is Nothing Then casToDelete.Delete()

                    ' Find and Remove cas name from load balance alias object
                    Dim arrayToDelete = casLoadInfo.AllCASArrays.FirstOrDefault(Function(c) c.Parent.Parent.Name = ex.Host AndAlso c.objectClassContains("User"))
                    If Not arrayToDelete Is Nothing Then arrayToDelete.Delete()

                Else 'We remove the 2010 host info (set excluded to whatt's in other dialogs).
                    ' The lookup falls through in a fixed order: CAS entry, then array, then
                    ' certificate name. For example, a host with no User-class CAS entry but a
                    ' User-class array has only the array excluded. If neither exists, the
                    ' certificate-name child keyed by the host is tried.
                    Dim excCas As CASLoadBalancedEntry = casLoadInfo.AllCASs.FirstOrDefault(Function(c) c.Parent.Parent.Name = ex.Host AndAlso c.objectClassContains("User"))
                    If Not excCas Is Nothing Then
                        excCas.Excluded = True
                    Else
                        Dim excArray = casLoadInfo.AllCASArrays.FirstOrDefault(Function(c) c.Parent.Parent.Name = ex.Host AndAlso c.objectClassContains("User"))
                        If Not excArray Is Nothing Then
                            excArray.Excluded = True
                        Else
                            ' for Exchange 2013
                            Dim cn As CASCertificateName = casLoadInfo.CertificateNamesContainer.GetChildObject(ex.Host)
                            If Not cn Is Nothing Then
                                cn.Excluded = True
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Resets the wizard to its start panel with the searching indicator visible. It then clears
    ''' previous tree content before rebuilding the roots for the current version.
    ''' </summary>
    Private Sub frmCASSelector_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        _currentPnl = Me.pnlStart
        Me.pnlStart.BringToFront()
        Me.picSearchingAD.Show()
        Me.lblSearchingAD.Show()

        btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        btnNext.Visible = True
        btnSave.Visible = False
        btnPrev.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        ' Sites and both trees are cleared so that showing the form again does not duplicate
        ' nodes.
        Sites.Clear()
        tv2010.Nodes.Clear()
        tv2013.Nodes.Clear()

        ' 2010 fills tv2010 and labels the second branch "CAS Array Names". 2013, 2016 and 2019
        ' fill tv2013 and label it "Certificate Host Names". In every case CASs points at the
        ' children of the "Sites" node and CASArraysOrNames at the second branch's children.
        If _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2010 Then
            Dim ex2010 As UltraTreeNode = tv2010.Nodes.Add()
            ex2010.Text = "Exchange 2010"
            ex2010.Expanded = True
            Dim tsrs As UltraTreeNode = ex2010.Nodes.Add()
            tsrs.Text = "CAS Role Servers"
            ' "sites" is the key of the node whose child collection becomes CASs.
            Me.CASs = tsrs.Nodes.Add("sites", "Sites").Nodes
            CASs.ParentNode.Expanded = True
            tsrs = Nothing
            Dim tsra As UltraTreeNode = ex2010.Nodes.Add
            tsra.Text = "CAS Array Names"
            Me.CASArraysOrNames = tsra.Nodes
            tsra = Nothing
            btnChooseHost.Text = "Browse for CAS or CAS Array"
        ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2013 Then
            Dim ex2013 As UltraTreeNode = tv2013.Nodes.Add()
            ex2013.Text = "Exchange 2013"
            ex2013.Expanded = True
            Dim tsrs As UltraTreeNode = ex2013.Nodes.Add()
            tsrs.Text = "CAS Role Servers"
            Me.CASs = tsrs.Nodes.Add("sites", "Sites").Nodes
            CASs.ParentNode.Expanded = True
            tsrs = Nothing
            Dim tsra As UltraTreeNode = ex2013.Nodes.Add
            tsra.Text = "Certificate Host Names"
            Me.CASArraysOrNames = tsra.Nodes
            tsra = Nothing
            btnChooseHost.Text = "Browse for CAS or Certificate Name"
        ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2016 Then
            Dim ex2013 As UltraTreeNode = tv2013.Nodes.Add()
            ex2013.Text = "Exchange 2016"
            ex2013.Expanded = True
            Dim tsrs As UltraTreeNode = ex2013.Nodes.Add()
            tsrs.Text = "CAS Role Servers"
            Me.CASs = tsrs.Nodes.Add("sites", "Sites").Nodes
            CASs.ParentNode.Expanded = True
            tsrs = Nothing
            Dim tsra As UltraTreeNode = ex2013.Nodes.Add
            tsra.Text = "Certificate Host Names"
            Me.CASArraysOrNames = tsra.Nodes
            tsra = Nothing
            btnChooseHost.Text = "Browse for CAS or Certificate Name"
        ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2019 Then
            Dim ex2013 As UltraTreeNode = tv2013.Nodes.Add()
            ex2013.Text = "Exchange 2019"
            ex2013.Expanded = True
            Dim tsrs As UltraTreeNode = ex2013.Nodes.Add()
            tsrs.Text = "CAS Role Servers"
            Me.CASs = tsrs.Nodes.Add("sites", "Sites").Nodes
            CASs.ParentNode.Expanded = True
            tsrs = Nothing
            Dim tsra As UltraTreeNode = ex2013.Nodes.Add
            tsra.Text = "Certificate Host Names"
            Me.CASArraysOrNames = tsra.Nodes
            tsra = Nothing
            btnChooseHost.Text = "Browse for CAS or Certificate Name"
        End If

        ' Setup runs off the UI thread so the form stays responsive while it works. IsBackground
        ' stops the thread from keeping the process alive after the form closes.
        Dim setupThread As New Thread(AddressOf Setup)
        setupThread.Name = "Setup"
        setupThread.IsBackground = True
        setupThread.Start()

    End Sub

    ''' <summary>
    ''' Can be called from any thread: on a worker thread it reposts itself through BeginInvoke and
    ''' returns at once. After _canceled is set, updates are dropped.
    ''' </summary>
    Private Sub SetWaitText(ByVal text As String)
        If Not _canceled Then
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(Sub() Me.SetWaitText(text)))
            Else
                lblSearchingAD.Text = text
            End If
        End If
    End Sub

    ' This function collects all current exclusions and returns them as a list.
    Private Function GetCurrentExclusions(ByVal prod As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.ProductContainer) As List(Of Exclusion)
        Dim Exclusions As List(Of Exclusion) = New List(Of Exclusion)
        Dim casLoadInfo As CASLoadBalancingContainer = prod.ThisHost.CASContainer
        Dim u As DirObjectBase
        ' The container entry is created if it does not exist yet, so the enumerations below run
        ' against an existing container.
        If Not casLoadInfo.ldapEntry.Exists Then casLoadInfo.create()
        For Each u In casLoadInfo.AllCASs
            ' Excluded is stored as text and compared with "True". dateexcluded is parsed as
            ' ticks, so a stored "0" becomes DateTime.MinValue. The entry's parent name is passed
            ' as the site.
            If u.Settings("Excluded") = True.ToString Then
                Dim exclusion As Exclusion = New Exclusion(u.Settings("fqdn"), u.Parent.Name, New Date(CLng(u.Settings("dateexcluded"))), prod.ThisHost.Name, u.Settings("version"))
                exclusion.objectClass = u.Settings("objectClass")
                exclusion.distinguishedName = u.Settings("distinguishedName")
                Exclusions.Add(exclusion)
            End If
        Next
        ' Array entries are converted exactly like CAS entries and appended after them in the same
        ' list.
        For Each u In casLoadInfo.AllCASArrays
            If u.Settings("Excluded") = True.ToString Then
                Dim exclusion As Exclusion = New Exclusion(u.Settings("fqdn"), u.Parent.Name, New Date(CLng(u.Settings("dateexcluded"))), prod.ThisHost.Name, u.Settings("version"))
                exclusion.objectClass = u.Settings("objectClass")
                exclusion.distinguishedName = u.Settings("distinguishedName")
                Exclusions.Add(exclusion)
            End If
        Next
        ' Certificate names use the typed Excluded and DateExcluded properties rather than
        ' Settings. Each one is recorded with site "<All Sites>" and version text "Exchange 2013",
        ' whatever the actual version, and no distinguishedName is set.
        For Each certName As CASCertificateName In casLoadInfo.CertificateNamesContainer.Children
            If certName.Excluded Then
                Dim exclusion As Exclusion = New Exclusion(certName.FQDN, "<All Sites>", certName.DateExcluded, prod.ThisHost.Name, "Exchange 2013")
                exclusion.objectClass = "subjectAlternativeName"
                Exclusions.Add(exclusion)
            End If
        Next
        ' The list is empty when nothing is excluded, and it is never Nothing.
        Return Exclusions
    End Function

End Class
