' Collects per-pass folder metrics for a mailbox copy and writes them out as a tab-separated
' report. MigrationMetrics holds one FolderMetricsDetail per pass, and each detail keeps source
' and target folder dictionaries plus insertion-order ID lists that pair the nth source folder
' added with the nth target folder added. FolderMetrics and FolderCopyMetrics carry per-folder
' counters that callers fill through InitMetrics, the Increment methods and FinalMetrics, and
' SourceMetrics and TargetMetrics sum those counters on demand. SaveInfo walks every pass, groups
' rows by folder path, pads missing passes and writes a summary, headers, per-pass rows and totals
' to one file.
Imports System.Text

''' <summary>
''' Ordered list of passes: index 0 is the first pass, and Current is always the last entry added.
''' </summary>
Public Class MigrationMetrics
    Inherits List(Of FolderMetricsDetail)

    ''' <summary>
    ''' One report row group per distinct folder path; entry i holds that folder's data for pass i,
    ''' or Nothing when the folder had no correlated data in that pass.
    ''' </summary>
    Private Class STlist
        Inherits List(Of MigrationMetrics.ST)

        Public Name As String
        Public Indent As String
    End Class

    ''' <summary>
    ''' Pairs the source copy metrics with the matching target metrics for one folder in one pass.
    ''' </summary>
    Private Class ST
        Public sMetrics As FolderCopyMetrics
        Public tMetrics As FolderMetrics
    End Class

    ''' <summary>
    ''' Starts a new pass and carries the running CummulativeItemCopyCount forward from the previous
    ''' pass, so a pass added after one with a count of 40 also starts at 40 rather than 0.
    ''' </summary>
    Public Function Add() As FolderMetricsDetail
        If Count <> 0 Then
            MyBase.Add(New FolderMetricsDetail() With {.CummulativeItemCopyCount = MyBase.Item(Count - 1).CummulativeItemCopyCount})
        Else
            MyBase.Add(New FolderMetricsDetail)
        End If

        Return MyBase.Item(Count - 1)
    End Function

    ''' <summary>
    ''' Throws when no pass has been added yet, because Count - 1 is then -1.
    ''' </summary>
    Public Function Current() As FolderMetricsDetail
        Return MyBase.Item(Count - 1)
    End Function

    ''' <summary>
    ''' With a single pass this returns the same entry as Current, so callers comparing Previous to
    ''' Current see no change on the first pass.
    ''' </summary>
    Public Function Previous() As FolderMetricsDetail
        If Count >= 2 Then
            Return MyBase.Item(Count - 2)
        Else
            Return Current()
        End If
    End Function
    ''' <summary>
    ''' Returns True when the report was written and False when any exception was logged instead;
    ''' with no passes the reads of Me(0) throw, so an empty list yields False.
    ''' </summary>
    Public Function SaveInfo(FileName As String, Optional IncludeSizeMetrics As Boolean = False) As Boolean
        Dim FunctionReturn As Boolean = True
        Try
            ' Written with \t and \r\n escapes that are swapped for real tab and CRLF characters,
            ' since VB string literals do not interpret escapes.
            Dim SummaryInfo As String = "Mailbox Details:\r\nSource Count Before Migration:\t{0}\r\nSource Count After Migration:\t{1}\r\nTarget Count Before Migration:\t{2}\r\nTarget Count After Migration:\t{3}\r\n\r\nFolder Details:\r\n".Replace("\t", vbTab).Replace("\r\n", vbCrLf)
            ' Placeholder {0} is filled with enough tabs to push the numeric columns past the
            ' deepest indented folder name.
            Dim Headers As String = "Folder Name{0}Source Count Before Copy\tSource Count After Copy\tItems Copied\tItems Filtered\tItems Previously Copied\tItems Not Found\tItems Failed\tTarget Count Before Copy\tTarget Count After Copy".Replace("\t", vbTab)
            If IncludeSizeMetrics Then Headers &= "\tSource KB Before Copy\tSource KB After Copy\tKB Copied\tTarget KB Before Copy\tTarget KB After Copy".Replace("\t", vbTab)
            Headers &= vbCrLf
            ' Column count matches the header: nine count columns, plus five size columns when
            ' IncludeSizeMetrics is set.
            Dim RowFormat As String = If(IncludeSizeMetrics, "{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}\t{9}\t{10}\t{11}\t{12}\t{13}".Replace("\t", vbTab), "{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}".Replace("\t", vbTab))
            Dim DeepestFolder As Integer = 0

            Dim Output As New StringBuilder()
            ' Indices 0 to 8 mirror the count columns and 9 to 13 the size columns, summed across
            ' every pass.
            Dim Totals(13) As Long

            ' Keys are folder paths built from names separated by ChrW(1); because that character
            ' sorts below any printable character, a parent path sorts directly before its
            ' children and children come before a sibling whose name extends the parent's name.
            Dim Buffer As SortedList(Of String, STlist) = New SortedList(Of String, STlist)(StringComparer.OrdinalIgnoreCase)

            ' Pass index of the detail being processed, used to keep each folder's list positions
            ' aligned with pass numbers.
            Dim PassCount As Integer = 0
            Dim BufferKey As StringBuilder = New StringBuilder()

            For Each D As FolderMetricsDetail In Me
                For Each F As FolderCopyMetrics In D.Source.Values
                    ' build path
                    Dim Depth As Integer = 0
                    ' Key is rebuilt from scratch by prepending each ancestor name, so a folder B
                    ' under A under a root R becomes ChrW(1)R ChrW(1)A ChrW(1)B with Depth 2.
                    BufferKey.Length = 0
                    BufferKey.Insert(0, ChrW(1) & F.Name)
                    Dim P As FolderMetrics = F.ParentFolder
                    While P IsNot Nothing
                        BufferKey.Insert(0, ChrW(1) & P.Name)
                        P = P.ParentFolder
                        Depth += 1
                    End While

                    If Depth > DeepestFolder Then DeepestFolder = Depth

                    If Not Buffer.ContainsKey(BufferKey.ToString) Then
                        ' Name and indent come from the first pass in which the path appears;
                        ' later passes with the same path reuse that entry.
                        Buffer.Add(BufferKey.ToString, New STlist() With {.Name = F.Name, .Indent = Depth})
                    End If
                    ' Pads with Nothing so the next Add lands at index PassCount, e.g. a folder
                    ' first seen in the third pass (PassCount 2) gets two Nothing entries before
                    ' its data.
                    For i As Integer = Buffer(BufferKey.ToString).Count To PassCount - 1
                        Buffer(BufferKey.ToString).Add(Nothing)
                    Next

                    Dim STdata As New ST
                    ' Correlation is positional: the source folder's position in _sIndex is used
                    ' as the position in _tIndex, so source and target folders must be added in
                    ' the same order.
                    Dim TargetFolderIndex As Integer = D._sIndex.IndexOf(F.FolderID)
                    ' In both failure branches nothing is added for this pass, leaving a gap that
                    ' later padding fills with Nothing and the report shows as missing.
                    If TargetFolderIndex < 0 Then
                        ' Source folder not found?
                        IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\MetricsExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: MigrationMetrics.SaveInfo" & vbCrLf & vbTab & "Could not find the folder, " & F.Name & ", with ID (" & F.FolderID & ")" & vbCrLf & vbCrLf)
                    ElseIf TargetFolderIndex >= D.Target.Count Then
                        ' target folder not found???
                        IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\MetricsExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: MigrationMetrics.SaveInfo" & vbCrLf & vbTab & "Could not correlate the source and target folder IDs in the metrics table!" & vbCrLf & vbCrLf)
                    Else
                        Dim tempTargetFolderId As String = D._tIndex(TargetFolderIndex)
                        STdata.sMetrics = F
                        STdata.tMetrics = D.Target(tempTargetFolderId)
                        Buffer(BufferKey.ToString).Add(STdata)
                    End If
                Next
                ' Incremented once per detail, after all its source folders, so it equals the pass
                ' index for the next iteration.
                PassCount += 1

                Totals(0) += D.Source.TotalItemsBeforeCopy
                Totals(1) += D.Source.TotalItemsAfterCopy
                Totals(2) += D.Source.TotalItemsCopied
                Totals(3) += D.Source.TotalItemsSkippedDueToFilter
                Totals(4) += D.Source.TotalItemsPreviouslyCopied
                Totals(5) += D.Source.TotalItemsSkippedNotFound
                Totals(6) += D.Source.TotalItemsFailed
                Totals(7) += D.Target.TotalItemsBeforeCopy
                Totals(8) += D.Target.TotalItemsAfterCopy
                Totals(9) += D.Source.TotalDataBeforeCopy
                Totals(10) += D.Source.TotalDataAfterCopy
                Totals(11) += D.Source.TotalDataCopied
                Totals(12) += D.Target.TotalDataBeforeCopy
                Totals(13) += D.Target.TotalDataAfterCopy
            Next

            ' Adds one column beyond the deepest depth, so with a deepest depth of 2 the header
            ' gets three tabs after Folder Name.
            DeepestFolder += 1
            Headers = String.Format(Headers, New String(vbTab, DeepestFolder))

            ' this is where I normalize my exports. Since we are a multi-pass process, not all folders shoud exist in all passes.
            ' the key is that comparing passes, I want to compare like kind.
            ' the dynamic part is the number of "passes". That is, if I only copy the email folder in the first pass, I don't want
            ' to see a "not found" when the dataset is populated (common and shared folders will be in all passes)
            For Each Item As STlist In Buffer.Values
                Dim BufferCount As Integer = Item.Count
                ' Pads every folder list to the total pass count so the loop below can read
                ' Item(i) for every pass without going out of range.
                For i As Integer = BufferCount To Count - 1
                    Item.Add(Nothing)
                Next
            Next

            For Each Item As STlist In Buffer.Values
                ' Folder name is indented by its depth, then followed by DeepestFolder - Indent
                ' tabs, so every row's data starts in the same column; a depth-1 folder with
                ' DeepestFolder 3 gets one tab before and two after its name.
                Output.Append(New String(vbTab, Item.Indent)).Append(Item.Name)
                If Item(0) IsNot Nothing Then
                    Output.Append(New String(vbTab, DeepestFolder - Item.Indent))
                    Dim DF As ST = Item(0)
                    If IncludeSizeMetrics Then
                        ' Sizes are divided by 1024 and shown with two decimals, so a SizeBefore
                        ' of 1536 prints as 1.50.
                        Output.AppendLine(String.Format(RowFormat, DF.sMetrics.ItemCountBefore, DF.sMetrics.ItemCountAfter, DF.sMetrics.CopyCount, DF.sMetrics.FilterSkipCount, DF.sMetrics.PreviouslyCopiedCount, DF.sMetrics.NotFoundCount, DF.sMetrics.FailCount, DF.tMetrics.ItemCountBefore, DF.tMetrics.ItemCountAfter, (DF.sMetrics.SizeBefore / 1024).ToString("N2"), (DF.sMetrics.SizeAfter / 1024).ToString("N2"), (DF.sMetrics.CopySize / 1024).ToString("N2"), (DF.tMetrics.SizeBefore / 1024).ToString("N2"), (DF.tMetrics.SizeAfter / 1024).ToString("N2")))
                    Else
                        Output.AppendLine(String.Format(RowFormat, DF.sMetrics.ItemCountBefore, DF.sMetrics.ItemCountAfter, DF.sMetrics.CopyCount, DF.sMetrics.FilterSkipCount, DF.sMetrics.PreviouslyCopiedCount, DF.sMetrics.NotFoundCount, DF.sMetrics.FailCount, DF.tMetrics.ItemCountBefore, DF.tMetrics.ItemCountAfter))
                    End If
                    DF = Nothing
                Else
                    ' First pass had no data for this folder, so it only appeared in a later pass.
                    Output.AppendLine(" - Folder was added in a following pass")
                End If

                ' Later passes are printed beneath the first-pass row, labelled from Pass 2
                ' upward.
                If Item.Count > 1 Then
                    For i As Integer = 1 To Item.Count - 1
                        Output.Append(New String(vbTab, Item.Indent)).Append("**** Pass " & i + 1)
                        If Item(i) IsNot Nothing Then
                            Output.Append(New String(vbTab, DeepestFolder - Item.Indent))
                            Dim DF As ST = Item(i)
                            If IncludeSizeMetrics Then
                                Output.AppendLine(String.Format(RowFormat, DF.sMetrics.ItemCountBefore, DF.sMetrics.ItemCountAfter, DF.sMetrics.CopyCount, DF.sMetrics.FilterSkipCount, DF.sMetrics.PreviouslyCopiedCount, DF.sMetrics.NotFoundCount, DF.sMetrics.FailCount, DF.tMetrics.ItemCountBefore, DF.tMetrics.ItemCountAfter, (DF.sMetrics.SizeBefore / 1024).ToString("N2"), (DF.sMetrics.SizeAfter / 1024).ToString("N2"), (DF.sMetrics.CopySize / 1024).ToString("N2"), (DF.tMetrics.SizeBefore / 1024).ToString("N2"), (DF.tMetrics.SizeAfter / 1024).ToString("N2")))
                            Else
                                Output.AppendLine(String.Format(RowFormat, DF.sMetrics.ItemCountBefore, DF.sMetrics.ItemCountAfter, DF.sMetrics.CopyCount, DF.sMetrics.FilterSkipCount, DF.sMetrics.PreviouslyCopiedCount, DF.sMetrics.NotFoundCount, DF.sMetrics.FailCount, DF.tMetrics.ItemCountBefore, DF.tMetrics.ItemCountAfter))
                            End If
                            DF = Nothing
                        Else
                            ' A gap after a pass with data is reported as a deletion.
                            If Item(i - 1) IsNot Nothing Then
                                ' previous pass it was not nothing, but this pass it is... so it was deleted...
                                Output.AppendLine(" - Folder was deleted")
                            Else
                                ' Scans all earlier passes so a folder with data in pass 1, then
                                ' gaps in passes 2 and 3, is reported as deleted in both gap
                                ' passes rather than added.
                                Dim deleted As Boolean = False
                                For earlierPass As Integer = i - 1 To 0 Step -1
                                    If Item(earlierPass) IsNot Nothing Then
                                        deleted = True
                                        Exit For
                                    End If
                                Next
                                If deleted Then
                                    ' earlier pass it was not nothing, but by this pass it was deleted
                                    Output.AppendLine(" - Folder was deleted")
                                Else
                                    ' earlier pass it should be nothing as it was created in a later pass
                                    Output.AppendLine(" - Folder was added in a following pass")
                                End If
                            End If
                        End If
                    Next
                End If

            Next

            ' Totals row uses the same column layout as folder rows, with tabs in place of a name
            ' and indent.
            Output.Append("Totals" & New String(vbTab, DeepestFolder))
            If IncludeSizeMetrics Then
                Output.AppendLine(String.Format(RowFormat, Totals(0), Totals(1), Totals(2), Totals(3), Totals(4), Totals(5), Totals(6), Totals(7), Totals(8), Totals(9), Totals(10), Totals(11), Totals(12), Totals(13)))
            Else
                Output.AppendLine(String.Format(RowFormat, Totals(0), Totals(1), Totals(2), Totals(3), Totals(4), Totals(5), Totals(6), Totals(7), Totals(8)))
            End If

            ' Header and summary are inserted at position 0 after the body is built, because the
            ' totals they need exist only after the loops; the summary is inserted last so it ends
            ' up first.
            Output.Insert(0, String.Format(Headers, New String(vbTab, DeepestFolder)))
            ' Source mailbox counts in the summary are the summed per-pass totals, while target
            ' counts come from the first pass entry.
            Output.Insert(0, String.Format(SummaryInfo, Totals(0), Totals(1), Me(0).TrgMailboxItemCount_Before, Me(0).TrgMailboxItemCount_After))
            ' Stores the summed source counts back on the first pass entry, so calling SaveInfo
            ' changes that entry as a side effect.
            Me(0).SrcMailboxItemCount_Before = Totals(0)
            Me(0).SrcMailboxItemCount_After = Totals(1)

            ' Overwrites any existing file with the complete report in one write.
            IO.File.WriteAllText(FileName, Output.ToString)
        Catch ex As Exception
            Try
                ' Logging failures inside this handler are swallowed so SaveInfo still returns
                ' False instead of throwing.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Catch
                ' just ignore any logging error.
            End Try
            FunctionReturn = False
        End Try
        Return FunctionReturn
    End Function
End Class

''' <summary>
''' Metrics for one pass: source and target folder dictionaries plus the mailbox-level counters set
''' by callers and by SaveInfo.
''' </summary>
Public Class FolderMetricsDetail
    Private _source As New SourceMetrics
    Private _target As New TargetMetrics

    ''' <summary>
    ''' Insertion-order lists of folder IDs; SaveInfo relies on the same position in both lists
    ''' naming a matching source and target folder.
    ''' </summary>
    Friend _sIndex As New List(Of String)
    Friend _tIndex As New List(Of String)

    Public NewItemCopyCount As Long
    Public CummulativeItemCopyCount As Long

    Public SrcMailboxItemCount_Before As Long
    Public SrcMailboxItemCount_After As Long
    Public SrcMailboxSize_Before As Long
    Public SrcMailboxSize_After As Long

    Public TrgMailboxItemCount_Before As Long
    Public TrgMailboxItemCount_After As Long
    Public TrgMailboxSize_Before As Long
    Public TrgMailboxSize_After As Long

    Public ReadOnly Property Source As SourceMetrics
        Get
            Return _source
        End Get
    End Property
    Public ReadOnly Property Target As TargetMetrics
        Get
            Return _target
        End Get
    End Property

    ''' <summary>
    ''' Returns the existing entry when the ID is already present (case-insensitive), so repeated
    ''' calls neither duplicate the folder nor change its name or parent; only new IDs are appended
    ''' to _sIndex.
    ''' </summary>
    Public Function AddSource(FolderID As String, Name As String, Optional Parent As FolderMetrics = Nothing) As FolderCopyMetrics
        If _source.ContainsKey(FolderID) Then
            Return _source(FolderID)
        Else
            Dim newInstance As New FolderCopyMetrics With {.FolderID = FolderID, .Name = Name, .ParentFolder = Parent}
            _source.Add(FolderID, newInstance)
            _sIndex.Add(FolderID)
            Return newInstance
        End If
    End Function

    ''' <summary>
    ''' Resolves the parent by ID among already-added source folders; a Nothing or unknown ParentID
    ''' adds the folder as a root, so parents must be added before children to keep the path
    ''' nesting.
    ''' </summary>
    Public Function AddSource(FolderID As String, Name As String, ParentID As String) As FolderCopyMetrics
        If _source.ContainsKey(FolderID) Then
            Return _source(FolderID)
        Else
            If ParentID IsNot Nothing AndAlso _source.ContainsKey(ParentID) Then
                Return AddSource(FolderID, Name, _source(ParentID))
            Else
                Return AddSource(FolderID, Name)
            End If
        End If
    End Function

    ''' <summary>
    ''' Each target is created as a FolderCopyMetrics even though the return type is FolderMetrics,
    ''' which the size totals in TargetMetrics iterate over.
    ''' </summary>
    Public Function AddTarget(FolderID As String, Name As String, Optional Parent As FolderMetrics = Nothing) As FolderMetrics
        If _target.ContainsKey(FolderID) Then
            Return _target(FolderID)
        Else
            Dim newInstance As New FolderCopyMetrics With {.FolderID = FolderID, .Name = Name, .ParentFolder = Parent}
            _target.Add(FolderID, newInstance)
            _tIndex.Add(FolderID)
            Return newInstance
        End If
    End Function

    ''' <summary>
    ''' Same parent lookup as the source overload, but only among target folders; unknown parents
    ''' produce a root folder.
    ''' </summary>
    Public Function AddTarget(FolderID As String, Name As String, ParentID As String) As FolderMetrics
        If _target.ContainsKey(FolderID) Then
            Return _target(FolderID)
        Else
            If ParentID IsNot Nothing AndAlso _target.ContainsKey(ParentID) Then
                Return AddTarget(FolderID, Name, _target(ParentID))
            Else
                Return AddTarget(FolderID, Name)
            End If
        End If
    End Function

End Class

''' <summary>
''' Folder copy metrics keyed by folder ID without regard to case; each total property re-sums all
''' folders on every read and returns 0 when empty.
''' </summary>
Public Class SourceMetrics
    Inherits Dictionary(Of String, FolderCopyMetrics)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub
    Public ReadOnly Property TotalDataBeforeCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.SizeBefore
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalDataAfterCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.SizeAfter
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsBeforeCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.ItemCountBefore
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsAfterCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.ItemCountAfter
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsCopied As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.CopyCount
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsPreviouslyCopied As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.PreviouslyCopiedCount
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsSkippedDueToFilter As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.FilterSkipCount
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsSkippedNotFound As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.NotFoundCount
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsFailed As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.FailCount
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalDataCopied As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.CopySize
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Sums the ItemListCount recorded by the three-argument InitMetrics.
    ''' </summary>
    Public ReadOnly Property TotalItemsReturnedByMapi As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.ItemListCount
            Next
            Return result
        End Get
    End Property
