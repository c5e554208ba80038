' Wraps the child controls lbl and pic as one control. Text and LabelText both read and write
' lbl's text, and Image reads and writes pic's image. Padding, AutoSize and AutoSizeMode are
' re-exposed under the "< Class Properties >" designer category. TabStop is forced back to False
' when it changes and again on Load, which keeps the control out of the tab order.
Imports System.ComponentModel

Public Class IconLabel

    Public Overrides Property Text As String
        Get
            Return lbl.Text
        End Get
        Set(ByVal value As String)
            lbl.Text = value
        End Set
    End Property

    Protected Overrides Sub OnTabStopChanged(ByVal e As EventArgs)
        MyBase.OnTabStopChanged(e)
        ' Control raises TabStopChanged only when the value actually changes, so this reset fires
        ' one more pass at most and then stops.
        Me.TabStop = False
    End Sub
    ''' <summary>
    ''' Nullable so the getter can tell a Padding that was never assigned from one that was set
    ''' explicitly.
    ''' </summary>
    Private _pad As Padding?
    <Category("< Class Properties >")>
    Public Shadows Property Padding As Padding
        Get
            ' On the first read with nothing assigned, base Padding becomes 4 on every side. That
            ' value is cached, so later reads return it without touching the base again.
            If Not _pad.HasValue Then
                MyBase.Padding = New Padding(4)
                _pad = MyBase.Padding
            End If
            Return _pad.Value
        End Get
        Set(value As Padding)
            _pad = value
            MyBase.Padding = value
        End Set
    End Property
    ''' <summary>
    ''' Browsable plus Visible serialization makes the designer show this in the Properties window
    ''' and write it into generated code.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("< Class Properties >")>
    Public Overloads Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoSize = value
        End Set
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("< Class Properties >")>
    Public Overloads Property AutoSizeMode() As Windows.Forms.AutoSizeMode
        Get
            Return MyBase.AutoSizeMode
        End Get
        Set(ByVal value As Windows.Forms.AutoSizeMode)
            MyBase.AutoSizeMode = value
        End Set
    End Property
    ''' <summary>
    ''' Alias for Text, so setting either name changes the same lbl text.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("< Class Properties >")>
    Public Property LabelText() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("< Class Properties >")>
    Public Overloads Property Image() As Image
        Get
            Return pic.Image
        End Get
        Set(ByVal value As Image)
            pic.Image = value
            Threading.Thread.CurrentThread.Join(0)
        End Set
    End Property
    Private Sub IconLabel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.TabStop = False
    End Sub
End Class
