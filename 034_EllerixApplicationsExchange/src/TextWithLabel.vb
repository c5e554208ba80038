' TextWithLabel: a caption label beside a bordered text box, used for the path and name fields of the profile config forms.
Imports ComponentFactory.Krypton.Toolkit

Public Class TextWithLabel
    Inherits UserControl

    Private ReadOnly _caption As New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(0, 6, 3, 0)}
    Private _captionFixedWidth As Boolean
    Public ReadOnly Property TextBorder As New KryptonGroup With {.Dock = DockStyle.Fill}
    Public ReadOnly Property TextBox As New KryptonTextBox With {.Dock = DockStyle.Fill}
    Public Property IgnoreOnValidation As Boolean

    Public Sub New()
        TextBorder.Panel.Controls.Add(TextBox)
        ' The caption is added after the bordered box, so it docks first and takes the left edge,
        ' and the Fill box gets only the width left over.
        Controls.Add(TextBorder)
        Controls.Add(_caption)
        ' Passes the inner box's TextChanged on as this control's own, so handlers attached to the
        ' control run when the user types.
        AddHandler TextBox.TextChanged, Sub(s, e) OnTextChanged(e)
    End Sub

    Public Property Label As String
        Get
            Return _caption.Text
        End Get
        Set(value As String)
            _caption.Text = value
        End Set
    End Property

    Public Property CaptionFixedWidth As Boolean
        Get
            Return _captionFixedWidth
        End Get
        Set(value As Boolean)
            _captionFixedWidth = value
            ' AutoSize is turned off so an explicit CaptionWidth is kept instead of being
            ' recomputed from the text.
            _caption.AutoSize = Not value
        End Set
    End Property

    Public Property CaptionWidth As Integer
        Get
            Return _caption.Width
        End Get
        Set(value As Integer)
            ' The width is ignored unless the width is fixed, so CaptionFixedWidth must be set
            ' first; setting 120 while it is False keeps the auto-sized width.
            If _captionFixedWidth Then _caption.Width = value
        End Set
    End Property

    Public Property [ReadOnly] As Boolean
        Get
            Return TextBox.ReadOnly
        End Get
        Set(value As Boolean)
            TextBox.ReadOnly = value
        End Set
    End Property

    Public Property IsPasswordTextbox As Boolean
        Get
            Return TextBox.UseSystemPasswordChar
        End Get
        Set(value As Boolean)
            TextBox.UseSystemPasswordChar = value
        End Set
    End Property

    ''' <summary>
    ''' Text reads and writes the inner box.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Text As String
        Get
            Return TextBox.Text
        End Get
        Set(value As String)
            TextBox.Text = value
        End Set
    End Property
End Class
