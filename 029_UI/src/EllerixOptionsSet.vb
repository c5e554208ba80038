''' <summary>
''' Exposes the back colors and text of two child controls, OName and OValue, as properties, and
''' wraps each access in a Try block. A failing read returns a fallback value: Color.White, Nothing
''' or String.Empty. A failing write is swallowed. Setting OptionName also resizes OName to fit its
''' text.
''' </summary>
Public Class EllerixOptionsSet

    Public Property OptionNameBackColor As Color
        Get
            Try
                Return Me.OName.Appearance.BackColor
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
        Set(value As Color)
            Try
                Me.OName.Appearance.BackColor = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property OptionValueBackcolor As Color
        Get
            Try

                Return Me.OValue.Appearance.BackColor
            Catch ex As Exception
                Return Color.White

            End Try
        End Get
        Set(value As Color)
            Try
                Me.OValue.Appearance.BackColor = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property OptionName As String
        Get
            Try
                Return Me.OName.Text
            Catch ex As Exception
                ' Unlike OptionValue, which falls back to String.Empty, this getter returns
                ' Nothing when OName cannot be read.
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                Me.OName.Text = value
                Try
                    Dim sz As System.Drawing.Size
                    sz = New System.Drawing.Size
                    ' The width allows seven pixels per character and the height is kept, so a
                    ' 10-character name gives a width of 70. If resizing fails, the error is
                    ' ignored and the new text stays set.
                    sz.Width = (Me.OName.Text.Length * 7)
                    sz.Height = Me.OName.Size.Height
                    Me.OName.Size = sz
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The inner Try handles resize errors, so this runs only when setting the text
                ' fails. This assignment is outside any Try.
                Me.OName.Text = String.Empty
            End Try
        End Set
    End Property

    Public Property OptionValue As String
        Get
            Try
                Return Me.OValue.Text
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(value As String)
            Try
                Me.OValue.Text = value
            Catch ex As Exception
                Me.OValue.Text = String.Empty
            End Try

        End Set
    End Property

End Class
