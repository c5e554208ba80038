' Shows one licence's details in a panel whose header controls are the only storage: each property
' reads and writes its header's text, so values go through text formatting both ways. FillData
' pushes the main fields through the property setters, which lets the date setters format the text
' and colour an expired date. The quantity and its comparison operation share one tuple kept in
' the quantity header's Tag, and either setter rebuilds the shown text from both halves. Clicking
' the licence ID button reads the values back through the getters into a text summary on the
' clipboard.
Imports System.ComponentModel, Microsoft.VisualBasic.DateAndTime
Imports Modioti

Public Class pnlLicenseDetail
    ''' <summary>
    ''' Goes through the setters rather than the controls, so the dates get long-date text and the
    ''' expiry check; contact email, licence type and quantity are not set here, so callers set
    ''' those separately.
    ''' </summary>
    Public Sub FillData(Company As String, Address As String, ContactName As String, ContactPhone As String,
                        PurchaseDate As Date, ExpireDate As Date, Environments As Dictionary(Of Guid, String))
        Me.Company = Company
        Me.Address = Address
        Me.ContactName = ContactName
        Me.ContactPhone = ContactPhone
        Me.PurchaseDate = PurchaseDate
        Me.ExpireDate = ExpireDate
    End Sub
    <Category("< Class Properties >")>
    Public Property LicenseID As String
        Get
            Return btnLicenseID.Text
        End Get
        Set(ByVal Value As String)
            btnLicenseID.Text = Value
        End Set
    End Property

    <Category("< Class Properties >")>
    Public Property Company As String
        Get
            Return hdrCompanyName.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrCompanyName.Values.Description = Value
        End Set
    End Property
    <Category("< Class Properties >")>
    Public Property Address As String
        Get
            Return hdrCompanyAddress.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrCompanyAddress.Values.Description = Value
        End Set
    End Property

    <Category("< Class Properties >")>
    Public Property ContactName As String
        Get
            Return hdrContactName.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrContactName.Values.Description = Value
        End Set
    End Property
    <Category("< Class Properties >")>
    Public Property ContactPhone As String
        Get
            Return hdrContactPhone.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrContactPhone.Values.Description = Value
        End Set
    End Property

    <Category("< Class Properties >")>
    Public Property ContactEmail As String
        Get
            Return hdrContactEmail.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrContactEmail.Values.Description = Value
        End Set
    End Property

    <Category("< Class Properties >")>
    Public Property PurchaseDate As Date
        Get
            ' Parses the long-date text the setter wrote, so the time of day is lost and the
            ' result is midnight; parsing uses the current culture and throws if the header text
            ' is empty or not a date.
            Return Date.Parse(hdrPurchaseDate.Values.Description)
        End Get
        Set(ByVal Value As Date)
            hdrPurchaseDate.Values.Description = Value.Date.ToLongDateString
        End Set
    End Property

    <Category("< Class Properties >")>
    Public Property ExpireDate As Date
        Get
            Return Date.Parse(hdrExpireDate.Values.Description)
        End Get
        Set(ByVal Value As Date)
            hdrExpireDate.Values.Description = Value.Date.ToLongDateString
            ' Today() is midnight, so a Value later in the current day is not past it; only an
            ' expiry day before the current day turns the text red.
            If Today() > Value Then
                hdrExpireDate.StateCommon.Content.ShortText.Color1 = Color.Red
                hdrExpireDate.StateCommon.Content.LongText.Color1 = Color.Red
            Else
                ' Nothing converted to Color is the empty colour, which removes the red override
                ' when a later date is set.
                hdrExpireDate.StateCommon.Content.ShortText.Color1 = CType(Nothing, Color)
                hdrExpireDate.StateCommon.Content.LongText.Color1 = CType(Nothing, Color)
            End If
        End Set
    End Property
    <Category("< Class Properties >")>
    Public Property LicenseType As String
        Get
            Return hdrLicenseType.Values.Description
        End Get
        Set(ByVal Value As String)
            hdrLicenseType.Values.Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, so the form designer writes no value and the Tag tuple
    ''' only exists once code sets this or the operation.
    ''' </summary>
    <Category("< Class Properties >")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LicenseQuantity As Integer
        Get
            ' Tag holds an (operation, quantity) tuple read late-bound; with no Tag yet the
            ' quantity reads as 0.
            Return If(hdrLicenseQuantity.Tag Is Nothing = True, 0, hdrLicenseQuantity.Tag.Item2)
        End Get
        Set(ByVal Value As Integer)

            ' Keeps any operation already stored and defaults to EqualTo, so setting the quantity
            ' or the operation first gives the same final tuple.
            If hdrLicenseQuantity.Tag Is Nothing = True Then
                hdrLicenseQuantity.Tag = (ValueOperation.EqualTo, Value)
            Else
                hdrLicenseQuantity.Tag = (hdrLicenseQuantity.Tag.Item1, Value)
            End If
            ' For example, quantity 1500 with EqualTo shows "1,500" (N0 adds group separators and
            ' no decimals); any other operation is put in front as its text in parentheses.
            If hdrLicenseQuantity.Tag.Item1 = ValueOperation.EqualTo Then
                hdrLicenseQuantity.Values.Description = $"{Value:N0}"
            Else
                hdrLicenseQuantity.Values.Description = $"({hdrLicenseQuantity.Tag.Item1}) {Value:N0}"
            End If
        End Set
    End Property
    <Category("< Class Properties >")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LicenseQuantityOperation As Modioti.ValueOperation
        Get
            ' Returns 0, converted to the operation type, until a tuple exists.
            Return If(hdrLicenseQuantity.Tag Is Nothing = True, 0, hdrLicenseQuantity.Tag.Item1)
        End Get
        Set(ByVal Value As Modioti.ValueOperation)
            If hdrLicenseQuantity.Tag Is Nothing = True Then
                ' A new tuple starts with quantity 0, so the header shows 0 until the quantity is
                ' set.
                hdrLicenseQuantity.Tag = (Value, 0)
            Else
                hdrLicenseQuantity.Tag = (Value, hdrLicenseQuantity.Tag.Item2)
            End If
            If Value = ValueOperation.EqualTo Then
                hdrLicenseQuantity.Values.Description = $"{hdrLicenseQuantity.Tag.Item2:N0}"
            Else
                hdrLicenseQuantity.Values.Description = $"({Value}) {hdrLicenseQuantity.Tag.Item2:N0}"
            End If
        End Set
    End Property

    Friend Property License As String

    Private Sub btnLicenseID_Click(sender As Object, e As EventArgs) Handles btnLicenseID.Click
        ' Builds the summary from the getters, not the stored fields; the dates are parsed again
        ' from the headers, so the "F" pattern prints a midnight time.
        Dim StringBuilder As New System.Text.StringBuilder
        StringBuilder.AppendLine("License Detail for Ellerix PF Analysis Toolbox")
        StringBuilder.AppendLine(New String("-"c, 80))
        StringBuilder.AppendLine($"License ID: {btnLicenseID.Text}")
        StringBuilder.AppendLine($"Company: {Company}")
        ' Stored addresses may span lines; joining them with commas keeps the summary's address on
        ' one line.
        StringBuilder.AppendLine($"Address: {Address.Replace(vbCrLf, ", ")}")
        StringBuilder.AppendLine($"Contact Name: {ContactName}")
        StringBuilder.AppendLine($"Contact Phone: {ContactPhone}")
        StringBuilder.AppendLine($"Contact Email: {ContactEmail}")
        StringBuilder.AppendLine($"Purchase Date: {PurchaseDate.ToString("F")}")
        StringBuilder.AppendLine($"Expiration Date: {ExpireDate.ToString("F")}")
        Clipboard.SetText(StringBuilder.ToString)
    End Sub
End Class
