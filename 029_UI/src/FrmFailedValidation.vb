''' <summary>
''' A dialog that shows a caller-supplied list of validation failures and can export them to a
''' one-column text file. The caller assigns or fills FailedSelections, and may set AltDialogName
''' and AltLableText, before showing the form. Load reads these backing fields once, so changes made
''' after the form has loaded are not shown. Each item's ToString becomes one list row, and that
''' list is the only source for the export.
''' </summary>
Public Class FrmFailedValidation
    Private _FailedSelections As ArrayList
    Private _AltDialogName As String = String.Empty
    Private _AltLableText As String = String.Empty
    Public Property AltLableText() As String
        Get
            Return _AltLableText
        End Get
        Set(ByVal value As String)
            _AltLableText = value
        End Set
    End Property
    Public Property AltDialogName() As String
        Get
            Return _AltDialogName
        End Get
        Set(ByVal value As String)
            _AltDialogName = value
        End Set
    End Property
    Public Property FailedSelections() As ArrayList
        Get

            ' Creates an empty list on first read, so a caller can simply Add items through the
            ' property without assigning a list first.
            If _FailedSelections Is Nothing Then
                _FailedSelections = New ArrayList
                Return _FailedSelections
            Else
                Return _FailedSelections
            End If
        End Get
        Set(ByVal value As ArrayList)
            _FailedSelections = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmFailedValidation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

        ' An empty string means the designer's caption or label text stays as it is.
        If _AltDialogName <> String.Empty Then
            Me.Text = _AltDialogName
        End If

        If _AltLableText <> String.Empty Then
            Me.UltraLabel1.Text = _AltLableText
        End If


        ' This checks the field rather than the property, so if the caller never read or assigned
        ' FailedSelections, the form closes during load instead of showing an empty list.
        If _FailedSelections Is Nothing Then
            Me.Close()
            Return
        End If

        If _FailedSelections.Count <> 0 Then
            Dim l As New ArrayList

            For i As Integer = 0 To _FailedSelections.Count - 1
                Dim lvi As New Infragistics.Win.UltraWinListView.UltraListViewItem()
                lvi.Value = _FailedSelections(i).ToString
                ' Keys come from position, not value, so duplicate reasons are fine: three items
                ' get the keys "0", "1" and "2".
                lvi.Key = CStr(i)
                l.Add(lvi)
            Next

            ' Adding all rows in one AddRange between BeginUpdate and EndUpdate avoids redrawing
            ' once per item.
            Me.lvfailed.BeginUpdate()
            Me.lvfailed.Items.AddRange(CType(l.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)), Infragistics.Win.UltraWinListView.UltraListViewItem()))
            Me.lvfailed.EndUpdate()
        End If
        ' A non-null but empty list still shows the dialog, with export disabled.
        Me.cmdExport.Enabled = (Me.lvfailed.Items.Count <> 0)
    End Sub

    Private Sub lvfailed_ItemExitingEditMode(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinListView.ItemExitingEditModeEventArgs) Handles lvfailed.ItemExitingEditMode
        ' Rejects in-place edits, so the exported text always matches the values that were passed
        ' in.
        e.ApplyChanges = False
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        If Me.lvfailed.Items.Count = 0 Then
            MsgBox("Nothing is in the view to save. Save operation canceled", MsgBoxStyle.Information, "No data to save")
            Exit Sub
        End If
        With Me.SFD
            .FileName = "failed validation.tab"
            .DereferenceLinks = True
            Dim dr As DialogResult = .ShowDialog()
            If dr = DialogResult.OK Then
                ' The suffix check is case-sensitive, so a name such as "x.TAB" is saved as
                ' "x.TAB.tab".
                If Not .FileName.EndsWith(".tab") Then
                    .FileName = .FileName & ".tab"
                End If
                Me.SaveFile(.FileName)
            End If
        End With
    End Sub

    Private Sub SaveFile(ByVal FileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try

            sw = New System.IO.StreamWriter(FileName)

            'column heads
            sw.WriteLine("FailedValidationReason")

            For Each li As Infragistics.Win.UltraWinListView.UltraListViewItem In Me.lvfailed.Items
                sw.WriteLine(li.Text)
            Next

            sw.Flush()
            sw.Close()

        Catch ex As Exception
            ' The message is shown before the writer is closed, and the inner Try keeps any error
            ' from that close from leaving this method.
            Try
                MsgBox("Could not save the file " & FileName & ". A save error occurred:" & ex.Message, MsgBoxStyle.Exclamation, "Could not save")

                If Not sw Is Nothing Then
                    sw.Close()
                End If
            Catch exx As Exception
                'do nothing
            End Try

        End Try
    End Sub

    Private Sub cmdExport_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.MouseEnter
    End Sub
End Class
