' Builds a migration status report from an UltraDataSource and shows it in a local ReportViewer,
' or renders it to PDF bytes. The caller assigns the data source through the parameterized default
' property, which also records the dry-run and backfill flags and the migration package. The
' caller also sets HideUI before the form loads. On Load, DoReport fills the DsDetail and Top10
' tables and sets the report parameters. When HideUI is set, the rendered PDF is then stored in
' PdfBytes. A missing data source or any exception from DoReport closes the form with
' DialogResult.Cancel.
Imports Infragistics.Win.UltraWinDataSource
Imports Microsoft.Reporting.WinForms
Imports Ellerix.TORRADORCommon.DomainObjects

Public Class FrmReport

#Region "Variables"

    ''' <summary>
    ''' Filled by the ReportDataSource setter and read during Load, so all of these must be assigned
    ''' before the form is shown.
    ''' </summary>
    Private _DataSource As UltraDataSource
    Private _IsDryRun As Boolean = False
    Private _IsBackFill As Boolean = False
    Private _MigPack As MigrationPackage = Nothing
    Private _HideUI As Boolean = False
    Private _PdfBytes As Byte() = Nothing
#End Region

    ''' <summary>
    ''' Stays Nothing unless HideUI was True and Load finished DoReport without an exception.
    ''' </summary>
    Public Property PdfBytes As Byte()
        Get
            Return _PdfBytes
        End Get
        Set(value As Byte())
            _PdfBytes = value
        End Set
    End Property

    ''' <summary>
    ''' Read only inside the Load handler, so changing it after the form has loaded has no effect.
    ''' </summary>
    Public Property HideUI As Boolean
        Get
            Return _HideUI
        End Get
        Set(hide As Boolean)
            _HideUI = hide
        End Set
    End Property

    Private Sub FrmReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting DialogResult before Close lets a ShowDialog caller tell an aborted report from a
        ' normal close.
        If _DataSource Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        Try
            DoReport()
        Catch ex As Exception
            ' This also catches a Nothing migration package, because DoReport reads _MigPack
            ' without checking it.
            MsgBox("Error processing report. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Report Error")
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End Try

        If _HideUI Then
            ' Rendering must follow DoReport, which has already loaded the tables, set the
            ' parameters and refreshed the viewer.
            _PdfBytes = GetPDFReport()
        End If
    End Sub

    ''' <summary>
    ''' The getter ignores its arguments, while the setter stores them with the value, as in
    ''' frm(True, False, pack) = source.
    ''' </summary>
    Default Public Property ReportDataSource(IsDryRun As Boolean, IsBackFill As Boolean, MigPack As MigrationPackage) As UltraDataSource
        Get
            Return _DataSource
        End Get
        Set(value As UltraDataSource)
            _DataSource = value
            _IsBackFill = IsBackFill
            _IsDryRun = IsDryRun
            _MigPack = MigPack
        End Set
    End Property

    Private Function GetPDFReport() As Byte()
        ' Describes a landscape Letter page (11in by 8.5in) with no top or bottom margin and 0.1in
        ' side margins.
        Dim deviceSettings As String = "<DeviceInfo>" & _
                                      "  <OutputFormat>PDF</OutputFormat>" & _
                                      "  <PageWidth>11in</PageWidth>" & _
                                      "  <PageHeight>8.5in</PageHeight>" & _
                                      "  <MarginTop>0in</MarginTop>" & _
                                      "  <MarginLeft>0.1in</MarginLeft>" & _
                                      "  <MarginRight>0.1in</MarginRight>" & _
                                      "  <MarginBottom>0in</MarginBottom>" & _
                                      "</DeviceInfo>"
        ' The trailing Nothing arguments fill the output parameters for MIME type, encoding,
        ' extension, streams and warnings, and all of them are discarded.
        Return Me.ReportViewer1.LocalReport.Render("PDF", deviceSettings, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    Private Sub DoReport()
        ' Clearing both tables first means a repeated Load does not append duplicate rows.
        Me.DsMigData.DsDetail.Clear()
        Me.DsMigData.Top10.Clear()

        For Each rw As UltraDataRow In _DataSource.Rows
            ' Rows with an empty State are skipped, and so are states not listed below, so they
            ' never reach the report.
            If Not rw.GetCellValue("State") = String.Empty Then
                ' Each raw state is mapped to a display label, and all three failure states
                ' collapse to "Failed". In CDate(IIf(...)), a DBNull time becomes the default Date
                ' value (0001-01-01 00:00).
                Select Case rw.GetCellValue("State")
                    Case "Pending"
                        ' Pending rows have no size or item data yet, so the four counters are
                        ' passed as zero.
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Pending", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, 0, 0, 0, 0)
                    Case "MigrationCompleted"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Completed", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, CULng(rw.GetCellValue("Total Mailbox Size")), CULng(rw.GetCellValue("Items Migrated")), CULng(rw.GetCellValue("Items Skipped")), CULng(rw.GetCellValue("Bytes Migrated")))
                    Case "Migration Failed, No Rollback"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Failed", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, CULng(rw.GetCellValue("Total Mailbox Size")), CULng(rw.GetCellValue("Items Migrated")), CULng(rw.GetCellValue("Items Skipped")), CULng(rw.GetCellValue("Bytes Migrated")))
                    Case "Failed With Rollback"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Failed", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, CULng(rw.GetCellValue("Total Mailbox Size")), CULng(rw.GetCellValue("Items Migrated")), CULng(rw.GetCellValue("Items Skipped")), CULng(rw.GetCellValue("Bytes Migrated")))
                    Case "Failed No License"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Failed", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, 0, 0, 0, 0)
                    Case "Provisioned"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Mailbox Provisioned, Pending Migration", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, 0, 0, 0, 0)
                    Case "Active"
                        ' An active migration has no completion, so the completed time is Nothing
                        ' and the duration is empty. The running active size and processed count
                        ' fill the size and migrated-item slots.
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Migrating", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), Nothing, "", _IsDryRun, _IsBackFill, CULng(rw.GetCellValue("Total Active Size")), CULng(rw.GetCellValue("Total Active Processed")), CULng(rw.GetCellValue("Items Skipped")), CULng(rw.GetCellValue("Bytes Migrated")))
                    Case "Cutover stage complete, ready for backfill pass"
                        Me.DsMigData.DsDetail.AddDsDetailRow(CStr(rw.GetCellValue("FileKey")), CStr(rw.GetCellValue("Display Name")), CStr(rw.GetCellValue("Email Address")), "Ready to Backfill", CDate(IIf(IsDBNull(rw.GetCellValue("Start Time")), Nothing, rw.GetCellValue("Start Time"))), CDate(IIf(IsDBNull(rw.GetCellValue("Completed Time")), Nothing, rw.GetCellValue("Completed Time"))), CStr(rw.GetCellValue("Total Migration Time")), _IsDryRun, _IsBackFill, CULng(rw.GetCellValue("Total Mailbox Size")), CULng(rw.GetCellValue("Items Migrated")), CULng(rw.GetCellValue("Items Skipped")), CULng(rw.GetCellValue("Bytes Migrated")))
                End Select
            End If
        Next

        Try
            ' Sorting the default view in descending order makes the first ten rows of the copied
            ' table the ten largest mailboxes.
            Me.DsMigData.DsDetail.DefaultView.Sort = "Mailbox Size DESC"
            Dim tmpDT As DataTable = Me.DsMigData.DsDetail.DefaultView.ToTable
            ' When fewer than ten detail rows exist, indexing past the last one throws. The Catch
            ' then ends the loop, and the rows already added are kept.
            For row As Integer = 0 To 9
                ' Zero-size rows, such as Pending or Provisioned entries, are left out but still
                ' use up one of the ten positions.
                If Not tmpDT.Rows(row).Item("Mailbox Size") = 0 Then
                    ' Converts bytes to whole megabytes with CULng rounding. For example,
                    ' 3,670,016 / 1024 / 1024 = 3.5, which becomes 4.
                    Me.DsMigData.Top10.AddTop10Row(CStr(tmpDT.Rows(row).Item("Display Name")), CULng(tmpDT.Rows(row).Item("Mailbox Size") / 1024 / 1024))
                End If
            Next
        Catch ex As Exception
            'well, what can you do......
        Finally
            ' Resetting the sort in Finally keeps the DsDetail view in insertion order whether or
            ' not the Top10 fill failed.
            Me.DsMigData.DsDetail.DefaultView.Sort = ""
        End Try

        ' The mode label comes from the package's IsDryRunMode, not from the _IsDryRun flag passed
        ' to the setter.
        Dim usrStr As String = IIf(_MigPack.IsDryRunMode, "Dry Run Mode", "Production Mode")

        ' Produces text such as "<batch> Type:{<source> To <target>} Host:<machine>
        ' Mode:Production Mode", with the Exchange versions written as their enum names.
        Dim bn As New ReportParameter("BatchName", _MigPack.BatchName & " Type:{" & System.Enum.GetName(GetType(MigrationType.ExchangeVersion), _MigPack.MigrationType.SourceExchangeVersion) & " To " & System.Enum.GetName(GetType(MigrationType.ExchangeVersion), _MigPack.MigrationType.TargetExchangeVersion) & "}" & " Host:" & My.Computer.Name & " Mode:" & usrStr)
        ' Uses local time in the current culture's default format.
        Dim rt As New ReportParameter("ReportTime", DateTime.Now.ToString())
        ' Both parameter names must match parameters declared in the viewer's report definition,
        ' or SetParameters fails.
        Me.ReportViewer1.LocalReport.SetParameters(New ReportParameter() {bn, rt})
        Me.ReportViewer1.RefreshReport()
    End Sub
End Class
