' A user control that shows an image beside a text label, passing Text and Image straight through
' to its two child controls. It shows Padding, AutoSize and AutoSizeMode in the designer under one
' custom category, and keeps itself out of the tab order by turning TabStop off on load and
' whenever it changes.
Imports System.ComponentModel
Imports System.Threading

Public Class IconLabel
    Public Overrides Property Text As String
        Get
            Return lbl.Text
        End Get
        Set(value As String)
            lbl.Text = value
        End Set
    End Property

    Protected Overrides Sub OnTabStopChanged(e As EventArgs)
        MyBase.OnTabStopChanged(e)
        ' Undoes any attempt to make the control a tab stop; once the value is False, setting it
        ' again raises no further change event.
        Me.TabStop = False
    End Sub

    Private _pad As Padding?
    <Category("< Class Properties >")>
    Public Shadows Property Padding As Padding
        Get
            ' On the first read, padding defaults to 4 on every side and is also written to the
            ' base, so the layout matches the value returned.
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

    <Category("< Class Properties >")>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property AutoSize As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(value As Boolean)
            MyBase.AutoSize = value
        End Set
    End Property

    <Category("< Class Properties >")>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property AutoSizeMode As AutoSizeMode
        Get
            Return MyBase.AutoSizeMode
        End Get
        Set(value As AutoSizeMode)
            MyBase.AutoSizeMode = value
        End Set
    End Property

    <Category("< Class Properties >")>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property LabelText As String
        Get
            ' Goes through the overridden Text, so LabelText and Text both read and write the
            ' inner label.
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    <Category("< Class Properties >")>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Image As Image
        Get
            Return Me.pic.Image
        End Get
        Set(value As Image)
            Me.pic.Image = value
            Thread.CurrentThread.Join(0)
        End Set
    End Property

    Private Sub IconLabel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.TabStop = False
    End Sub
End Class