End Class

''' <summary>
''' Target folder metrics keyed by folder ID without regard to case, with totals recomputed on every
''' read.
''' </summary>
Public Class TargetMetrics
    Inherits Dictionary(Of String, FolderMetrics)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public ReadOnly Property TotalItemsBeforeCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderMetrics In MyBase.Values
                result += folderCopyInstance.ItemCountBefore
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalItemsAfterCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderMetrics In MyBase.Values
                result += folderCopyInstance.ItemCountAfter
            Next
            Return result
        End Get
    End Property
    Public ReadOnly Property TotalDataBeforeCopy As Long
        Get
            Dim result As Long
            ' Iterates values as FolderCopyMetrics, which every value added through AddTarget is.
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.SizeBefore
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property TotalDataAfterCopy As Long
        Get
            Dim result As Long
            For Each folderCopyInstance As FolderCopyMetrics In MyBase.Values
                result += folderCopyInstance.SizeAfter
            Next
            Return result
        End Get
    End Property
End Class
''' <summary>
''' Before and after snapshots of one folder's item count and size, linked to its parent so SaveInfo
''' can rebuild the folder path.
''' </summary>
Public Class FolderMetrics
    Public FolderID As String
    Public Name As String

    Public ItemCountBefore As Long
    Public SizeBefore As Long

    Public ItemCountAfter As Long
    Public SizeAfter As Long

    Public ParentFolder As FolderMetrics

    Friend Indent As Integer

    ''' <summary>
    ''' Records the pre-copy snapshot; FinalMetrics records the post-copy one, and the two are
    ''' independent.
    ''' </summary>
    Public Sub InitMetrics(itemCount As Long, Size As Long)
        ItemCountBefore = itemCount
        SizeBefore = Size
    End Sub

    Public Sub FinalMetrics(itemCount As Long, Size As Long)
        ItemCountAfter = itemCount
        SizeAfter = Size
    End Sub
