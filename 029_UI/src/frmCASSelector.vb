' Releases the form's owned objects when it is disposed, and declares the fields they live in: a
' current panel, solution settings, a directory entry, two tree node collections and a shared
' lookup of SANinfo values. Dispose frees each non-Nothing field and clears it, then always hands
' off to the base form.
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings
Imports System.DirectoryServices
Imports Migration.Common.UI.Wizards
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports System.Security.Cryptography.X509Certificates
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.TORRADORCommon.DomainObjects
Imports ExchangeDelegatesProcessor
Imports Ellerix.TORRADORCommon.Utilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCASSelector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned objects are released only on an explicit Dispose call; when disposing is False
            ' the method goes straight to the base.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                ' Each field is set to Nothing after disposal, so a repeated Dispose call skips
                ' it.
                If Not _currentPnl Is Nothing Then
                    _currentPnl.Dispose()
                    _currentPnl = Nothing
                End If

                If Not _settings Is Nothing Then
                    _settings.Dispose()
                    _settings = Nothing
                End If

                If Not _config Is Nothing Then
                    _config.Dispose()
                    _config = Nothing
                End If

                If Not CASs Is Nothing Then
                    CASs.Dispose()
                    CASs = Nothing
                End If
                If Not CASArraysOrNames Is Nothing Then
                    CASArraysOrNames.Dispose()
                    CASArraysOrNames = Nothing
                End If

            End If
        Finally
            ' Runs in Finally, so the base form is disposed even if releasing one of the fields
            ' above throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private _canceled As Boolean
    Private _currentPnl As ComponentFactory.Krypton.Toolkit.KryptonPanel = Nothing
    Private _torradorSettings As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.ProductContainer
    Private _settings As SolutionSettings
    Private _config As DirectoryEntry
    Dim _exVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion
    Private CASs As TreeNodesCollection
    Private CASArraysOrNames As TreeNodesCollection

    ''' <summary>
    ''' Shared by every instance and never cleared in Dispose; keys ignore case, so "Cas01" and
    ''' "CAS01" reach the same entry.
    ''' </summary>
    Private Shared ReadOnly _previousSANs As New Dictionary(Of String, SANinfo)(StringComparer.OrdinalIgnoreCase)

End Class
