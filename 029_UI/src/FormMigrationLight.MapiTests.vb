' FormMigrationLight: the Review page's MAPI connection tests (see MapiConnectionTests).
Partial Public Class FormMigrationLight

    Private Delegate Sub EmptyDelegate()

    Private Function CheckSourceMapiConnections() As MapiConnectionResults
        Return CheckMapiConnections(True)
    End Function

    Private Function CheckTargetMapiConnections() As MapiConnectionResults
        Return CheckMapiConnections(False)
    End Function

    ''' <summary>
    ''' The source flag selects which side is tested: True for the source environment, False for the
    ''' target.
    ''' </summary>
    Private Function CheckMapiConnections(source As Boolean) As MapiConnectionResults
        Dim results As New MapiConnectionResults
        ' Run passes each result it reports through one of two callbacks: the first callback adds
        ' it to ServerList, the second to DBList.
        MapiConnectionTests.Run(migrationPack, source, Sub(t, n, s, ok, err) results.ServerList.Add(New MapiConnectionResults.Info(t, n, s, ok, err)),
                                Sub(t, n, s, ok, err) results.DBList.Add(New MapiConnectionResults.Info(t, n, s, ok, err)))
        Return results
    End Function

End Class
