Imports Microsoft.Win32

Imports Microsoft.VisualBasic.FileIO


Imports System.Runtime.CompilerServices
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Net.Mail

Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Utility
Imports UI.GAL

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTabControl
Imports System.ComponentModel.Design
Imports Infragistics.Win.UltraWinExplorerBar
Imports ExchangeDelegatesProcessor
Imports Infragistics.Win.UltraWinListView
Imports System.Net.NetworkInformation
Imports Migration.Common.Interfaces


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

End Class
