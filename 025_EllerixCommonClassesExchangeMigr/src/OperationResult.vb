Imports Mapi.NET

''' <summary>
''' Class OperationResult is a return object type that supplies a success flag, the name of the calling function and any Exception object thrown by the operation in question.
''' </summary>
<Serializable()> Public Class OperationResult

    'Member variables
    Private _resultMessage As String
    Private _CallingMethod As String  'A read only property specifying the calling method returning this object
    Private _OperationException As Exception  'A read only property referencing an Exception object or Nothing (Nil) is there was no exception thrown by the calling method
    Private _Success As Boolean  'A read only property defining the success or failure status of this request

    Public ReadOnly Property CallingMethod() As String
        Get
            Return _CallingMethod
        End Get
    End Property

    Public ReadOnly Property OperationException() As Exception
        Get
            Return _OperationException
        End Get
    End Property

    Public ReadOnly Property Success() As Boolean
        Get
            Return _Success
        End Get
    End Property

    Public Property Tag As String

    ''' <summary>
    ''' Constructor for the OperationResult object
    ''' </summary>
    ''' <param name="Success">A value defining wheather the result is a success or failure</param>
    ''' <param name="operationName">The calling method USE System.Reflection.MehodBase.GetCurrentMethod.Name</param>
    ''' <param name="operationException">Any Exception object thrown by the operation, or Nothing (Nil)</param>
    Public Sub New(ByVal Success As Boolean, ByVal operationName As String, Optional ByVal ResultMessage As String = "", Optional ByVal operationException As Exception = Nothing)
        _Success = Success
        _CallingMethod = operationName
        _OperationException = operationException
        _resultMessage = ResultMessage
    End Sub

    Public Sub ThrowErrorIfNotSuccess()
        ' A failure carrying no exception returns quietly, so callers that must stop on any
        ' failure have to test Success.
        If Not Success AndAlso OperationException IsNot Nothing Then
            Throw OperationException
        End If
    End Sub

    Public ReadOnly Property ResultMessage As String
        Get
            ' Never returns Nothing, even when Nothing was passed to the constructor.
            Return If(_resultMessage Is Nothing, "", _resultMessage)
        End Get
    End Property

    Public Shared Operator IsFalse(ByVal this As OperationResult) As Boolean
        Return Not this.Success
    End Operator

    Public Shared Operator IsTrue(ByVal this As OperationResult) As Boolean
        Return Not (this.Success = False)
    End Operator

    ''' <summary>
    ''' Returns a Boolean that is True on failure, so "If Not result Then" runs on failure. A
    ''' Nothing operand throws NullReferenceException.
    ''' </summary>
    Public Shared Operator Not(ByVal this As OperationResult) As Boolean
        Return (this.Success = False)
    End Operator

End Class