End Class
''' <summary>
''' Adds per-item copy outcomes to the folder snapshot; each counter starts at 0 and only grows
''' through the Increment methods.
''' </summary>
Public Class FolderCopyMetrics
    Inherits FolderMetrics

    Public ItemListCount As Integer
    Public CopyCount As Long
    Public CopySize As Long
    Public FilterSkipCount As Long
    Public PreviouslyCopiedCount As Long
    Public NotFoundCount As Long
    Public FailCount As Long

    ''' <summary>
    ''' Sets the listed-item count, then delegates to the base InitMetrics for the before snapshot.
    ''' </summary>
    Public Overloads Sub InitMetrics(itemCount As Long, itemListCount As Long, size As Long)
        Me.ItemListCount = itemListCount
        Me.InitMetrics(itemCount, size)
    End Sub

    Public Sub IncrementFailCount()
        FailCount += 1
    End Sub

    Public Sub IncrementCopyCount()
        CopyCount += 1
    End Sub

    ''' <summary>
    ''' Increment defaults to 1 and is unsigned, so it can only add.
    ''' </summary>
    Public Sub IncrementNotFound(Optional Increment As UInteger = 1)
        NotFoundCount += Increment
    End Sub

    ''' <summary>
    ''' Accumulates the size of copied items, which SaveInfo sums per pass as KB Copied.
    ''' </summary>
    Public Sub IncrementCopySize(SizeToAdd As Long)
        CopySize += SizeToAdd
    End Sub

    Public Sub IncrementPreviousCopyCount(Optional Increment As UInteger = 1)
        PreviouslyCopiedCount += Increment
    End Sub

    Public Sub IncrementFilterSkipCount(Optional Increment As UInteger = 1)
        FilterSkipCount += Increment
    End Sub
End Class
