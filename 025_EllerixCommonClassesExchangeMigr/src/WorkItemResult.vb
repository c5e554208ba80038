''' <summary>
''' Carries the outcome of a work item as a fixed success flag, an integer code and an optional
''' exception, all set once in the constructor. The factory methods set the conventions: success
''' uses code 0 and no exception, a failure given only an exception uses code -1, and a failure can
''' carry a caller-supplied code. The narrowing conversion to Boolean treats Nothing as failure, so
''' CType(result, Boolean) needs no separate null check.
''' </summary>
Public Class WorkItemResult
    Private _ResultCode As Integer 'Readonly
    Private _ResultException As Exception 'Readonly
    Private _Success As Boolean 'Readonly

    'These properties are READ-ONLY
    Public ReadOnly Property ResultCode As Integer
        Get
            Return _ResultCode
        End Get
    End Property

    Public ReadOnly Property ResultException As Exception
        Get
            Return _ResultException
        End Get
    End Property

    Public ReadOnly Property Success As Boolean
        Get
            Return _Success
        End Get
    End Property

    Public Sub New(ByVal success As Boolean, ByVal resultCode As Integer, ByVal resultException As Exception)
        _Success = success
        _ResultCode = resultCode
        _ResultException = resultException
    End Sub

    Public Shared Function CreateFailedResult(ByVal ex As Exception) As WorkItemResult
        Return New WorkItemResult(False, -1, ex)
    End Function

    Public Shared Function CreateFailedResult(ByVal ErrorCode As Integer, ByVal ex As Exception) As WorkItemResult
        Return New WorkItemResult(False, ErrorCode, ex)
    End Function

    Public Shared Function CreateSuccessResult() As WorkItemResult
        Return New WorkItemResult(True, 0, Nothing)
    End Function

    Public Shared Narrowing Operator CType(ByVal o As WorkItemResult) As Boolean
        If o Is Nothing Then Return False Else Return o.Success
    End Operator

End Class
