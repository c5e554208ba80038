''' <summary>
''' Holds one log message, its EventLogEntryType and the moment the object was created, and formats
''' all three as one text line for output.
''' </summary>
Public Class LogEntry
    Public Sub New(logType As EventLogEntryType, logEntry As String)
        Me.LogType = logType
        Me.LogText = logEntry
    End Sub

    Private _LogType As System.Diagnostics.EventLogEntryType
    Public Property LogType As System.Diagnostics.EventLogEntryType
        Get
            Return _LogType
        End Get
        Set(value As System.Diagnostics.EventLogEntryType)
            _LogType = value
        End Set
    End Property

    Private _logText As String
    Public Property LogText As String
        Get
            Return _logText
        End Get
        Set(value As String)
            _logText = value
        End Set
    End Property
    ''' <summary>
    ''' Set once when the instance is created and has no setter, so it records creation time rather
    ''' than any time passed in.
    ''' </summary>
    Private _logDate As DateTime = DateTime.Now
    Public ReadOnly Property LogDate As DateTime
        Get
            Return _logDate
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' Uses the sortable "s" date format and pads the type to 20 characters, so "Warning" gets
        ' 13 trailing spaces. A tab follows each CRLF, which indents continuation lines.
        Return _logDate.ToString("s") & " :: " & LogType.ToString.PadRight(20, " "c) & " - " & LogText.Replace(vbCrLf, vbCrLf & vbTab)
    End Function
End Class
