Imports ComponentFactory.Krypton.Toolkit
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms.DataGridView
Imports System.Threading
''' <summary>
''' Form that edits a grid of credentials (address, user name, domain, password) and keeps them in
''' an encrypted .pwc file. The passwords dictionary maps each address to its grid row, so every
''' loader updates an existing row instead of adding a duplicate. Column 3 shows bullets while its
''' Tag holds the real password.
''' </summary>
Public Class frmPasswordFileConfig
    ''' <summary>
    ''' Holds a named system-wide mutex for as long as the object lives, so Save, LoadPWC and
    ''' Configured calls on the same path run one at a time, even across processes; it is meant for
    ''' a Using block.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' ReleaseMutex throws if this thread does not own the mutex, so that failure
                    ' is swallowed and the handle is still closed on the next line.
                    If m IsNot Nothing Then Try : m.ReleaseMutex() : Catch : End Try
                    If m IsNot Nothing Then m.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub


        Private m As System.Threading.Mutex

        Public Sub New(Name As String)
            Try
                ' A path such as C:\x\a.pwc becomes C__x_a.pwc; forward slashes are left as they
                ' are.
                Name = Name.Replace(":", "_").Replace("\", "_")   'Make sure name is valid for mutex names
                m = New System.Threading.Mutex(False, Name)
                ' Blocks until the mutex is free. An AbandonedMutexException still hands ownership
                ' to this thread, which is why it is caught and ignored.
                If m IsNot Nothing Then m.WaitOne()
            Catch ex As AbandonedMutexException

            End Try

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class
    ''' <summary>
    ''' TripleDES wrapper whose key and IV are both derived from one string, so encrypting and
    ''' decrypting must use the same string.
    ''' </summary>
    Private Class Encryption
        Private des As New TripleDESCryptoServiceProvider
        Private utf8 As New UTF8Encoding
        Private keyValue, iVValue As Byte()

        Property Key As Byte()
            Get
                Return Me.keyValue
            End Get
            Set(ByVal Value As Byte())
                Me.keyValue = Value
            End Set
        End Property

        Property iV As Byte()
            Get
                Return Me.iVValue
            End Get
            Set(ByVal Value As Byte())
                Me.iVValue = Value
            End Set
        End Property

        Sub New(key As String)
            ' The IV is the 8 bytes of the whole string's hash code widened to Long, matching the
            ' 8-byte TripleDES block.
            Me.New(keyStringToSizedBytes(key), BitConverter.GetBytes(CLng(key.GetHashCode())))
        End Sub

        ''' <summary>
        ''' Builds a 24-byte key by splitting the string into six pieces and taking the 4 bytes of
        ''' each piece's hash code.
        ''' </summary>
        Private Shared Function keyStringToSizedBytes(Key As String) As Byte()
            ' Strings under 6 characters get a padded copy appended. For example, "ab" becomes
            ' "ab" plus "ab" and four U+00A0 characters, 8 characters in all, so none of the six
            ' pieces below is empty.
            If Key.Length < 6 Then Key &= Key.PadRight(6, ChrW(160))
            ' ss is the length of each of the first five pieces. For a 13-character string ss is
            ' 2, the five pieces cover indexes 0 to 9, and the sixth takes the remaining 3
            ' characters from index 10.
            Dim ss As Integer = Key.Length \ 6, br As New List(Of Byte)
            For iii = 0 To 4
                br.AddRange(BitConverter.GetBytes(Key.Substring(iii * ss, ss).GetHashCode))
            Next
            br.AddRange(BitConverter.GetBytes(Key.Substring(5 * ss).GetHashCode))
            Return br.ToArray
        End Function

        Sub New(key() As Byte, iV() As Byte)
            Me.keyValue = key
            Me.iVValue = iV
        End Sub

        Function Decrypt(bytes() As Byte) As Byte()
            Return transform(bytes, des.CreateDecryptor(Me.keyValue, Me.iVValue))
        End Function

        Function Encrypt(bytes() As Byte) As Byte()
            Return Me.transform(bytes, Me.des.CreateEncryptor(Me.keyValue, Me.iVValue))
        End Function

        Function Decrypt(text As String) As String
            Dim input() As Byte = Convert.FromBase64String(text)
            Dim bytes() As Byte = Me.transform(input, Me.des.CreateDecryptor(Me.keyValue, Me.iVValue))
            Return Me.utf8.GetString(bytes)
        End Function

        Function Encrypt(text As String) As String
            Dim input() As Byte = Me.utf8.GetBytes(text)
            Return Convert.ToBase64String(Me.transform(input, Me.des.CreateEncryptor(Me.keyValue, Me.iVValue)))
        End Function

        ''' <summary>
        ''' Pushes the whole input through the given transform in one pass and returns the complete
        ''' output.
        ''' </summary>
        Private Function transform(input() As Byte, cryptoTransform As ICryptoTransform) As Byte()
            ' create the necessary streams
            Dim memStream As MemoryStream = New MemoryStream
            Dim cryptStream As CryptoStream = New CryptoStream(memStream, cryptoTransform, CryptoStreamMode.Write)
            ' transform the bytes as requested
            cryptStream.Write(input, 0, input.Length)
            ' When encrypting, FlushFinalBlock writes the padded last block; when decrypting, it
            ' checks and strips the padding. A wrong key or corrupt data surfaces here as a
            ' CryptographicException.
            cryptStream.FlushFinalBlock()
            ' Read the memory stream and convert it back into a byte array
            memStream.Position = 0
            ' VB array bounds are inclusive, so Length - 1 gives exactly Length bytes.
            Dim result((CInt(memStream.Length) - 1)) As Byte
            memStream.Read(result, 0, result.Length)
            ' close and release the streams
            memStream.Close()
            cryptStream.Close()
            ' hand back the encrypted buffer
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Native Crypt routine taking a string and a password; only Decrypt below calls it, to read
    ''' PMCC extra data.
    ''' </summary>
    Private Declare Function Crypt Lib "rc4.dll" (ByVal StringIn As String, ByVal Password As String) As String

    ''' <summary>
    ''' Returns True only when the file exists, can be read, is at least 4 bytes, decrypts, and has
    ''' a nonzero leading record count. A name without a slash is resolved the same way as in Save
    ''' and LoadPWC.
    ''' </summary>
    Public Shared Function Configured(FileName As String) As Boolean
        If String.IsNullOrEmpty(FileName) Then Return False
        If Not (FileName.Contains("\")) AndAlso Not (FileName.Contains("/")) Then
            If Not FileName.EndsWith(".pwc", StringComparison.OrdinalIgnoreCase) Then
                FileName &= ".pwc"
            End If
            ' For example, "work" becomes work.pwc in the user's local application data folder.
            FileName = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), FileName)
        End If
        If Not IO.File.Exists(FileName) Then Return False
        Using m As New MutexThis(FileName)
            Dim bytes() As Byte
            ' A read failure reports not configured instead of throwing.
            Try : bytes = IO.File.ReadAllBytes(FileName) : Catch : Return False : End Try
            If TypeOf bytes Is Array AndAlso bytes.Length < 4 Then Return False
            Dim enc As New Encryption("System.Microsoft.Windows.Forms+Services")
            ' Decryption errors are not caught here and reach the caller.
            Using read As New IO.BinaryReader(New IO.MemoryStream(enc.Decrypt(bytes)))
                ' The first Int32 is the row count written by Save, so a file saved from an empty
                ' grid counts as not configured.
                Return read.ReadInt32 <> 0
            End Using
        End Using
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Saves to the path fixed in the constructor, then closes the form.
        Save(Me.pwcFile)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Serializes every non-new grid row into a buffer, encrypts the buffer as a whole and
    ''' overwrites the file. Each record holds four BinaryWriter length-prefixed strings (address,
    ''' user, domain, password), an Int32 flag and one more string.
    ''' </summary>
    Private Sub Save(Filename As String)
        Dim outStream As New IO.BinaryWriter(New IO.MemoryStream)
        If Filename Is Nothing Then Throw New NullReferenceException("Filename cannot be null")
        If Not Filename.Contains("\") AndAlso Not Filename.Contains("/") Then
            If Not Filename.EndsWith(".pwc", StringComparison.OrdinalIgnoreCase) Then Filename &= ".pwc"
            Filename = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Filename)
        End If
        ' The dictionary is rebuilt from the rows being written, so afterwards it matches the
        ' grid.
        Me.passwords.Clear()
        ' Placeholder for the record count, which is only known after the loop.
        outStream.Write(0) 'Will replace it later after length calculated
        Dim cnt As Integer
        For Each row As DataGridViewRow In Me.gridPasswords.Rows
            If Not row.IsNewRow Then
                cnt += 1
                outStream.Write(Convert.ToString(row.Cells(0).Value))
                outStream.Write(Convert.ToString(row.Cells(1).Value))
                outStream.Write(Convert.ToString(row.Cells(2).Value))
                ' The password comes from the Tag, because after loading the Value of column 3
                ' holds only bullets.
                outStream.Write(Convert.ToString(row.Cells(3).Tag))
                If TypeOf row.Tag Is String() Then
                    outStream.Write(1)
                    ' LoadPWC splits on the same carriage return to rebuild the array.
                    outStream.Write(String.Join(ChrW(13), CType(row.Tag, String())))
                Else
                    outStream.Write(0)
                    ' With flag 0 a filler string is still written, so every record has the same
                    ' six fields for the reader.
                    outStream.Write("0000")
                End If
                Me.passwords(Convert.ToString(row.Cells(0).Value)) = row
            End If
        Next
        outStream.BaseStream.Position = 0
        ' An Int32 is written as 4 bytes, so this replaces exactly the placeholder at the start of
        ' the buffer.
        outStream.Write(cnt)
        Using m As New MutexThis(Filename)
            Dim enc As New Encryption("System.Microsoft.Windows.Forms+Services")
            ' FileMode.Create truncates an existing file, so its old contents are replaced rather
            ' than appended to.
            Using o As New IO.FileStream(Filename, IO.FileMode.Create)
                Dim data() As Byte = enc.Encrypt(DirectCast(outStream.BaseStream, IO.MemoryStream).ToArray)
                o.Write(data, 0, data.Length)
            End Using
            enc = Nothing
        End Using
    End Sub
    ''' <summary>
    ''' Merges the records of a .pwc file into the grid. With no name, or when Configured returns
    ''' False, nothing happens.
    ''' </summary>
    Private Sub LoadPWC(Optional Filename As String = "")
        If Not Configured(Filename) Then Exit Sub
        If Not Filename.Contains("\") AndAlso Not Filename.Contains("/") Then
            If Not Filename.EndsWith(".pwc", StringComparison.OrdinalIgnoreCase) Then Filename &= ".pwc"
            Filename = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Filename)
        End If
        Using m As New MutexThis(Filename)
            Dim bytes() As Byte = IO.File.ReadAllBytes(Filename)
            Dim enc As New Encryption("System.Microsoft.Windows.Forms+Services")
            Using stream As New IO.BinaryReader(New IO.MemoryStream(enc.Decrypt(bytes)))
                Dim cnt As Integer = stream.ReadInt32
                Dim row As DataGridViewRow
                ' Records are read until the stream ends; cnt is read only to move past the
                ' header.
                While stream.BaseStream.Position < stream.BaseStream.Length
                    Dim smtp As String = stream.ReadString
                    Dim username As String = stream.ReadString
                    Dim domain As String = stream.ReadString
                    Dim pass As String = stream.ReadString
                    Dim hasExtraData As Boolean = stream.ReadInt32 = 1
                    Dim ExtraData As String = stream.ReadString
                    ' Rows are matched by address, ignoring case, so loading the same file twice
                    ' updates rows instead of duplicating them.
                    If Me.passwords.ContainsKey(smtp) Then
                        row = Me.passwords(smtp)
                    Else
                        row = Me.gridPasswords.Rows(Me.gridPasswords.Rows.Add)
                        Me.passwords.Add(smtp, row)
                    End If
                    row.Cells(0).Value = smtp
                    row.Cells(1).Value = username
                    row.Cells(2).Value = domain
                    ' Value must be set before Tag. Setting Value raises CellValueChanged, which
                    ' copies the bullets into the Tag, and the next line then puts the real
                    ' password back.
                    row.Cells(3).Value = New String("•"c, pass.Length)
                    row.Cells(3).Tag = pass
                    ' When the flag is 0, the row keeps its existing Tag and the filler string is
                    ' discarded.
                    If hasExtraData Then row.Tag = ExtraData.Split(ChrW(13))
                End While


            End Using
            enc = Nothing
        End Using

    End Sub

    ''' <summary>
    ''' Keeps the Tag of column 3 equal to whatever was typed or set, which is what Save writes as
    ''' the password. Events with row index -1 are ignored.
    ''' </summary>
    Private Sub gridPasswords_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles gridPasswords.CellValueChanged
        If e.ColumnIndex = 3 AndAlso e.RowIndex > -1 Then
            Me.gridPasswords.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = Me.gridPasswords.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        End If
    End Sub

    Private Sub btnImportPWC_Click(sender As Object, e As EventArgs) Handles btnImportPWC.Click
        Dim openFD As New OpenFileDialog()
        openFD.Title = "Select an existing PWC file"
        openFD.AddExtension = True
        openFD.AutoUpgradeEnabled = True
        openFD.CheckFileExists = True
        openFD.CheckPathExists = True
        openFD.DefaultExt = ".pwc"
        openFD.DereferenceLinks = True
        openFD.Filter = "Password Configuration Files|*.pwc|All files (*.*)|*.*"
        openFD.FilterIndex = 0
        openFD.Multiselect = False
        ' Any loading error is shown in a message box, with the full exception text if Shift is
        ' held. Rows added before the failure stay in the grid.
        If openFD.ShowDialog(Me) = DialogResult.OK Then
            Try
                LoadPWC(openFD.FileName)
            Catch ex As Exception
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error loading PWC")
                Else
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error loading PWC")
                End If
            End Try
        End If
        openFD.Dispose()
        openFD = Nothing

    End Sub

    Private Sub btnExportPWC_Click(sender As Object, e As EventArgs) Handles btnExportPWC.Click
        Dim saveFD As New System.Windows.Forms.SaveFileDialog()
        saveFD.Title = "Enter a filename for the PWC export file..."
        saveFD.AddExtension = True
        saveFD.AutoUpgradeEnabled = True
        saveFD.CheckFileExists = False
        saveFD.CheckPathExists = True
        saveFD.DefaultExt = ".pwc"
        saveFD.DereferenceLinks = True
        saveFD.Filter = "Password Configuration Files (*.pwc)|*.pwc|All files (*.*)|*.*"
        saveFD.FilterIndex = 0
        If saveFD.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' The chosen path contains a folder, so Save uses it as given instead of resolving
                ' it into local application data.
                Save(saveFD.FileName)
            Catch ex As Exception
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error Exporting PWC File")
                Else
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Exporting PWC file")
                End If
            End Try

        End If
        saveFD.Dispose()
        saveFD = Nothing
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    Private Sub frmPasswordFileConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadPWC(Me.pwcFile)
    End Sub


    Private Sub btnSetText_Click(sender As Object, e As EventArgs) Handles btnSetText.Click
        ' InputBox returns "" on cancel, so cancelling or entering nothing changes no cells.
        Dim s As String = InputBox("Enter the new value here", "Setting multiple cells")
        If s = "" Then Exit Sub
        ' For password cells, the new value also reaches the Tag through CellValueChanged.
        For Each c As DataGridViewCell In Me.gridPasswords.SelectedCells
            c.Value = s
        Next
    End Sub

    ''' <summary>
    ''' Imports tab-separated lines of address, user, domain and password, skipping lines with fewer
    ''' than four fields. An error stops the import, but rows added before it remain.
    ''' </summary>
    Private Sub btnImportText_Click(sender As Object, ev As EventArgs) Handles btnImportText.Click
        Dim file As New OpenFileDialog()
        file.Title = "Select an import file"
        file.AddExtension = True
        file.AutoUpgradeEnabled = True
        file.CheckFileExists = True
        file.CheckPathExists = True
        file.DefaultExt = ".txt"
        file.DereferenceLinks = True
        file.Filter = "Text Files (*.txt)|*.txt|All files (*.*)|*.*"
        file.FilterIndex = 0
        file.Multiselect = False
        If file.ShowDialog(Me) = DialogResult.OK Then
            Try
                Dim result() As String = IO.File.ReadAllLines(file.FileName)
                For Each line In result
                    AddCreds(line)
                Next
            Catch ex As Exception
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error Importing Data")
                Else
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Importing Data")
                End If
            End Try

        End If
        file.Dispose()
        file = Nothing
    End Sub

    ''' <summary>
    ''' Each chosen file holds an Int32 entry count, then per entry a length-prefixed address, an
    ''' Int32 data length and that much data. Each file has its own Try, so a bad file is reported
    ''' and the next one is still read.
    ''' </summary>
    Private Sub btnImportPMCC_Click(sender As Object, e As EventArgs) Handles btnImportPMCC.Click
        Dim file As New OpenFileDialog()
        file.Title = "Select one or more PMCC files"
        file.AddExtension = True
        file.AutoUpgradeEnabled = True
        file.CheckFileExists = True
        file.CheckPathExists = True
        file.DefaultExt = ".pmcc"
        file.DereferenceLinks = True
        file.Filter = "Profile Manager Credential Collection Files (*.pmcc)|*.pmcc|All files (*.*)|*.*"
        file.FilterIndex = 0
        file.Multiselect = True

        If file.ShowDialog(Me) = DialogResult.OK Then
            For Each pfile In file.FileNames
                Try
                    Dim input As New IO.BinaryReader(New IO.MemoryStream(IO.File.ReadAllBytes(pfile)))
                    Dim total As Integer = input.ReadInt32
                    For indx = 1 To total
                        ' The prefix is a character count, read through the reader's default UTF-8
                        ' encoding.
                        Dim smtp As String = New String(input.ReadChars(input.ReadInt32))
                        Dim length As Integer = input.ReadInt32
                        If length > 0 Then
                            'No autoprofile data present
                            If input.ReadInt32 = 987654321 Then
                                ' The marker Int32 has already been consumed, so only length minus
                                ' 4 bytes remain to skip.
                                input.BaseStream.Position += (length - 4)
                            Else 'Extra data present
                                ' Steps back over the 4 bytes just peeked, so the data is read
                                ' from its start.
                                input.BaseStream.Position -= 4
                                Dim epass As String = New String(input.ReadChars(length))
                                ' The decrypted text is split on carriage returns. AddCreds(smtp,
                                ' values) needs at least six fields from this split.
                                Dim original() As String = Decrypt(epass, "Ellerix•StoredPa$$word•File").Split(ChrW(13))
                                AddCreds(smtp, original)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error Importing Data")
                    Else
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Importing Data")
                    End If
                End Try
            Next
        End If
        file.Dispose()
        file = Nothing
    End Sub

    ''' <summary>
    ''' Fills a row from a decrypted PMCC field array: index 4 is the user, 3 the domain and 5 the
    ''' password. Fewer than six fields throws IndexOutOfRangeException, which the caller reports.
    ''' The whole array becomes the row Tag, so Save stores it as extra data with flag 1.
    ''' </summary>
    Private Sub AddCreds(smtp As String, values As String())
        Dim SMTPAddress As String = smtp
        Dim Username As String = values(4)
        Dim UserDomain As String = values(3)
        Dim Password As String = values(5)

        Dim row As DataGridViewRow
        If Me.passwords.ContainsKey(SMTPAddress) Then
            row = Me.passwords.Item(SMTPAddress)
        Else
            row = Me.gridPasswords.Rows(Me.gridPasswords.Rows.Add)
            Me.passwords.Add(SMTPAddress, row)
        End If
        row.Cells(0).Value = SMTPAddress
        row.Cells(1).Value = Username
        row.Cells(2).Value = UserDomain
        ' As in LoadPWC, Value is set before Tag, so the handler's copy of the bullets is replaced
        ' by the real password.
        row.Cells(3).Value = New String("•"c, Password.Length)
        row.Cells(3).Tag = Password
        row.Tag = values
    End Sub

    ''' <summary>
    ''' The whole split line, including its first four fields, becomes the row Tag, so a later Save
    ''' writes it as extra data joined by carriage returns.
    ''' </summary>
    Private Sub AddCreds(line As String)
        Dim values As String() = line.Split(ChrW(9))
        If values.Length < 4 Then Exit Sub
        Dim SMTPAddress As String = values(0)
        Dim Username As String = values(1)
        Dim UserDomain As String = values(2)
        Dim Password As String = values(3)

        Dim row As DataGridViewRow
        If Me.passwords.ContainsKey(SMTPAddress) Then
            row = Me.passwords.Item(SMTPAddress)
        Else
            row = Me.gridPasswords.Rows(Me.gridPasswords.Rows.Add)
            Me.passwords.Add(SMTPAddress, row)
        End If
        row.Cells(0).Value = SMTPAddress
        row.Cells(1).Value = Username
        row.Cells(2).Value = UserDomain
        row.Cells(3).Value = New String("•"c, Password.Length)
        row.Cells(3).Tag = Password
        row.Tag = values
    End Sub
    ''' <summary>
    ''' Base64-decodes the text, turns the bytes into a string with the system default code page,
    ''' and passes that string and the password to Crypt.
    ''' </summary>
    Private Function Decrypt(ByVal Encrypted As String, ByVal Password As String) As String
        Dim bTmp() As Byte

        bTmp = System.Convert.FromBase64String(Encrypted)
        Dim sTmp As String = System.Text.ASCIIEncoding.Default.GetString(bTmp)


        Return Crypt(sTmp, Password)

    End Function

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        For Each c As DataGridViewCell In Me.gridPasswords.SelectedCells
            ' In column 3, CellValueChanged also copies the empty value into the Tag, so the
            ' stored password is cleared too.
            c.Value = ""
        Next
    End Sub

    Private Sub btnPrefix_Click(sender As Object, e As EventArgs) Handles btnPrefix.Click
        Dim s As String = InputBox("Enter the prefix here", "Setting multiple cells")
        If s = "" Then Exit Sub
        For Each c As DataGridViewCell In Me.gridPasswords.SelectedCells
            ' For password cells, the prefix goes in front of the real password in the Tag, not in
            ' front of the bullets. The result becomes the displayed value and, via
            ' CellValueChanged, the Tag.
            c.Value = s & If(c.ColumnIndex = 3, c.Tag, c.Value)
        Next
    End Sub

    Private Sub btnSuffix_Click(sender As Object, e As EventArgs) Handles btnSuffix.Click
        Dim s As String = InputBox("Enter the suffix here", "Setting multiple cells")
        If s = "" Then Exit Sub
        For Each c As DataGridViewCell In Me.gridPasswords.SelectedCells
            ' As with the prefix, password cells append to the Tag, and the result flows back into
            ' the Tag through CellValueChanged.
            c.Value = If(c.ColumnIndex = 3, c.Tag, c.Value) & s
        Next
    End Sub
    Private pwcFile As String = ""
    ''' <summary>
    ''' Keys are column 0 addresses compared ignoring case; values are the grid rows that show them.
    ''' </summary>
    Private passwords As New Dictionary(Of String, DataGridViewRow)(StringComparer.OrdinalIgnoreCase)
    Public Sub New(FileName As String)
        MyBase.New()
        ' Resolves the name as Save and Configured do, and stores it before InitializeComponent so
        ' the Load handler finds pwcFile already set.
        If FileName Is Nothing Then Throw New NullReferenceException("Filename cannot be null")
        If Not FileName.Contains("\") AndAlso Not FileName.Contains("/") Then
            If Not FileName.EndsWith(".pwc", StringComparison.OrdinalIgnoreCase) Then FileName &= ".pwc"
            FileName = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), FileName)
        End If
        Me.pwcFile = FileName
        Me.InitializeComponent()
    End Sub
End Class
