' Supplies the ICSharpCode text editor with one PowerShell highlighting definition stored as an
' embedded resource. The constructor writes a small in-memory mode list naming that definition and
' parses it into SyntaxModes. The editor then asks GetSyntaxModeFile for the definition, which is
' read from the resource stream.
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.ComponentModel.Design

Public Class PowershellSyntax
    Implements ICSharpCode.TextEditor.Document.ISyntaxModeFileProvider
    Private _syntaxModes As New List(Of ICSharpCode.TextEditor.Document.SyntaxMode)

#Region " Syntax-modes "

    ''' <summary>
    ''' One stream is shared by every call, so each read rewinds it first.
    ''' </summary>
    Private _psMode As New MemoryStream(My.Resources.Power_shell)

#End Region

    Public Sub New()
        _psMode.Position = 0

        Dim _memoryStream As New MemoryStream
        Dim xt As New XmlTextWriter(_memoryStream, System.Text.Encoding.UTF8)
        Dim xd As New System.Xml.Linq.XDocument(
        <SyntaxModes version="1.0">
            <Mode extensions=".ps1" file="PowerShell.xshd" name="PowerShell"></Mode>
        </SyntaxModes>)

        xd.WriteTo(xt)
        ' Flushing pushes the buffered XML into the stream before it is read back.
        xt.Flush()
        ' Rewinding lets GetSyntaxModes parse the list from its start.
        _memoryStream.Position = 0
        _syntaxModes = ICSharpCode.TextEditor.Document.SyntaxMode.GetSyntaxModes(_memoryStream)
    End Sub

    Public Function GetSyntaxModeFile(ByVal syntaxMode As ICSharpCode.TextEditor.Document.SyntaxMode) As System.Xml.XmlTextReader Implements ICSharpCode.TextEditor.Document.ISyntaxModeFileProvider.GetSyntaxModeFile

        ' Only the mode named "PowerShell" is served; any other mode gets Nothing.
        If syntaxMode.Name = "PowerShell" Then
            _psMode.Position = 0
            Return New XmlTextReader(_psMode)
        End If

        Return Nothing
    End Function

    ReadOnly Property SyntaxModes() As System.Collections.Generic.ICollection(Of ICSharpCode.TextEditor.Document.SyntaxMode) Implements ICSharpCode.TextEditor.Document.ISyntaxModeFileProvider.SyntaxModes
        Get
            Return _syntaxModes
        End Get
    End Property

    Public Sub UpdateSyntaxModeList() Implements ICSharpCode.TextEditor.Document.ISyntaxModeFileProvider.UpdateSyntaxModeList
        ' nothing to do
    End Sub
End Class
