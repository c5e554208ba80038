' Keeps a retry count for Exchange 2007 mailbox moves in a .dat file beside the migration package,
' under the key "Ex2007ThresholdIncrements". The inner property opens the file on every read and
' write, so the count lives only in that file. The per-mailbox property wraps it, reading 0 when
' anything fails and dropping failed writes.
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Microsoft.Exchange.Data.Directory
Imports Microsoft.Exchange.Clients.Security
Imports Microsoft.Exchange.Data.Mime
Imports Microsoft.Exchange.InfoWorker.Common.OOF
Imports System.ServiceProcess
Imports Ellerix.TORRADORCommon
Imports Microsoft.Exchange.Management.FederationServices
Imports Ellerix.TORRADORMigration.Base.ExOnPrem
Imports Ellerix.TORRADORMigration.Base.MigMB
Imports Ellerix.TORRADORMigration.Base.ExOnAzure

Partial Public Class Migration : Implements IDisposable

#Region "Ex2007 Threshold Tracking"
  Private Property Ex2007ThresholdIncrements As Integer
    Get
      ' The path keeps the package location and swaps its extension, so C:\mig\pkg.xml maps to
      ' C:\mig\pkg.dat.
      Using pl = New FileProps(IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat"), True)
        pl.GetDatafromFile(False)
        ' A file without the key gives 0, so counting starts from zero.
        If pl.HasProp("Ex2007ThresholdIncrements") Then Return CInt(pl.GetProp("Ex2007ThresholdIncrements")) Else Return 0
      End Using
    End Get
    Set(value As Integer)
      Using pl = New FileProps(IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat"), False)
        pl.GetDatafromFile(False)
        pl.SetProp("Ex2007ThresholdIncrements", value)
        pl.WriteDataToFIle()
      End Using
    End Set
  End Property

  ''' <summary>
  ''' Returns (and sets) the number of retries attempted for this Mailbox (Ex2007 "thresold") 
  ''' </summary>
  ''' <param name="SourceSelectionDN">Source's Name</param>
  ''' <value>the number of retries attempted for this Mailbox (Ex2007 "thresold")</value>
  ''' <returns>Integer, default =0</returns>
  Private Property Ex2007RestartCount(ByVal SourceSelectionDN As String) As Integer
    Get
      Dim myReturn As Integer
      ' Any read or conversion failure, such as a non-numeric stored value, gives 0.
      Try
        myReturn = Ex2007ThresholdIncrements
      Catch ex As Exception
        myReturn = 0
      End Try
      Return myReturn
    End Get
    Set(ByVal value As Integer)
      ' A failed write leaves the stored count as it was, and the caller is not told.
      Try
        Ex2007ThresholdIncrements = value
      Catch ex As Exception
        ' Silently ignore
      End Try
    End Set
  End Property
#End Region
End Class
