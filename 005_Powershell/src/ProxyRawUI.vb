' Supplies the raw console interface that a PowerShell host must expose, with no real console
' behind it. Properties only hold whatever values are assigned, and the buffer and scrolling
' methods do nothing.
Imports System.Management.Automation
Imports System.Management.Automation.Host

Friend Class ProxyRawUI
    Inherits PSHostRawUserInterface

    ''' <summary>
    ''' Auto-implemented properties keep assigned values in memory. Reading one returns the last
    ''' value set, or the type default before any assignment.
    ''' </summary>
    Public Overrides Property BackgroundColor() As ConsoleColor
    Public Overrides Property BufferSize() As System.Management.Automation.Host.Size
    Public Overrides Property CursorPosition() As System.Management.Automation.Host.Coordinates
    Public Overrides Property CursorSize() As Integer
    Public Overrides Sub FlushInputBuffer()
    End Sub
    Public Overrides Property ForegroundColor() As ConsoleColor
    ''' <summary>
    ''' With an empty body this returns Nothing, so callers get no buffer array.
    ''' </summary>
    Public Overrides Function GetBufferContents(rectangle As System.Management.Automation.Host.Rectangle) As System.Management.Automation.Host.BufferCell(,)
    End Function
    ''' <summary>
    ''' Always False, which tells PowerShell that no key input is waiting.
    ''' </summary>
    Public Overrides ReadOnly Property KeyAvailable() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' These read-only auto-properties are never assigned, so both report a size of 0 by 0.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPhysicalWindowSize() As System.Management.Automation.Host.Size
    Public Overrides ReadOnly Property MaxWindowSize() As System.Management.Automation.Host.Size
    ''' <summary>
    ''' The empty body returns a default KeyInfo, and no key is ever read.
    ''' </summary>
    Public Overrides Function ReadKey(options As ReadKeyOptions) As System.Management.Automation.Host.KeyInfo
    End Function
    Public Overrides Sub ScrollBufferContents(source As System.Management.Automation.Host.Rectangle, destination As System.Management.Automation.Host.Coordinates, clip As System.Management.Automation.Host.Rectangle, fill As System.Management.Automation.Host.BufferCell)
    End Sub
    Public Overrides Sub SetBufferContents(origin As System.Management.Automation.Host.Coordinates, contents As System.Management.Automation.Host.BufferCell(,))
    End Sub
    Public Overrides Sub SetBufferContents(rectangle As System.Management.Automation.Host.Rectangle, fill As System.Management.Automation.Host.BufferCell)
    End Sub
    Public Overrides Property WindowPosition() As System.Management.Automation.Host.Coordinates
    Public Overrides Property WindowSize() As System.Management.Automation.Host.Size
    Public Overrides Property WindowTitle() As String
End Class
