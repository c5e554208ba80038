' ConsoleManager: the remote-management service the console hosts (ServiceHost(GetType(ConsoleManager)), endpoints from MigConsole.exe.config); each operation hands on to the open FrmNewConsole on its UI thread.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Infragistics.Win.UltraWinDataSource

<ServiceContract>
Public Class ConsoleManager
    ''' <summary>
    ''' Only DataMember fields cross the wire; these types reach clients through the service
    ''' contract's operations.
    ''' </summary>
    <DataContract>
    Public Class BatchUser
        <DataMember> Public FileKey As String
        <DataMember> Public DisplayName As String
        <DataMember> Public EmailAddress As String
        <DataMember> Public State As String

        ''' <summary>
        ''' Column keys must match the grid's data source exactly. DataContractSerializer does not
        ''' call constructors when deserializing, so clients can rebuild a BatchUser without a
        ''' parameterless one.
        ''' </summary>
        Public Sub New(Row As UltraDataRow)
            FileKey = CStr(Row.GetCellValue("FileKey"))
            DisplayName = CStr(Row.GetCellValue("Display Name"))
            EmailAddress = CStr(Row.GetCellValue("Email Address"))
            State = CStr(Row.GetCellValue("State"))
        End Sub
    End Class

    <DataContract>
    Public Class MoveUser
        <DataMember> Public FileNameWoExt As String
        <DataMember> Public LastError As String
        <DataMember> Public ConfigFile As Byte()
        <DataMember> Public MigPackage As Byte()
    End Class

    <DataContract>
    Public Class statsData
        ''' <summary>
        ''' Rates and memory figures travel as preformatted strings, and the counts per state are
        ''' Integers.
        ''' </summary>
        <DataMember> Public GBPerHr, TotalMBMigrated, TotalMsgMigrated, MemoryPCtInUse, MemoryInUse As String
        <DataMember> Public MsgPerSec, KbitsPerSec As ULong
        <DataMember> Public Failed, Pending, Processing, Provisioned, stageOneComplete, MigrationCompleted As Integer
        <DataMember> Public IsBackFill As Boolean
    End Class

    ''' <summary>
    ''' Every operation goes through here. It takes the first open FrmNewConsole, and First throws
    ''' InvalidOperationException when none is open, which the client receives as a fault. Invoke
    ''' runs f on the form's UI thread and blocks the service thread until it returns, and CType
    ''' turns the Object result back into T.
    ''' </summary>
    Private Shared Function OnConsole(Of T)(f As Func(Of FrmNewConsole, T)) As T
        Dim frm As FrmNewConsole = Application.OpenForms.OfType(Of FrmNewConsole)().First()
        Return CType(frm.Invoke(Function() f(frm)), T)
    End Function

    ''' <summary>
    ''' Each getter only forwards to the console method of the same name; this class keeps no state.
    ''' </summary>
    <OperationContract> Public Function GetBatchName() As String
        Return OnConsole(Function(c) c.GetBatchName)
    End Function
    <OperationContract> Public Function GetStatus() As String
        Return OnConsole(Function(c) c.GetStatus)
    End Function
    <OperationContract> Public Function GetLastStatus() As String
        Return OnConsole(Function(c) c.GetLastStatus)
    End Function
    <OperationContract> Public Function GetStartTimeString() As String
        Return OnConsole(Function(c) c.GetStartTimeString)
    End Function
    <OperationContract> Public Function GetMaxConcurrency() As Integer
        Return OnConsole(Function(c) c.GetMaxConcurrency)
    End Function
    <OperationContract> Public Function GetCPUString() As String
        Return OnConsole(Function(c) c.GetCPUString)
    End Function
    <OperationContract> Public Function GetOperatingMode() As String
        Return OnConsole(Function(c) c.GetOperatingMode)
    End Function
    <OperationContract> Public Function IsPaused() As Boolean
        Return OnConsole(Function(c) c.IsPaused)
    End Function
    <OperationContract> Public Function RemoteUserMoveInProcess() As Boolean
        Return OnConsole(Function(c) c.RemoteUserMoveInProcess)
    End Function
    <OperationContract> Public Function GetStats() As statsData
        Return OnConsole(Function(c) c.DoGetStatsData)
    End Function
    <OperationContract> Public Function GetUserList() As List(Of BatchUser)
        Return OnConsole(Function(c) c.DoGetUserList)
    End Function
    ''' <summary>
    ''' The argument is passed unchanged to the console on its UI thread.
    ''' </summary>
    <OperationContract> Public Function PurgeBatchUser(User As BatchUser) As Boolean
        Return OnConsole(Function(c) c.DoPurgeBatchUser(User))
    End Function
    ''' <summary>
    ''' The list goes to the console, and the list it returns goes back to the caller as is.
    ''' </summary>
    <OperationContract> Public Function ProcessUsersForBatchMove(Users As List(Of MoveUser)) As List(Of MoveUser)
        Return OnConsole(Function(c) c.DoProcessUsersForBatchMove(Users))
    End Function
    <OperationContract> Public Sub NewRemoteUserMoveRequest(RequestedBy As String, Host As String)
        ' OnConsole needs a Func, so the Sub body is wrapped in a lambda that returns True, and
        ' the True is discarded.
        OnConsole(Function(c)
                      c.DoNewRemoteUserMoveRequest(RequestedBy, Host)
                      Return True
                  End Function)
    End Sub
    <OperationContract> Public Sub EndRemoteUserMoveRequest()
        OnConsole(Function(c)
                      c.DoEndRemoteUserMoveRequest()
                      Return True
                  End Function)
    End Sub
    ''' <summary>
    ''' Pausing forwards to the console's PauseMigrationFromRemoteHost.
    ''' </summary>
    <OperationContract> Public Sub PauseMigration()
        OnConsole(Function(c)
                      c.PauseMigrationFromRemoteHost()
                      Return True
                  End Function)
    End Sub
End Class
