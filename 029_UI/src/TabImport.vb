''' <summary>
''' Turns tab-separated text of display names and distinguished names into lists of TabEntry
''' objects. The text comes either from a file whose first line must be the expected header, or from
''' a pasted block of text. ParseFile first opens the file in CheckFileHeader to test its first
''' line, then GetFileEntries opens it again, rereads the header and collects the entries. Both file
''' paths return Nothing on a missing header or an I/O failure, while ParseTabImportText always
''' returns a list, possibly empty. Quote marks around fields are removed only when TabEntry
''' properties are read.
''' </summary>
Public Class TabImport
    ''' <summary>
    ''' The file paths compare against this after UCase, so a header such as
    ''' "displayName&lt;tab&gt;distinguishedName" also matches.
    ''' </summary>
    Private Const ImportFileHeader As String = "DISPLAYNAME" & ControlChars.Tab & "DISTINGUISHEDNAME"

    Private Function CheckFileHeader(ByVal FileName As String) As Boolean
        Dim sR As System.IO.StreamReader = Nothing
        Dim Line As String = String.Empty

        Try
            sR = New System.IO.StreamReader(FileName)
        Catch ex As Exception
            Try
                sR.Close()
            Catch exClose As Exception

            End Try
            Return False
        End Try

        Try
            ' Only the first line decides, and the reader is closed on both outcomes before
            ' returning.
            If UCase(sR.ReadLine()) = ImportFileHeader Then
                CheckFileHeader = True
            Else
                CheckFileHeader = False
            End If

            sR.Close()
        Catch ex As Exception
            Try
                sR.Close()
            Catch exClose As Exception

            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing means the header check failed or reading threw; a valid file with no usable rows
    ''' gives an empty list instead.
    ''' </summary>
    Public Function ParseFile(ByVal FileName As String) As ArrayList
        If Not CheckFileHeader(FileName) Then
            Return Nothing
        Else
            Try
                Return GetFileEntries(FileName)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
    
    Public Function ParseTabImportText(ByVal ImportText As String) As ArrayList
        Dim RV As New ArrayList()
        ' Only CrLf pairs break lines here, and empty lines are dropped rather than ending the
        ' parse as they do in the file path.
        Dim arrValues() As String = ImportText.Split(New String() {ControlChars.CrLf}, System.StringSplitOptions.RemoveEmptyEntries)

        For Each value As String In arrValues
            ' The header line may appear anywhere in the text and is skipped wherever it is found.
            If Not String.IsNullOrEmpty(value) AndAlso value.Contains(ControlChars.Tab) AndAlso Not value.Equals(ImportFileHeader, StringComparison.OrdinalIgnoreCase) Then
                'This looks like a good entry let us try to parse it and add it to the array list
                Try
                    Dim sA(1) As String
                    ' Because the line holds a tab, Split yields at least two parts, so sA(1)
                    ' exists, and columns after the second are ignored. Empty fields are still
                    ' added here, unlike in GetFileEntries.
                    sA = Split(value, ControlChars.Tab)

                    Dim nEntry As New TabEntry()
                    nEntry.DisplayName = sA(0)
                    nEntry.DN = sA(1)
                    RV.Add(nEntry)
                Catch ex As Exception
                End Try
            End If
        Next
        Return RV
    End Function

    ''' <summary>
    ''' Rereads the header itself, so a headerless file gives Nothing even when this is reached
    ''' without CheckFileHeader.
    ''' </summary>
    Private Function GetFileEntries(ByVal FileName As String) As ArrayList
        Dim RV As ArrayList
        Dim sR As System.IO.StreamReader = Nothing
        Dim Line As String = String.Empty

        Try
            RV = New ArrayList

            sR = New System.IO.StreamReader(FileName)
        Catch ex As Exception
            Try
                sR.Close()
            Catch exClose As Exception

            End Try
            Return Nothing
        End Try

        Try
            Line = sR.ReadLine()
            If UCase(Line) = ImportFileHeader Then
                'This looks good read lines till  the end of file
                Line = sR.ReadLine()
                ' The first empty line ends reading, so rows after a blank line are never
                ' imported.
                Do Until Line = String.Empty OrElse Line Is Nothing
                    If Line.Contains(ControlChars.Tab) Then
                        'This looks good read lines till  the end of file
                        Try
                            Dim sA(1) As String
                            sA = Split(Line, ControlChars.Tab)

                            Dim nEntry As New TabEntry()
                            nEntry.DisplayName = sA(0)
                            nEntry.DN = sA(1)

                            ' The check goes through the property getters, so a field holding only
                            ' "" is stripped to empty and the row is dropped.
                            If nEntry.DN <> String.Empty AndAlso nEntry.DisplayName <> String.Empty Then
                                RV.Add(nEntry)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    Line = sR.ReadLine()
                Loop
            Else
                Return Nothing
            End If

            sR.Close()

            Return RV

        Catch ex As Exception
            Try
                sR.Close()
            Catch exClose As Exception

            End Try
            Return Nothing
        End Try


    End Function

    Public Class TabEntry
        Private _DisplayName As String
        Private _DN As String
        Public Property DisplayName() As String
            Get
                Dim RV As String = _DisplayName

                If RV <> String.Empty Then
                    ' One leading and one trailing quote are removed on each read while the stored
                    ' value keeps them. For example, "CN=Users" reads back as CN=Users, and a lone
                    ' " reads back as an empty string.
                    If RV.StartsWith(Chr(34)) Then
                        RV = Microsoft.VisualBasic.Right(RV, RV.Length - 1)
                    End If
                    If RV.EndsWith(Chr(34)) Then
                        RV = Microsoft.VisualBasic.Left(RV, RV.Length - 1)
                    End If
                End If

                Return RV
            End Get
            Set(ByVal Value As String)
                _DisplayName = Value
            End Set
        End Property
        Public Property DN() As String
            Get
                Dim RV As String = _DN

                If RV <> String.Empty Then
                    ' Same quote stripping as DisplayName, applied on every read.
                    If RV.StartsWith(Chr(34)) Then
                        RV = Microsoft.VisualBasic.Right(RV, RV.Length - 1)
                    End If
                    If RV.EndsWith(Chr(34)) Then
                        RV = Microsoft.VisualBasic.Left(RV, RV.Length - 1)
                    End If
                End If

                Return RV
            End Get
            Set(ByVal Value As String)
                _DN = Value
            End Set
        End Property
    End Class
End Class
