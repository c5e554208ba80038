' Shows the Exchange servers handed to the constructor and marks which ones match the chosen
' target version, so the user can confirm before going on. The constructor builds the whole list
' once: each server gets one item, styled by comparing its detected version with the target.
' Continue is turned on as soon as any server matches, and the no-servers label is shown only if
' it is still off after the loop. Clicking Continue returns OK to the caller, and the Load handler
' only swaps the icon.
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Public Class frmTargetServerListVerify

    Public Sub New(ByVal ExchangeServers As System.Collections.ArrayList, ByVal TargetExchangeVersion As ExchangeVersions)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Empties the list first so it holds exactly the servers passed in and nothing left from
        ' design time.
        lvExchangeServers.Items.Clear()
        ' The typed loop variable casts each ArrayList element to EXServerInfo, so an element of
        ' any other type throws an InvalidCastException. An empty list adds no items and leaves
        ' Continue in its design-time state.
        For Each exchServer As EllerixADHelper.EXServerInfo In ExchangeServers
            Dim newItem As Infragistics.Win.UltraWinListView.UltraListViewItem
            ' The item is keyed by the server's LDAP path, and its shown text is set in the
            ' branches below.
            newItem = lvExchangeServers.Items.Add(exchServer.LDAPPath)
            ' A null or empty version string skips all version checks and goes to the "Version
            ' Unavailable" branch.
            If Not String.IsNullOrEmpty(exchServer.VersionInformation) Then
                ' The version tests run from 2000 up to 2019 and the first true one wins. For
                ' example, a 2010 server with target Ex2010 turns dark green and bold and enables
                ' Continue. The same server with target Ex2013 turns maroon and dimmed.
                If exchServer.ServerIs2000() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2000 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        ' Nothing in this loop turns Continue off again, so one matching server is
                        ' enough for it to stay on however many mismatches follow.
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        ' An AlphaLevel of 128 draws the item at about half opacity, which greys
                        ' out servers that do not match the target.
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2003() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2003 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2007() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2007 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2010() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2010 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2013() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2013 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2016() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2016 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                ElseIf exchServer.ServerIs2019() Then
                    If TargetExchangeVersion = ExchangeVersions.Ex2019 Then
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.DarkGreen
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        btnContinue.Enabled = True
                    Else
                        newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                        newItem.Appearance.ForeColor = Color.Maroon
                        newItem.Appearance.AlphaLevel = CType(128, Int16)
                    End If
                Else
                    ' A version string that none of the ServerIsXXXX checks recognises is shown in
                    ' blue italic and dimmed. This case never enables Continue.
                    newItem.Value = String.Format("{0} ({1})", exchServer.ServerName, exchServer.VersionInformation)
                    newItem.Appearance.ForeColor = Color.MediumBlue
                    newItem.Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.AlphaLevel = CType(128, Int16)
                End If
            Else
                ' With no version known, the server name gets a fixed note instead of a version.
                ' The item is styled like a mismatch.
                newItem.Value = String.Concat(exchServer.ServerName, " (Version Unavailable!)")
                newItem.Appearance.ForeColor = Color.Maroon
                newItem.Appearance.AlphaLevel = CType(128, Int16)
            End If
        Next

        ' Checked only after every server is processed, so the label reflects the whole list
        ' rather than the last item.
        If btnContinue.Enabled Then
            lblNoServers.Hide()
        Else
            lblNoServers.Show()
        End If

    End Sub

    ''' <summary>
    ''' Setting DialogResult ends a ShowDialog call with OK. Hiding instead of closing keeps the
    ''' instance alive, so the caller can still read it afterward.
    ''' </summary>
    Private Sub btnContinue_Click(sender As Object, e As System.EventArgs) Handles btnContinue.Click

        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Override the icon if an OEM overrides the product icon.
    ''' </summary>
    Private Sub frmTargetServerListVerify_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' When IsOem is false, the form keeps whatever icon it was designed with.
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

    End Sub
End Class
