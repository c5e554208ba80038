' FormMigration: the Review page's MAPI connection tests (see MapiConnectionTests) and their result rows.
Imports Infragistics.Win.UltraWinListView

Partial Public Class FormMigration

    ''' <summary>
    ''' Runs the MAPI connection tests for the source or target side, collects what they report, and
    ''' turns each result into a row in one of two result lists. CheckMapiConnections gives
    ''' MapiConnectionTests.Run two callbacks, one adding to the server list and one to the database
    ''' list. The Add methods then pass each result to AddConnectionResult with its first-column
    ''' text.
    ''' </summary>
    Private Function CheckSourceMapiConnections() As MapiConnectionResults
        Return CheckMapiConnections(True)
    End Function

    Private Function CheckTargetMapiConnections() As MapiConnectionResults
        Return CheckMapiConnections(False)
    End Function

    Private Function CheckMapiConnections(source As Boolean) As MapiConnectionResults
        Dim results As New MapiConnectionResults
        ' Me.Invoke runs the label update on the form's UI thread.
        Me.Invoke(Sub() Me.lblCurrentTask_Text = "Testing the " & If(source, "source", "target") & " MAPI connections..")
        MapiConnectionTests.Run(migrationPack, source, Sub(t, n, s, ok, err) results.ServerList.Add(New MapiConnectionResults.Info(t, n, s, ok, err)),
                                Sub(t, n, s, ok, err) results.DBList.Add(New MapiConnectionResults.Info(t, n, s, ok, err)))
        Return results
    End Function

    Private Sub AddMapiSourceServerConnectionResults(server As MapiConnectionResults.Info)
        AddConnectionResult(lvServerConnectionTestResults, server, "Source " & server.Type)
    End Sub

    Private Sub AddMapiSourceDBConnectionResults(db As MapiConnectionResults.Info)
        AddConnectionResult(lvDatabaseConnectionTestResults, db, db.Name)
    End Sub

    Private Sub AddMapiDestServerConnectionResults(server As MapiConnectionResults.Info)
        AddConnectionResult(lvServerConnectionTestResults, server, "Target " & server.Type)
    End Sub

    Private Sub AddMapiDestDBConnectionResults(db As MapiConnectionResults.Info)
        AddConnectionResult(lvDatabaseConnectionTestResults, db, db.Name)
    End Sub

    Private Sub AddConnectionResult(list As UltraListView, info As MapiConnectionResults.Info, mainValue As String)
        Dim item = list.Items.Add(info.Name)
        item.Value = mainValue
        ' Only server rows fill the name column, because database rows already show the name as
        ' their main value.
        If list Is lvServerConnectionTestResults Then item.SubItems("name").Value = info.Name
        item.SubItems("site").Value = info.Site
        ' On success the row gets no icon and the text "OK". On failure it gets the NotOK16 icon
        ' and the error text.
        item.SubItems("success").Value = If(info.Success, Nothing, My.Resources.NotOK16)
        item.SubItems("errortext").Value = If(info.Success, "OK", info.ErrorText)
    End Sub

End Class
