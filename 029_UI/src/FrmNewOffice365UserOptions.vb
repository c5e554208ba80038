Public Class FrmNewOffice365UserOptions
    ''' <summary>
    ''' Must be assigned before the form is shown, because the Load handler reads it to fill the UPN
    ''' suffix list. If it is Nothing or holds no items, Load shows a warning and sets DialogResult
    ''' to Cancel.
    ''' </summary>
    Public Office365Domains As List(Of Ellerix.MSOL.MSOLDomain)
    ''' <summary>
    ''' Created together with the form and filled only by the OK handler. After Cancel, or after a
    ''' failed validation, it keeps whatever values its own initialisation gave it.
    ''' </summary>
    Private _Office365UserCreateOptions As New Office365UserCreateOptions

    ''' <summary>
    ''' Gives the caller the options gathered by OK_Button_Click. Read it only when the dialog
    ''' returned OK, since on any other path the fields are never assigned from the controls.
    ''' </summary>
    ReadOnly Property Office365UserCreateOptions As Office365UserCreateOptions
        Get
            Return _Office365UserCreateOptions
        End Get
    End Property

    ''' <summary>
    ''' Runs the password checks only when RdoSpecifyPassword is checked, so in auto-generate mode
    ''' every check is skipped. Each failure shows a message and exits without setting DialogResult,
    ''' so the form stays open and the options object is left untouched.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Builds the policy text that is appended to the strength-failure message at the
        ' ValidatePassword step. It is only displayed and takes no part in any of the checks.
        Dim StrPolicy As String = "The password must contain at least one lowercase letter"
        StrPolicy = StrPolicy & vbCrLf & "The password must contain at least one uppercase letter"
        StrPolicy = StrPolicy & vbCrLf & "The password must contain at least one non-alphanumeric character"
        StrPolicy = StrPolicy & vbCrLf & "The password cannot contain any spaces, tabs, or line breaks"
        StrPolicy = StrPolicy & vbCrLf & "The length of the password must be 8-16 characters"

        If Me.RdoSpecifyPassword.Checked Then

            ' The empty check runs before the match check, so an empty first box reports the
            ' empty-field message even when the confirmation box holds text.
            If Me.txtNewPassword.Text = String.Empty Then
                MsgBox("The Password field cannot be empty.", MsgBoxStyle.Exclamation)
                Exit Sub
            ElseIf Not (Me.txtNewPassword.Text = Me.txtNewPassword2.Text) Then
                MsgBox("The Passwords do not match.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The call requires at least 8 characters and at least one uppercase letter, one
            ' lowercase letter, one digit and one other character. For example, "Passw0rd!"
            ' passes, while "Password1" fails because it has no non-alphanumeric character.
            If ValidatePassword(Me.txtNewPassword.Text, 8, 1, 1, 1, 1) = False Then
                MsgBox("The Password does not meet the minimum strength requirements." & vbNewLine & vbNewLine & StrPolicy, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If Me.txtNewPassword.Text.Length < 8 Then
                MsgBox("", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' These whitespace checks are needed even after the strength check. ValidatePassword
            ' counts a space, tab or line feed as a special character, so "Abcdefg1 " passes the
            ' check above and is rejected only here.
            If Me.txtNewPassword.Text.Contains(" ") Then
                MsgBox("", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If Me.txtNewPassword.Text.Contains(vbTab) Then
                MsgBox("", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' Only the line-feed character is tested. A carriage return is still counted as a
            ' special character by ValidatePassword and is not rejected by this step.
            If Me.txtNewPassword.Text.Contains(vbLf) Then
                MsgBox("", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        ' Stores the whole display text of the chosen entry, such as "US - United States", not
        ' just the two-letter code. Anything that needs the bare code must take the part before "
        ' - ".
        _Office365UserCreateOptions.CountryCode = CStr(Me.cboUserLocation.SelectedItem)
        _Office365UserCreateOptions.MakeUserChangePassword = Me.chkUserMustChangePassword.Checked
        ' Copied in both password modes. In auto-generate mode the disabled text box still
        ' supplies whatever text it last held, and UseAutoPassword, set on the next line, records
        ' which mode the user chose.
        _Office365UserCreateOptions.NewPassword = Me.txtNewPassword.Text
        _Office365UserCreateOptions.UseAutoPassword = Me.RdoAutoGenPassword.Checked

        ' The value comes from a list that Load filled only with domains whose status is Verified.
        ' If no domain was verified, nothing is selected when this line runs.
        _Office365UserCreateOptions.Office365SelectedUPNDomain = CStr(Me.cboSelectUPNSuffix.SelectedItem)

        ' Setting DialogResult to OK is what tells the caller that the options object has been
        ' filled. Close then dismisses the form.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaves the options object untouched, so the caller must check for Cancel before reading it.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Fills the UPN suffix list before the country list. When Office365Domains is Nothing or
    ''' empty, the user sees the same warning on both paths and the form's result is set to Cancel.
    ''' </summary>
    Private Sub FrmNewOffice365UserOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Not Office365Domains Is Nothing Then
            ' Besides being non-empty, the list must contain at least one Verified entry for a
            ' suffix to be offered. Entries with any other status are left out silently.
            If Office365Domains.Count <> 0 Then
                For Each item In Office365Domains
                    If item.Status = Ellerix.MSOL.MSOLDomain.DomainStatus.Verified Then
                        Me.cboSelectUPNSuffix.Items.Add(item.Name)
                    End If
                Next
                ' Selects the first verified domain so that OK has a value for the UPN suffix
                ' without the user choosing one. When no domain was added, the selection stays
                ' empty.
                If Me.cboSelectUPNSuffix.Items.Count > 0 Then
                    Me.cboSelectUPNSuffix.SelectedIndex = 0
                End If

            Else
                MsgBox("Could not retrieve a list of accepted domains from Office 365. Make sure you have at least one valid domain and try again.", MsgBoxStyle.Exclamation, "No Domains")
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            End If
        Else
            MsgBox("Could not retrieve a list of accepted domains from Office 365. Make sure you have at least one valid domain and try again.", MsgBoxStyle.Exclamation, "No Domains")
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
        ' Fills the location list and selects the default country. This runs after the domain
        ' handling on every path.
        DoCountryCodes()
    End Sub

#Region "Password Generation Functions"

    ''' <summary>
    ''' Counts the matches of each character class separately and compares each count with its
    ''' minimum, returning False at the first shortfall. The order of the checks only decides which
    ''' rule trips first, not the final result. For example, "Ab1!efgh" has length 8, one uppercase
    ''' letter, five lowercase letters, one digit and one special character, so it returns True. Len
    ''' of Nothing is 0, so a Nothing password fails whenever minLength is above zero.
    ''' </summary>
    Function ValidatePassword(ByVal pwd As String, Optional ByVal minLength As Integer = 8, Optional ByVal numUpper As Integer = 1, Optional ByVal numLower As Integer = 1, Optional ByVal numNumbers As Integer = 1, Optional ByVal numSpecial As Integer = 1) As Boolean

        ' Create a regular expression object for each character type
        Dim upper As New System.Text.RegularExpressions.Regex("[A-Z]")
        ' The classes cover only ASCII letters and digits. Accented letters, spaces and tabs
        ' therefore all fall into the special class on the regex line that follows.
        Dim lower As New System.Text.RegularExpressions.Regex("[a-z]")
        Dim number As New System.Text.RegularExpressions.Regex("[0-9]")
        Dim special As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]") 'It will consider all characters except 0-9, A-Z, a-z as special

        ' Check the length and make sure there are enough
        ' of each required character type
        If Len(pwd) < minLength Then Return False
        ' Because Matches counts every occurrence, passing a higher minimum, for example numUpper
        ' = 2, asks for that many characters of the class anywhere in the string, not for a run of
        ' them.
        If upper.Matches(pwd).Count < numUpper Then Return False
        If lower.Matches(pwd).Count < numLower Then Return False
        If number.Matches(pwd).Count < numNumbers Then Return False
        If special.Matches(pwd).Count < numSpecial Then Return False

        'If we reach here the password is valid
        Return True
    End Function

    ''' <summary>
    ''' Adds each entry as a "XX - Name" string in alphabetical order of the code. The chosen string
    ''' is later stored whole as the CountryCode option, so changing an entry's format changes what
    ''' callers receive.
    ''' </summary>
    Private Sub DoCountryCodes()
        ' source: http://en.wikipedia.org/wiki/List_of_the_ISO_3166_country_codes
        Me.cboUserLocation.Items.Add("AC - Ascension Island")
        Me.cboUserLocation.Items.Add("AD - Andorra")
        Me.cboUserLocation.Items.Add("AE - United Arab Emirates")
        Me.cboUserLocation.Items.Add("AF - Afghanistan")
        Me.cboUserLocation.Items.Add("AG - Antigua and Barbuda")
        Me.cboUserLocation.Items.Add("AI - Anguilla")
        Me.cboUserLocation.Items.Add("AL - Albania")
        Me.cboUserLocation.Items.Add("AM - Armenia")
        Me.cboUserLocation.Items.Add("AN - Netherlands Antilles")
        Me.cboUserLocation.Items.Add("AO - Angola")
        Me.cboUserLocation.Items.Add("AQ - Antarctica")
        Me.cboUserLocation.Items.Add("AR - Argentina")
        Me.cboUserLocation.Items.Add("AS - American Samoa")
        Me.cboUserLocation.Items.Add("AT - Austria")
        Me.cboUserLocation.Items.Add("AU - Australia")
        Me.cboUserLocation.Items.Add("AW - Aruba")
        Me.cboUserLocation.Items.Add("AX - Aland Islands")
        Me.cboUserLocation.Items.Add("AZ - Azerbaijan")
        Me.cboUserLocation.Items.Add("BA - Bosnia and Herzegovina")
        Me.cboUserLocation.Items.Add("BB - Barbados")
        Me.cboUserLocation.Items.Add("BD - Bangladesh")
        Me.cboUserLocation.Items.Add("BE - Belgium")
        Me.cboUserLocation.Items.Add("BF - Burkina Faso")
        Me.cboUserLocation.Items.Add("BG - Bulgaria")
        Me.cboUserLocation.Items.Add("BH - Bahrain")
        Me.cboUserLocation.Items.Add("BI - Burundi")
        Me.cboUserLocation.Items.Add("BJ - Benin")
        Me.cboUserLocation.Items.Add("BM - Bermuda")
        Me.cboUserLocation.Items.Add("BN - Brunei Darussalam")
        Me.cboUserLocation.Items.Add("BO - Bolivia")
        Me.cboUserLocation.Items.Add("BR - Brazil")
        Me.cboUserLocation.Items.Add("BS - Bahamas")
        Me.cboUserLocation.Items.Add("BT - Bhutan")
        Me.cboUserLocation.Items.Add("BV - Bouvet Island")
        Me.cboUserLocation.Items.Add("BW - Botswana")
        Me.cboUserLocation.Items.Add("BY - Belarus")
        Me.cboUserLocation.Items.Add("BZ - Belize")
        Me.cboUserLocation.Items.Add("CA - Canada")
        Me.cboUserLocation.Items.Add("CC - Cocos (Keeling) Islands")
        Me.cboUserLocation.Items.Add("CD - Congo, Democratic Republic")
        Me.cboUserLocation.Items.Add("CF - Central African Republic")
        Me.cboUserLocation.Items.Add("CG - Congo")
        Me.cboUserLocation.Items.Add("CH - Switzerland")
        Me.cboUserLocation.Items.Add("CI - Cote D'Ivoire (Ivory Coast)")
        Me.cboUserLocation.Items.Add("CK - Cook Islands")
        Me.cboUserLocation.Items.Add("CL - Chile")
        Me.cboUserLocation.Items.Add("CM - Cameroon")
        Me.cboUserLocation.Items.Add("CN - China")
        Me.cboUserLocation.Items.Add("CO - Colombia")
        Me.cboUserLocation.Items.Add("CR - Costa Rica")
        Me.cboUserLocation.Items.Add("CS - Czechoslovakia (former)")
        Me.cboUserLocation.Items.Add("CU - Cuba")
        Me.cboUserLocation.Items.Add("CV - Cape Verde")
        Me.cboUserLocation.Items.Add("CX - Christmas Island")
        Me.cboUserLocation.Items.Add("CY - Cyprus")
        Me.cboUserLocation.Items.Add("CZ - Czech Republic")
        Me.cboUserLocation.Items.Add("DE - Germany")
        Me.cboUserLocation.Items.Add("DJ - Djibouti")
        Me.cboUserLocation.Items.Add("DK - Denmark")
        Me.cboUserLocation.Items.Add("DM - Dominica")
        Me.cboUserLocation.Items.Add("DO - Dominican Republic")
        Me.cboUserLocation.Items.Add("DZ - Algeria")
        Me.cboUserLocation.Items.Add("EC - Ecuador")
        Me.cboUserLocation.Items.Add("EE - Estonia")
        Me.cboUserLocation.Items.Add("EG - Egypt")
        Me.cboUserLocation.Items.Add("EH - Western Sahara")
        Me.cboUserLocation.Items.Add("ER - Eritrea")
        Me.cboUserLocation.Items.Add("ES - Spain")
        Me.cboUserLocation.Items.Add("ET - Ethiopia")
        Me.cboUserLocation.Items.Add("EU - European Union")
        Me.cboUserLocation.Items.Add("FI - Finland")
        Me.cboUserLocation.Items.Add("FJ - Fiji")
        Me.cboUserLocation.Items.Add("FK - Falkland Islands (Malvinas)")
        Me.cboUserLocation.Items.Add("FM - Micronesia")
        Me.cboUserLocation.Items.Add("FO - Faroe Islands")
        Me.cboUserLocation.Items.Add("FR - France")
        Me.cboUserLocation.Items.Add("FX - France, Metropolitan")
        Me.cboUserLocation.Items.Add("GA - Gabon")
        Me.cboUserLocation.Items.Add("GB - Great Britain (UK)")
        Me.cboUserLocation.Items.Add("GD - Grenada")
        Me.cboUserLocation.Items.Add("GE - Georgia")
        Me.cboUserLocation.Items.Add("GF - French Guiana")
        Me.cboUserLocation.Items.Add("GG - Guernsey")
        Me.cboUserLocation.Items.Add("GH - Ghana")
        Me.cboUserLocation.Items.Add("GI - Gibraltar")
        Me.cboUserLocation.Items.Add("GL - Greenland")
        Me.cboUserLocation.Items.Add("GM - Gambia")
        Me.cboUserLocation.Items.Add("GN - Guinea")
        Me.cboUserLocation.Items.Add("GP - Guadeloupe")
        Me.cboUserLocation.Items.Add("GQ - Equatorial Guinea")
        Me.cboUserLocation.Items.Add("GR - Greece")
        Me.cboUserLocation.Items.Add("GS - S. Georgia and S. Sandwich Isls.")
        Me.cboUserLocation.Items.Add("GT - Guatemala")
        Me.cboUserLocation.Items.Add("GU - Guam")
        Me.cboUserLocation.Items.Add("GW - Guinea")
        Me.cboUserLocation.Items.Add("GY - Guyana")
        Me.cboUserLocation.Items.Add("HK - Hong Kong")
        Me.cboUserLocation.Items.Add("HM - Heard and McDonald Islands")
        Me.cboUserLocation.Items.Add("HN - Honduras")
        Me.cboUserLocation.Items.Add("HR - Croatia (Hrvatska)")
        Me.cboUserLocation.Items.Add("HT - Haiti")
        Me.cboUserLocation.Items.Add("HU - Hungary")
        Me.cboUserLocation.Items.Add("ID - Indonesia")
        Me.cboUserLocation.Items.Add("IE - Ireland")
        Me.cboUserLocation.Items.Add("IL - Israel")
        Me.cboUserLocation.Items.Add("IM - Isle of Man")
        Me.cboUserLocation.Items.Add("IN - India")
        Me.cboUserLocation.Items.Add("IO - British Indian Ocean Territory")
        Me.cboUserLocation.Items.Add("IQ - Iraq")
        Me.cboUserLocation.Items.Add("IR - Iran")
        Me.cboUserLocation.Items.Add("IS - Iceland")
        Me.cboUserLocation.Items.Add("IT - Italy")
        Me.cboUserLocation.Items.Add("JE - Jersey")
        Me.cboUserLocation.Items.Add("JM - Jamaica")
        Me.cboUserLocation.Items.Add("JO - Jordan")
        Me.cboUserLocation.Items.Add("JP - Japan")
        Me.cboUserLocation.Items.Add("KE - Kenya")
        Me.cboUserLocation.Items.Add("KG - Kyrgyzstan")
        Me.cboUserLocation.Items.Add("KH - Cambodia")
        Me.cboUserLocation.Items.Add("KI - Kiribati")
        Me.cboUserLocation.Items.Add("KM - Comoros")
        Me.cboUserLocation.Items.Add("KN - Saint Kitts and Nevis")
        Me.cboUserLocation.Items.Add("KP - Korea (North)")
        Me.cboUserLocation.Items.Add("KR - Korea (South)")
        Me.cboUserLocation.Items.Add("KW - Kuwait")
        Me.cboUserLocation.Items.Add("KY - Cayman Islands")
        Me.cboUserLocation.Items.Add("KZ - Kazakhstan")
        Me.cboUserLocation.Items.Add("LA - Laos")
        Me.cboUserLocation.Items.Add("LB - Lebanon")
        Me.cboUserLocation.Items.Add("LC - Saint Lucia")
        Me.cboUserLocation.Items.Add("LI - Liechtenstein")
        Me.cboUserLocation.Items.Add("LK - Sri Lanka")
        Me.cboUserLocation.Items.Add("LR - Liberia")
        Me.cboUserLocation.Items.Add("LS - Lesotho")
        Me.cboUserLocation.Items.Add("LT - Lithuania")
        Me.cboUserLocation.Items.Add("LU - Luxembourg")
        Me.cboUserLocation.Items.Add("LV - Latvia")
        Me.cboUserLocation.Items.Add("LY - Libya")
        Me.cboUserLocation.Items.Add("MA - Morocco")
        Me.cboUserLocation.Items.Add("MC - Monaco")
        Me.cboUserLocation.Items.Add("MD - Moldova")
        Me.cboUserLocation.Items.Add("ME - Montenegro")
        Me.cboUserLocation.Items.Add("MF - Saint Martin")
        Me.cboUserLocation.Items.Add("MG - Madagascar")
        Me.cboUserLocation.Items.Add("MH - Marshall Islands")
        Me.cboUserLocation.Items.Add("MK - F.Y.R.O.M. (Macedonia)")
        Me.cboUserLocation.Items.Add("ML - Mali")
        Me.cboUserLocation.Items.Add("MM - Myanmar")
        Me.cboUserLocation.Items.Add("MN - Mongolia")
        Me.cboUserLocation.Items.Add("MO - Macau")
        Me.cboUserLocation.Items.Add("MP - Northern Mariana Islands")
        Me.cboUserLocation.Items.Add("MQ - Martinique")
        Me.cboUserLocation.Items.Add("MR - Mauritania")
        Me.cboUserLocation.Items.Add("MS - Montserrat")
        Me.cboUserLocation.Items.Add("MT - Malta")
        Me.cboUserLocation.Items.Add("MU - Mauritius")
        Me.cboUserLocation.Items.Add("MV - Maldives")
        Me.cboUserLocation.Items.Add("MW - Malawi")
        Me.cboUserLocation.Items.Add("MX - Mexico")
        Me.cboUserLocation.Items.Add("MY - Malaysia")
        Me.cboUserLocation.Items.Add("MZ - Mozambique")
        Me.cboUserLocation.Items.Add("NA - Namibia")
        Me.cboUserLocation.Items.Add("NC - New Caledonia")
        Me.cboUserLocation.Items.Add("NE - Niger")
        Me.cboUserLocation.Items.Add("NF - Norfolk Island")
        Me.cboUserLocation.Items.Add("NG - Nigeria")
        Me.cboUserLocation.Items.Add("NI - Nicaragua")
        Me.cboUserLocation.Items.Add("NL - Netherlands")
        Me.cboUserLocation.Items.Add("NO - Norway")
        Me.cboUserLocation.Items.Add("NP - Nepal")
        Me.cboUserLocation.Items.Add("NR - Nauru")
        Me.cboUserLocation.Items.Add("NT - Neutral Zone")
        Me.cboUserLocation.Items.Add("NU - Niue")
        Me.cboUserLocation.Items.Add("NZ - New Zealand (Aotearoa)")
        Me.cboUserLocation.Items.Add("OM - Oman")
        Me.cboUserLocation.Items.Add("PA - Panama")
        Me.cboUserLocation.Items.Add("PE - Peru")
        Me.cboUserLocation.Items.Add("PF - French Polynesia")
        Me.cboUserLocation.Items.Add("PG - Papua New Guinea")
        Me.cboUserLocation.Items.Add("PH - Philippines")
        Me.cboUserLocation.Items.Add("PK - Pakistan")
        Me.cboUserLocation.Items.Add("PL - Poland")
        Me.cboUserLocation.Items.Add("PM - St. Pierre and Miquelon")
        Me.cboUserLocation.Items.Add("PN - Pitcairn")
        Me.cboUserLocation.Items.Add("PR - Puerto Rico")
        Me.cboUserLocation.Items.Add("PS - Palestinian Territory, Occupied")
        Me.cboUserLocation.Items.Add("PT - Portugal")
        Me.cboUserLocation.Items.Add("PW - Palau")
        Me.cboUserLocation.Items.Add("PY - Paraguay")
        Me.cboUserLocation.Items.Add("QA - Qatar")
        Me.cboUserLocation.Items.Add("RE - Reunion")
        Me.cboUserLocation.Items.Add("RO - Romania")
        Me.cboUserLocation.Items.Add("RS - Serbia")
        Me.cboUserLocation.Items.Add("RU - Russian Federation")
        Me.cboUserLocation.Items.Add("RW - Rwanda")
        Me.cboUserLocation.Items.Add("SA - Saudi Arabia")
        Me.cboUserLocation.Items.Add("SB - Solomon Islands")
        Me.cboUserLocation.Items.Add("SC - Seychelles")
        Me.cboUserLocation.Items.Add("SD - Sudan")
        Me.cboUserLocation.Items.Add("SE - Sweden")
        Me.cboUserLocation.Items.Add("SG - Singapore")
        Me.cboUserLocation.Items.Add("SH - St. Helena")
        Me.cboUserLocation.Items.Add("SI - Slovenia")
        Me.cboUserLocation.Items.Add("SJ - Svalbard & Jan Mayen Islands")
        Me.cboUserLocation.Items.Add("SK - Slovak Republic")
        Me.cboUserLocation.Items.Add("SL - Sierra Leone")
        Me.cboUserLocation.Items.Add("SM - San Marino")
        Me.cboUserLocation.Items.Add("SN - Senegal")
        Me.cboUserLocation.Items.Add("SO - Somalia")
        Me.cboUserLocation.Items.Add("SR - Suriname")
        Me.cboUserLocation.Items.Add("SS - South Sudan")
        Me.cboUserLocation.Items.Add("ST - Sao Tome and Principe")
        Me.cboUserLocation.Items.Add("SU - USSR (former)")
        Me.cboUserLocation.Items.Add("SV - El Salvador")
        Me.cboUserLocation.Items.Add("SY - Syria")
        Me.cboUserLocation.Items.Add("SZ - Swaziland")
        Me.cboUserLocation.Items.Add("TC - Turks and Caicos Islands")
        Me.cboUserLocation.Items.Add("TD - Chad")
        Me.cboUserLocation.Items.Add("TF - French Southern Territories")
        Me.cboUserLocation.Items.Add("TG - Togo")
        Me.cboUserLocation.Items.Add("TH - Thailand")
        Me.cboUserLocation.Items.Add("TJ - Tajikistan")
        Me.cboUserLocation.Items.Add("TK - Tokelau")
        Me.cboUserLocation.Items.Add("TM - Turkmenistan")
        Me.cboUserLocation.Items.Add("TN - Tunisia")
        Me.cboUserLocation.Items.Add("TO - Tonga")
        Me.cboUserLocation.Items.Add("TP - East Timor")
        Me.cboUserLocation.Items.Add("TR - Turkey")
        Me.cboUserLocation.Items.Add("TT - Trinidad and Tobago")
        Me.cboUserLocation.Items.Add("TV - Tuvalu")
        Me.cboUserLocation.Items.Add("TW - Taiwan")
        Me.cboUserLocation.Items.Add("TZ - Tanzania")
        Me.cboUserLocation.Items.Add("UA - Ukraine")
        Me.cboUserLocation.Items.Add("UG - Uganda")
        Me.cboUserLocation.Items.Add("UK - United Kingdom")
        Me.cboUserLocation.Items.Add("UM - US Minor Outlying Islands")
        Me.cboUserLocation.Items.Add("US - United States")
        Me.cboUserLocation.Items.Add("UY - Uruguay")
        Me.cboUserLocation.Items.Add("UZ - Uzbekistan")
        Me.cboUserLocation.Items.Add("VA - Vatican City State (Holy See)")
        Me.cboUserLocation.Items.Add("VC - Saint Vincent & the Grenadines")
        Me.cboUserLocation.Items.Add("VE - Venezuela")
        Me.cboUserLocation.Items.Add("VG - British Virgin Islands")
        Me.cboUserLocation.Items.Add("VI - Virgin Islands (U.S.)")
        Me.cboUserLocation.Items.Add("VN - Viet Nam")
        Me.cboUserLocation.Items.Add("VU - Vanuatu")
        Me.cboUserLocation.Items.Add("WF - Wallis and Futuna Islands")
        Me.cboUserLocation.Items.Add("WS - Samoa")
        Me.cboUserLocation.Items.Add("XK - Kosovo*")
        Me.cboUserLocation.Items.Add("YE - Yemen")
        Me.cboUserLocation.Items.Add("YT - Mayotte")
        Me.cboUserLocation.Items.Add("YU - Serbia and Montenegro (former Yugoslavia)")
        Me.cboUserLocation.Items.Add("ZA - South Africa")
        Me.cboUserLocation.Items.Add("ZM - Zambia")
        Me.cboUserLocation.Items.Add("ZR - Zaire")
        Me.cboUserLocation.Items.Add("ZW - Zimbabwe")

        ' Picks the default by exact text, so this string must match one of the added entries
        ' character for character. Otherwise no country is preselected.
        Me.cboUserLocation.SelectedItem = "US - United States"

    End Sub

    ''' <summary>
    ''' Uses the same ValidatePassword arguments as the OK handler, so the label agrees with the
    ''' strength check. A "strong" result does not promise that OK will accept the password, because
    ''' the confirmation match and the whitespace checks run only on OK.
    ''' </summary>
    Private Sub txtNewPassword_TextChanged(sender As Object, e As EventArgs) Handles txtNewPassword.TextChanged
        'Check Password strength and update the bg colour on the label.
        If Me.txtNewPassword.Text = String.Empty Then
            ' An empty box resets the label to its neutral prompt. The red colour is kept so that
            ' an empty password never looks acceptable.
            Me.lblPassStrength.Text = "password strength"
            Me.lblPassStrength.BackColor = Color.IndianRed
            Exit Sub
        End If

        If Me.ValidatePassword(Me.txtNewPassword.Text, 8, 1, 1, 1, 1) Then
            Me.lblPassStrength.Text = "strong"
            Me.lblPassStrength.BackColor = Color.LightGreen
        Else
            Me.lblPassStrength.Text = "weak"
            Me.lblPassStrength.BackColor = Color.IndianRed
        End If

    End Sub

    ''' <summary>
    ''' Disables both password boxes when auto-generation is chosen and unchecks the other option.
    ''' The boxes are not cleared, so any text already typed stays in them and is still copied to
    ''' NewPassword on OK.
    ''' </summary>
    Private Sub RdoAutoGenPassword_CheckedChanged(sender As Object, e As EventArgs) Handles RdoAutoGenPassword.CheckedChanged
        If Me.RdoAutoGenPassword.Checked Then
            Me.txtNewPassword.Enabled = False
            Me.txtNewPassword2.Enabled = False
            ' Unchecking the other radio button raises its CheckedChanged event. That handler acts
            ' only when its button is checked, so the two handlers do not call each other in a
            ' loop.
            Me.RdoSpecifyPassword.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the auto-generate handler: it re-enables both boxes for typing and confirming the
    ''' password, and unchecks the auto-generate option. The OK handler's checks apply only while
    ''' this button is checked.
    ''' </summary>
    Private Sub RdoSpecifyPassword_CheckedChanged(sender As Object, e As EventArgs) Handles RdoSpecifyPassword.CheckedChanged

        If Me.RdoSpecifyPassword.Checked Then
            Me.txtNewPassword.Enabled = True
            Me.txtNewPassword2.Enabled = True
            Me.RdoAutoGenPassword.Checked = False
        End If
    End Sub

#End Region

End Class
