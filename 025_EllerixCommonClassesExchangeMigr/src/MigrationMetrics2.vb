''' <summary>
''' Collects per-folder item counters for a mailbox migration, plus mailbox-wide before/after counts
''' and sizes, and turns them into an HTML report. Folders are keyed by path, where segments are
''' joined with ChrW(1) and the root folder has the empty path. Callers register each folder through
''' AddFolder, look it up again through the default indexer, and update the returned FolderMetric's
''' counters in place. SaveMetrics then fills the Metrics2 resource template with the mailbox
''' figures, one FolderRow per folder and a TotalsRow of column sums. The TotalItems properties give
''' running sums of the same counters.
''' </summary>
Public Class MigrationMetrics2

    Public TotalBytesCopied As Long

    Public SourceMailboxItemsBefore As Integer
    Public SourceMailboxItemsAfter As Integer
    Public TargetMailboxItemsBefore As Integer
    Public TargetMailboxItemsAfter As Integer

    Public SourceMailboxSizeBefore As Integer
    Public SourceMailboxSizeAfter As Integer
    Public TargetMailboxSizeBefore As Integer
    Public TargetMailboxSizeAfter As Integer

    ''' <summary>
    ''' Keys ignore case, so "Inbox" and "INBOX" are one folder.
    ''' </summary>
    Private folders As New Dictionary(Of String, FolderMetric)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Always makes a new FolderMetric and stores it under Path. If that path was already added,
    ''' the earlier metric and its counters are replaced, and the caller must use the returned
    ''' instance from then on.
    ''' </summary>
    Public Function AddFolder(ByVal Path As String, ByVal Parent As FolderMetric) As FolderMetric
        Dim f As New FolderMetric() With {.Path = Path, .Parent = Parent}
        folders.Item(Path) = f
        Return f
    End Function
    ''' <summary>
    ''' Returns Nothing for a path that was never added, so callers must check the result before
    ''' updating counters.
    ''' </summary>
    Default Public ReadOnly Property Folder(ByVal Path As String) As FolderMetric
        Get
            If folders.ContainsKey(Path) Then
                Return folders.Item(Path)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Counters for a single folder. Parent is whatever the caller passes to AddFolder.
    ''' </summary>
    Public Class FolderMetric
        Public Parent As FolderMetric
        Public Path As String
        Public Depth As Integer
        Public ItemsUpdated As Integer
        Public ItemsCopied As Integer
        Public ItemsSkipped As Integer
        Public ItemsFiltered As Integer
        Public ItemsNotFound As Integer
        Public ItemsFailed As Integer
        Public BytesCopied As Long
        ''' <summary>
        ''' These are ReadOnly references created with the folder, so callers change their fields in
        ''' place rather than assigning new objects.
        ''' </summary>
        Public ReadOnly SourceMetrics As New FolderDetails()
        Public ReadOnly TargetMetrics As New FolderDetails()
    End Class

    ''' <summary>
    ''' Before/after item counts and sizes for one side of the migration, either source or target.
    ''' </summary>
    Public Class FolderDetails
        Public ItemsBefore As Integer
        Public ItemsAfter As Integer
        Public SizeBefore As Integer
        Public SizeAfter As Integer
    End Class


    Public Sub SaveMetrics(ByVal Filename As String, ByVal IncludeSizeMetrics As Boolean)
        Dim sbHTML As New System.Text.StringBuilder
        Dim sbFolders As New System.Text.StringBuilder

        'Figure out how many levels deep the folder structure is, by
        'getting the max count of separators in the folder paths
        Dim maxDepth As Integer
        For Each fm As FolderMetric In folders.Values
            ' Counts path segments, so "Inbox" + ChrW(1) + "Work" gives 2 and the root's empty
            ' path gives 1.
            Dim f = fm.Path.Split(ChrW(1))
            If f.Length > maxDepth Then maxDepth = f.Length
        Next

        ' Slots 0 through 9 hold the running column sums, in the same order as the folder row
        ' columns.
        Dim totals(14) As Long

        'Loop through all of the folders & generate their HTML
        For Each f As FolderMetric In folders.Values
            Dim pathSegments() = f.Path.Split(ChrW(1))
            ' The root folder has the empty path, which splits into one empty segment and is shown
            ' as "Top of Mailbox". Other folders are indented by five &nbsp; per path segment and
            ' show only the last segment. For example, "Inbox" + ChrW(1) + "Work" has 2 segments,
            ' giving 10 &nbsp; followed by "Work".
            sbFolders.AppendFormat(My.Resources.FolderRow,
                                   If((pathSegments.Length = 1) AndAlso (pathSegments(0) = ""),
                                     "Top of Mailbox",
                                     (New String(ChrW(&HA0), pathSegments.Length * 5)).Replace(ChrW(&HA0), "&nbsp;") & pathSegments(pathSegments.Length - 1)),
                                   f.SourceMetrics.ItemsBefore.ToString("n0"),
                                   f.SourceMetrics.ItemsAfter.ToString("N0"),
                                   f.ItemsCopied.ToString("N0"),
                                   f.ItemsUpdated.ToString("N0"),
                                   f.ItemsSkipped.ToString("N0"),
                                   f.ItemsFailed.ToString("N0"),
                                   f.ItemsFiltered.ToString("N0"),
                                   f.ItemsNotFound.ToString("N0"),
                                   f.TargetMetrics.ItemsBefore.ToString("N0"),
                                   f.TargetMetrics.ItemsAfter.ToString("N0")
                            )
            ' The sums are built in the same order as the FolderRow arguments, so TotalsRow
            ' placeholders {0}-{9} line up with the columns above them.
            totals(0) += f.SourceMetrics.ItemsBefore
            totals(1) += f.SourceMetrics.ItemsAfter
            totals(2) += f.ItemsCopied
            totals(3) += f.ItemsUpdated
            totals(4) += f.ItemsSkipped
            totals(5) += f.ItemsFailed
            totals(6) += f.ItemsFiltered
            totals(7) += f.ItemsNotFound
            totals(8) += f.TargetMetrics.ItemsBefore
            totals(9) += f.TargetMetrics.ItemsAfter
        Next

        sbHTML.Append(My.Resources.Metrics2)
        ' Placeholders {0}-{3} are substituted before the folder rows are inserted at {4}.
        sbHTML.Replace("{0}", SourceMailboxItemsBefore)
        sbHTML.Replace("{1}", SourceMailboxItemsAfter)
        sbHTML.Replace("{2}", TargetMailboxItemsBefore)
        sbHTML.Replace("{3}", TargetMailboxItemsAfter)

        sbHTML.Replace("{4}", sbFolders.ToString())

        'Column totals Row
        sbHTML.Replace("{5}", String.Format(My.Resources.TotalsRow,
         totals(0), totals(1), totals(2), totals(3), totals(4),
         totals(5), totals(6), totals(7), totals(8), totals(9)))

        ' The report title comes from the name before any ".html" is appended, so "C:\out\run1"
        ' gives "run1".
        sbHTML.Replace("{6}", IO.Path.GetFileNameWithoutExtension(Filename))

        ' A null or empty Filename still builds the HTML but writes nothing.
        If Not String.IsNullOrEmpty(Filename) Then
            ' The check is case-sensitive, so "report.HTM" becomes "report.HTM.html", while
            ' "report.htm" is kept as is.
            If (Not Filename.EndsWith(".htm")) AndAlso (Not Filename.EndsWith(".html")) Then Filename &= ".html"
            IO.File.WriteAllText(Filename, sbHTML.ToString())
        End If

    End Sub

    ''' <summary>
    ''' Each read sums the current counters of every folder, so it reflects updates made since the
    ''' last read. It gives 0 when no folders have been added. The properties that follow work the
    ''' same way for their own counter.
    ''' </summary>
    Public ReadOnly Property TotalItemsCopied As Integer
        Get
            Dim i As Integer
            For Each fm As FolderMetric In folders.Values
                i += fm.ItemsCopied
            Next
            Return i
        End Get
    End Property

    Public ReadOnly Property TotalItemsSkipped As Integer
        Get
            Dim i As Integer
            For Each fm As FolderMetric In folders.Values
                i += fm.ItemsSkipped
            Next
            Return i
        End Get
    End Property

    Public ReadOnly Property TotalItemsFiltered As Integer
        Get
            Dim i As Integer
            For Each fm As FolderMetric In folders.Values
                i += fm.ItemsFiltered
            Next
            Return i
        End Get
    End Property
    Public ReadOnly Property TotalItemsNotFound As Integer
        Get
            Dim i As Integer
            For Each fm As FolderMetric In folders.Values
                i += fm.ItemsNotFound
            Next
            Return i
        End Get
    End Property
    Public ReadOnly Property TotalItemsFailed As Integer
        Get
            Dim i As Integer
            For Each fm As FolderMetric In folders.Values
                i += fm.ItemsFailed
            Next
            Return i
        End Get
    End Property

End Class
