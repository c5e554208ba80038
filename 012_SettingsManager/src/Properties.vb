' Wraps one registry key as a string-keyed dictionary of settings. Some values are stored under
' their plain name: strings, Integer, Long, byte arrays, string arrays, and enums backed by
' Integer or Long. Every other value is stored under "name:TypeFullName", so GetValueInternal can
' rebuild it from the type text. Every public accessor goes through the paired SetValue and
' GetValueInternal, and both use GetRegistryName to map a friendly name to the stored name. A
' serial number kept in a reserved "#...#" value is restamped on writes and loads. SaveSettings
' and LoadSettings move a key, and optionally its subkeys, to and from a flat binary stream of
' USN, VALUE and KEY records.
Imports System.Collections.Generic
Imports System.Net
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports EnEx
Imports System.Text.RegularExpressions
Imports System.ComponentModel

''' <summary>
''' All state lives in the registry key held by _rk, and every member reads or writes the registry
''' directly, with no cache.
''' </summary>
Public MustInherit Class Properties
    Implements IDictionary(Of String, Object)

    ''' <summary>
    ''' Overlays a Decimal and a Guid at offset 0. Both are 16 bytes wide, so a Decimal's bits can
    ''' leave as Guid.ToByteArray and come back through New Guid(bytes). SetValue and
    ''' GetValueInternal use this for Decimal values.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)>
    Private Structure DecimalConverter
        <FieldOffset(0)> Public DecimalValue As Decimal
        <FieldOffset(0)> Public GuidValue As Guid
        Public Shared Widening Operator CType(ByVal var As Decimal) As DecimalConverter
            Return New DecimalConverter With {.DecimalValue = var}
        End Operator
        Public Shared Widening Operator CType(ByVal var As Guid) As DecimalConverter
            Return New DecimalConverter With {.GuidValue = var}
        End Operator
        Public Shared Widening Operator CType(ByVal var() As Byte) As DecimalConverter
            ' A null array gives the default structure instead of throwing.
            If var Is Nothing Then Return Nothing
            ' The Guid constructor needs exactly 16 bytes, so other lengths are rejected here with
            ' a cast-specific message.
            If var.Length <> 16 Then Throw New InvalidCastException("The byte array value being converted must be 16 bytes in length.")
            Return New DecimalConverter With {.GuidValue = New Guid(var)}
        End Operator
    End Structure

    ''' <summary>
    ''' Same number as PropertyChangedSerialNumber; SaveKey writes it at the start of each key
    ''' section.
    ''' </summary>
    Public ReadOnly Property USN() As Long
        Get
            Return PropertyChangedSerialNumber
        End Get
    End Property
    ''' <summary>
    ''' A dictionary of additional, non-intrinsic types that can be used or assigned as Values in the Properties Collection or your custom settings collection. This dictionary is empty by default.
    ''' You can add your own types and conversion routines to this dictionary for types that are not natively supported.
    ''' To enable support for a type, the type must have either a TypeConverter or just a pair of implicit type conversion operators.
    ''' Some common examples of type conversions have been implemented in modDictionaryExtensions for types such as colors, points, rectangles, and font families
    ''' </summary>
    ''' <remarks></remarks>
    Private _TypeConverters As New Dictionary(Of Type, Object)
    ''' <summary>
    ''' Keyed by exact runtime type. SetValue looks up value.GetType, and GetValueInternal looks up
    ''' the type it resolves from the text after ":". Entries are Object, so ConvertTo and
    ''' ConvertFrom are called late-bound.
    ''' </summary>
    Protected ReadOnly Property TypeConverters As Dictionary(Of Type, Object)
        Get
            Return _TypeConverters
        End Get
    End Property

    ''' <summary>
    ''' Dictionary.Add throws if a converter for T is already registered, so each type can be
    ''' registered once per instance.
    ''' </summary>
    Protected Sub AddTypeConverter(Of T)(ToIntrinsic As Func(Of T, Object), FromIntrinsic As Func(Of Object, T))
        Dim TC As New TypeConverter(Of T)(ToIntrinsic, FromIntrinsic)
        _TypeConverters.Add(GetType(T), TC)
    End Sub

    ''' <summary>
    ''' This is the class's default indexer, so props("x") returns whether a subkey named "x" exists
    ''' (case-insensitive), not a stored value. The IDictionary Item is implemented privately by
    ''' ValueInternal.
    ''' </summary>
    Default ReadOnly Property HasChildSettings(name As String) As Boolean
        Get
            Return _rk.GetSubKeyNames.Any(Function(__) __.Equals(name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    ''' <summary>
    ''' Builds a new CustomSettings for the named child on every call; nothing is cached.
    ''' </summary>
    ReadOnly Property ChildSettings(name As String) As CustomSettings
        Get
            Return New CustomSettings(Me, name)
        End Get
    End Property

    ''' <summary>
    ''' Long.MaxValue marks a missing serial. On the first read, the serial is seeded with the
    ''' current tick count and written back, so later reads return the same number until a change
    ''' restamps it. Reading can therefore write to the registry.
    ''' </summary>
    Public ReadOnly Property PropertyChangedSerialNumber() As Long
        Get
            Dim res = _rk.GetValue(usnRegName, Long.MaxValue)
            If res = Long.MaxValue Then
                res = DateTime.Now.Ticks
                _rk.SetValue(usnRegName, res, RegistryValueKind.QWord)
            End If
            Return CLng(res)
        End Get
    End Property

    ''' <summary>
    ''' Stamps the current tick count, so a change made later normally gets a larger serial than an
    ''' earlier one.
    ''' </summary>
    Private Sub SetUSN()
        _rk.SetValue(usnRegName, DateTime.Now.Ticks, RegistryValueKind.QWord)
    End Sub

    ''' <summary>
    ''' Names that start and end with "#" are reserved. GetRegistryName passes them through
    ''' unchecked, SaveKey does not save them, and Keys does not list them.
    ''' </summary>
    Private Const usnRegName As String = "#PropChangeSerialNum#"
    ''' <summary>
    ''' Protected Friend so the nested Enumerator and derived classes can reach the key directly.
    ''' </summary>
    Protected Friend _rk As RegistryKey

    Sub New(key As RegistryKey)
        If key Is Nothing Then Throw New NullReferenceException("The registry key provided is null")
        _rk = key
    End Sub

    ''' <summary>
    ''' Opens or creates a child key under another instance's key. The parent's key must be
    ''' writable, because CreateSubKey needs write access.
    ''' </summary>
    Sub New(props As Properties, subKey As String)
        If props Is Nothing Then Throw New ArgumentException("The 'props' parameter of this constructor cannot be null")
        If String.IsNullOrEmpty(subKey) Then Throw New ArgumentException("The 'subKey' parameter of this constructor cannot be null or empty")
        ' Backslash is not in the allowed set, so subKey cannot name a nested path. "Window Pos"
        ' passes, while "a\b" and any accented letter throw.
        If Regex.IsMatch(subKey, "[^a-zA-Z0-9 .,!@#$%*&();=+_/?<>-]") Then Throw New ArgumentException("SubKey names must only consist of letters [a-z or A-Z], numbers [0-9], spaces, or the following other characters: .,!@#;$%*&()=+_/?<>-")
        _rk = props._rk.CreateSubKey(subKey)
    End Sub

    Private _parent As CustomSettings
    ''' <summary>
    ''' Works out the parent from the text of RegPath. For example,
    ''' "HKEY_CURRENT_USER\Software\App\Child" becomes "HKEY_CURRENT_USER\Software\App\", and the
    ''' hive prefix chooses the root. Only HKEY_CURRENT_USER and HKEY_LOCAL_MACHINE are handled; any
    ''' other hive, or a missing key, returns Nothing. A found parent is opened writable and cached
    ''' in _parent.
    ''' </summary>
    ReadOnly Property Parent() As CustomSettings
        Get
            If _parent Is Nothing Then
                Dim path$ = RegPath
                ' Trimming first keeps a trailing backslash from being taken as the last
                ' separator.
                path = path.Substring(0, path.TrimEnd("\"c).LastIndexOf("\") + 1)

                Dim rk As RegistryKey = Nothing
                Select Case path.Substring(0, RegPath.IndexOf("\")).ToUpper()
                    Case "HKEY_CURRENT_USER"
                        rk = Registry.CurrentUser.OpenSubKey(path.Substring(path.IndexOf("\") + 1), True)
                    Case "HKEY_LOCAL_MACHINE"
                        rk = Registry.LocalMachine.OpenSubKey(path.Substring(path.IndexOf("\") + 1), True)
                End Select
                If rk IsNot Nothing Then
                    _parent = New CustomSettings(rk)
                End If
            End If
            Return _parent
        End Get
    End Property
    ''' <summary>
    ''' RegistryKey.ToString gives the full key name, hive included, which Parent parses.
    ''' </summary>
    Friend ReadOnly Property RegPath() As String
        Get
            Return _rk.ToString
        End Get
    End Property

#Region " Get/Set Values "
    ''' <summary>
    ''' Calls value.GetType, so a null value throws; SetValue handles Nothing before it gets here.
    ''' </summary>
    Friend Shared Function IsIntrinsicType(value As Object) As Boolean
        Return IsIntrinsicType(value.GetType)
    End Function
    ''' <summary>
    ''' Enums count as intrinsic only when their underlying type is Integer or Long. Such an enum is
    ''' stored as its plain number, so a read returns the number rather than the enum. Enums backed
    ''' by Byte or Short fall to SetValue's suffixed path instead.
    ''' </summary>
    Friend Shared Function IsIntrinsicType(type As Type) As Boolean
        If type.IsEnum Then type = type.GetEnumUnderlyingType
        Select Case type
            Case GetType(String), GetType(Integer), GetType(Long), GetType(Byte()) 'Core, native types
                Return True
            Case GetType(String())
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns a value name from the registry that matches the Friendly Name specified by the 'Name' parameter. If such a value name doesn't exist, this returns Name as-is
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns>The value's registry name, including the type info</returns>
    ''' <remarks>This function is case-insensitive and finds the first matching value name that starts with or is the same as Name</remarks>
    Private Function GetRegistryName(name As String) As String
        ' Reserved internal names are returned unchanged, without the character check.
        If name.StartsWith("#") AndAlso name.EndsWith("#") Then Return name
        ' ":" is not allowed, so a friendly name can never contain the separator placed before the
        ' type suffix.
        If Regex.IsMatch(name, "[^a-zA-Z0-9 .,!@#$%*&();+_/?=<>-]") Then Throw New NotSupportedException("Value names must only consist of letters [a-z or A-Z], numbers [0-9], spaces, or the following other characters: .,!;@#$%*&()=+_/?<>-")
        ' Appending ":" keeps "Size" from matching "SizeX:..."; a stored
        ' "size:System.Drawing.Size" matches "Size" because the comparison ignores case.
        Dim regName As String = _rk.GetValueNames.FirstOrDefault(Function(s) s.StartsWith(name & ":", StringComparison.OrdinalIgnoreCase))
        If regName IsNot Nothing Then
            _rk.GetValueNames.FirstOrDefault(Function(s) s.Equals(name, StringComparison.OrdinalIgnoreCase))
        End If
        ' With no suffixed entry, the name comes back as given. That also covers a plain-named
        ' value, since registry names are case-insensitive.
        If regName Is Nothing Then Return name
        Return regName
    End Function

    ''' <summary>
    ''' Returns the text before the first ":", so "Size:System.Drawing.Size" gives "Size";
    ''' unsuffixed names come back whole.
    ''' </summary>
    Private Function GetFriendlyName(regName$) As String
        If Not regName.Contains(":") Then Return regName
        Return regName.Substring(0, regName.IndexOf(":"))
    End Function
    ''' <summary>
    ''' Reverses SetValue. Unsuffixed names are read raw, and suffixed names are converted according
    ''' to the type text after ":".
    ''' </summary>
    Private Function GetValueInternal(name As String) As Object
        Dim regName = GetRegistryName(name)
        ' Reserved and plain names are read by the name passed in, with no conversion.
        If regName.StartsWith("#") OrElse Not regName.Contains(":") Then
            'Internal value
            Return _rk.GetValue(name, Nothing)
        Else
            'get casted value
            Dim storedValue As Object = _rk.GetValue(regName, Nothing)
            ' A missing value reads as Nothing for every type, before any conversion is tried.
            If storedValue Is Nothing Then Return Nothing

            ' The suffix is a Type.FullName, and array types carry "[]", as in "System.Int32[]".
            ' This lets the array cases below match.
            Dim valueTypeName$ = regName.Substring(regName.IndexOf(":") + 1)
            Select Case valueTypeName
                ' SetValue stores Boolean as 0 or 1, so CBool turns 1 back into True.
                Case GetType(Boolean).FullName : Return CBool(storedValue)
                Case GetType(UInt16).FullName : Return CUShort(storedValue)
                Case GetType(Byte).FullName : Return CByte(storedValue)
                Case GetType(Integer).FullName : Return CInt(storedValue)
                Case GetType(SByte).FullName : Return CSByte(storedValue)
                Case GetType(UInteger).FullName : Return CUInt(storedValue)
                Case GetType(Long).FullName : Return CLng(storedValue)
                ' ULong, Single and Double were stored as BitConverter bytes, so they are decoded
                ' in the platform's byte order.
                Case GetType(ULong).FullName : Return BitConverter.ToUInt64(DirectCast(storedValue, Byte()), 0)
                ' SetValue wrote the round-trip "o" format, which DateTime.Parse reads back.
                Case GetType(DateTime).FullName : Return DateTime.Parse(CStr(storedValue))
                Case GetType(Single).FullName : Return BitConverter.ToSingle(DirectCast(storedValue, Byte()), 0)
                Case GetType(Double).FullName : Return BitConverter.ToDouble(DirectCast(storedValue, Byte()), 0)
                ' The 16 stored bytes become a Guid, and the overlay then exposes them as the
                ' original Decimal.
                Case GetType(Decimal).FullName : Return CType(DirectCast(storedValue, Byte()), DecimalConverter).DecimalValue
                Case GetType(Guid).FullName : Return New Guid(CStr(storedValue))
                Case GetType(TimeSpan).FullName : Return TimeSpan.Parse(CStr(storedValue))
                ' Numeric arrays were stored as multi-string text. An element that fails TryParse
                ' is dropped, so {"1","x","3"} reads back as {1,3}.
                Case GetType(UInt16()).FullName
                    Dim returnValue As New Generic.List(Of UInt16)
                    For Each s In CType(storedValue, String())
                        Dim v As UInt16
                        If UInt16.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case GetType(UInt32()).FullName
                    Dim returnValue As New Generic.List(Of UInt32)
                    For Each s In CType(storedValue, String())
                        Dim v As UInt32
                        If UInt32.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case GetType(UInt64()).FullName
                    Dim returnValue As New Generic.List(Of UInt64)
                    For Each s In CType(storedValue, String())
                        Dim v As UInt64
                        If UInt64.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case GetType(Int16()).FullName
                    Dim returnValue As New Generic.List(Of Int16)
                    For Each s In CType(storedValue, String())
                        Dim v As Int16
                        If Int16.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case GetType(Int32()).FullName
                    Dim returnValue As New Generic.List(Of Int32)
                    For Each s In CType(storedValue, String())
                        Dim v As Int32
                        If Int32.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case GetType(Int64()).FullName
                    Dim returnValue As New Generic.List(Of Int64)
                    For Each s In CType(storedValue, String())
                        Dim v As Int64
                        If Int64.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                ' Address strings that do not parse are dropped in the same way as the numeric
                ' arrays.
                Case GetType(IPAddress()).FullName
                    Dim returnValue As New Generic.List(Of IPAddress)
                    For Each s In CType(storedValue, String())
                        Dim v As IPAddress
                        If IPAddress.TryParse(s, v) Then returnValue.Add(v)
                    Next
                    Return returnValue.ToArray
                Case Else
                    'First try a CustomSettings typeConverter
                    Dim valueType As Type = Type.GetType(valueTypeName)
                    If valueType Is Nothing Then
                        For Each a In AppDomain.CurrentDomain.GetAssemblies
                            valueType = a.GetType(valueTypeName)
                            If valueType IsNot Nothing Then
                                ' The first assembly that yields a type with a registered
                                ' converter decides the result.
                                If TypeConverters.ContainsKey(valueType) Then
                                    'Call the settings's Typeconverter's ConvertFrom/ConvertTo routine
                                    Return TypeConverters.Item(valueType).ConvertFrom(storedValue)
                                End If
                            End If
                        Next
                    End If
                    If valueType IsNot Nothing AndAlso TypeConverters.ContainsKey(valueType) Then
                        'Call the settings's Typeconverter's ConvertFrom/ConvertTo routine
                        Return TypeConverters.Item(valueType).ConvertFrom(storedValue)
                    Else
                        'Otherwise restore it from its serialized form
                        Return FZ.Thaw(storedValue)
                    End If
            End Select
        End If
    End Function
    ''' <summary>
    ''' Writes a value and chooses its stored form: delete for Nothing, a plain name for intrinsic
    ''' types, or a "name:TypeFullName" entry otherwise.
    ''' </summary>
    Private Sub SetValue(name As String, value As Object)
        Dim regName As String = GetRegistryName(name)
        If value Is Nothing Then
            ' Assigning Nothing removes the value under whichever stored name it has; False means
            ' a missing value raises no error.
            _rk.DeleteValue(regName, False)
        ElseIf IsIntrinsicType(value) Then
            'Any type recognized as an "intrinsic type" is just stored into the registry as-is
            SetUSN()
            ' A value previously stored with a type suffix is deleted, so one friendly name keeps
            ' a single entry and GetRegistryName stops finding the old suffixed one.
            If regName.Contains(":") Then _rk.DeleteValue(regName, False)

            If value.GetType.IsEnum Then
                Select Case value.GetType.GetEnumUnderlyingType
                    Case GetType(Int16), GetType(UInt16), GetType(Byte), GetType(Integer), GetType(SByte)
                        value = CInt(value)
                    Case GetType(UInteger), GetType(Long)
                        value = CLng(value)
                    Case GetType(ULong)
                        ' A ULong enum becomes 8 bytes under a ULong suffix, which
                        ' GetValueInternal decodes with BitConverter.ToUInt64.
                        value = BitConverter.GetBytes(value)
                        name &= ":" & GetType(ULong).FullName
                End Select
            End If

            ' RegistryKey.SetValue without a kind stores a Long as text, so QWord is given
            ' explicitly to keep it numeric.
            If TypeOf value Is Long Then _rk.SetValue(name, value, RegistryValueKind.QWord) Else _rk.SetValue(name, value)
            Return
        End If

        'For any other value type, cast it as a string within the registry in an encoded form and place its value type as a new value at the end of the name in the form of
        'ValueName:TypeName
        If TypeConverters.ContainsKey(value.GetType) Then
            'Must use a registered type converter
            Dim newValue = TypeConverters(value.GetType).ConvertTo(value)
            _rk.SetValue(name & ":" & value.GetType.FullName, newValue)
        Else
            '##################################################################################
            'built-in type conversions
            regName = name & ":" & value.GetType.FullName
            Select Case value.GetType
                Case GetType(Boolean)
                    ' In VB, CInt(True) is -1, so Abs stores True as 1. A flag therefore becomes
                    ' DWord 1 under "Flag:System.Boolean".
                    value = Abs(CInt(value))
                ' Small integer types widen to Integer and are stored as DWord; the narrowing
                ' CUShort, CByte and similar calls in GetValueInternal restore them.
                Case GetType(UInt16), GetType(Int16), GetType(Byte), GetType(Integer), GetType(SByte)
                    value = CInt(value)
                Case GetType(UInteger), GetType(Long)
                    ' UInteger needs Long to hold values above Integer.MaxValue. This write gives
                    ' no QWord kind, so the number is stored as text and parsed back by CLng or
                    ' CUInt.
                    value = CLng(value)
                Case GetType(DateTime)
                    value = CDate(value).ToString("o")
                Case GetType(Single), GetType(Double), GetType(ULong)
                    ' The value is boxed, so the BitConverter.GetBytes overload is picked at run
                    ' time from its real type.
                    value = BitConverter.GetBytes(value)
                Case GetType(Decimal)
                    value = CType(CDec(value), DecimalConverter).GuidValue.ToByteArray
                Case GetType(Guid)
                    value = CType(value, Guid).ToString
                Case GetType(TimeSpan)
                    value = CType(value, TimeSpan).ToString
                ' Each element becomes its ToString text, and the string array is stored as a
                ' multi-string value.
                Case GetType(UInt16()), GetType(UInt32()), GetType(UInt64()), GetType(Int16()), GetType(Int32()), GetType(Int64())
                    Dim v As New List(Of String)
                    For Each i In value
                        v.Add(i.ToString)
                    Next
                    value = v.ToArray
                Case GetType(IPAddress())
                    value = CType(value, IPAddress()).Select(Function(ip) ip.ToString).ToArray
                Case Else
                    ' Enums backed by types other than Integer or Long end up here and are stored
                    ' as numbers under the enum's own type suffix.
                    If value.GetType.IsEnum Then
                        Select Case value.GetType.GetEnumUnderlyingType
                            Case GetType(Int16), GetType(UInt16), GetType(Byte), GetType(Integer), GetType(SByte)
                                value = CInt(value)
                            Case GetType(UInteger), GetType(Long)
                                value = CLng(value)
                            Case GetType(ULong)
                                value = BitConverter.GetBytes(value)
                        End Select
                    Else
                        value = FZ.Freeze(value, True, Nothing).ToArray
                    End If
            End Select

            ' The serial is stamped before the write.
            SetUSN()
            _rk.SetValue(regName, value)
        End If

    End Sub
#End Region

#Region " Save/Load Methods "

    ''' <summary>
    ''' Loads a SaveSettings image into this key. Values are added or overwritten, but existing
    ''' values and keys that are absent from the image stay. A fresh serial is stamped afterwards,
    ''' so the load counts as a change.
    ''' </summary>
    Public Sub LoadSettings(bytes() As Byte, Optional IncludeChildSettings As Boolean = True, Optional SettingsToIgnore() As String = Nothing)
        Dim RK = _rk
        Using rdr As New BinaryReader(New MemoryStream(bytes))
            LoadKey(RK, RK, "", rdr, IncludeChildSettings, SettingsToIgnore)
        End Using
        SetUSN()
    End Sub
    ''' <summary>
    ''' Reads only the leading record that SaveKey always writes first ("USN" and then an Int64),
    ''' giving the saved serial without loading. A wrong header returns Nothing, which is 0 for
    ''' Long.
    ''' </summary>
    Public Function GetUsnFromSettingsStream(settings As Byte()) As Long
        If settings.Length < 12 Then Return Nothing
        Using br As New BinaryReader(New MemoryStream(settings))
            Dim header$ = br.ReadString
            If header <> "USN" Then Return Nothing
            Return br.ReadInt64
        End Using
    End Function
    ''' <summary>
    ''' The stream has no end-of-key marker, and this loop runs until the stream ends. Because
    ''' SaveKey writes all of a key's values before any of its subkeys, each VALUE record belongs to
    ''' the most recent KEY. Each KEY record carries its path relative to the saved root, so
    ''' root.CreateSubKey places it correctly at any recursion depth.
    ''' </summary>
    Private Sub LoadKey(root As RegistryKey, RK As RegistryKey, path As String, rdr As BinaryReader, recurse As Boolean, SettingsToIgnore() As String)
        Dim curDir As String = path
        Do Until rdr.BaseStream.Position >= rdr.BaseStream.Length
            Dim curName As String = ""
            Dim command = rdr.ReadString
            ' Every key section saved by SaveKey starts with its own USN record. Here it is read
            ' and passed over.
            If command = "USN" Then
                Dim streamUsn = rdr.ReadInt64
                ' A stream that ends straight after the USN has nothing more to load.
                If rdr.BaseStream.Position >= rdr.BaseStream.Length Then Exit Sub
                command = rdr.ReadString
            End If
            curName = rdr.ReadString
            If command = "VALUE" Then
                ' The kind was written as an Int32 by SaveKey and chooses how the payload is read.
                Dim vk As RegistryValueKind = CType(rdr.ReadInt32, RegistryValueKind)
                Select Case vk
                    Case RegistryValueKind.Binary
                        Dim len = rdr.ReadInt32
                        ' SaveKey writes no payload after a zero length, so the loop moves
                        ' straight to the next record.
                        If len = 0 Then Continue Do
                        Dim v = rdr.ReadBytes(len)
                        RK.SetValue(curName, v)
                    Case RegistryValueKind.MultiString
                        Dim len = rdr.ReadInt32
                        If len = 0 Then Continue Do
                        Dim v(len - 1) As String
                        For i = 1 To len
                            v(i - 1) = rdr.ReadString
                        Next
                        RK.SetValue(curName, v)
                    Case RegistryValueKind.DWord
                        RK.SetValue(curName, rdr.ReadInt32)
                    Case RegistryValueKind.QWord
                        RK.SetValue(curName, rdr.ReadInt64)
                    Case RegistryValueKind.String
                        RK.SetValue(curName, rdr.ReadString)
                    Case RegistryValueKind.ExpandString
                        RK.SetValue(curName, rdr.ReadString, RegistryValueKind.ExpandString)
                    Case CType(5, RegistryValueKind)
                    Case CType(6, RegistryValueKind)
                End Select

            ElseIf command = "KEY" Then
                ' Without recursion, the first KEY record ends the load. By SaveKey's ordering,
                ' every top-level value comes before it.
                If Not recurse Then Exit Sub
                Dim newRKName As String = rdr.ReadString
                ' Ignore patterns are regular expressions, matched without regard to case against
                ' the accumulated path joined with this key's name.
                If SettingsToIgnore IsNot Nothing AndAlso SettingsToIgnore.Any(Function(a) Regex.IsMatch(curDir & "\" & curName, a, RegexOptions.IgnoreCase)) Then
                    'Do not open this key
                    SkipKeyValues(rdr)
                    Continue Do
                End If
                Dim newRK = root.CreateSubKey(newRKName)
                LoadKey(root, newRK, curDir & "\" & curName, rdr, recurse, SettingsToIgnore)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Reads past USN and VALUE records without applying them. At the first other record, it
    ''' rewinds to that record's start and returns, leaving it for LoadKey.
    ''' </summary>
    Private Sub SkipKeyValues(rdr As BinaryReader)
        Do Until rdr.BaseStream.Position >= rdr.BaseStream.Length
            Dim pos = rdr.BaseStream.Position
            Dim command = rdr.ReadString
            If command = "USN" Then
                rdr.ReadInt64()
            ElseIf command = "VALUE" Then
                ' VALUE records hold the name before the kind, in the same order that LoadKey
                ' reads them.
                rdr.ReadString()
                Select Case CType(rdr.ReadInt32, RegistryValueKind)
                    Case RegistryValueKind.Binary
                        rdr.ReadBytes(rdr.ReadInt32)
                    Case RegistryValueKind.MultiString
                        Dim len = rdr.ReadInt32
                        For i = 1 To len
                            rdr.ReadString()
                        Next
                    Case RegistryValueKind.DWord
                        rdr.ReadInt32()
                    Case RegistryValueKind.QWord
                        rdr.ReadInt64()
                    Case RegistryValueKind.String, RegistryValueKind.ExpandString
                        rdr.ReadString()
                End Select
            Else
                rdr.BaseStream.Position = pos
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns the whole image: a USN record, then this key's VALUE records, then a KEY record and
    ''' its section for each subkey when recursion is on.
    ''' </summary>
    Public Function SaveSettings(Optional IncludeChildSettings As Boolean = True, Optional SettingsToIgnore() As String = Nothing) As Byte()
        Using writer As New BinaryWriter(New MemoryStream)
            SaveKey(_rk, "", writer, IncludeChildSettings, SettingsToIgnore)
            Return DirectCast(writer.BaseStream, MemoryStream).ToArray
        End Using
    End Function
    ''' <summary>
    ''' Writes one key section. The USN is always this object's serial, so every nested section
    ''' repeats the same number.
    ''' </summary>
    Private Sub SaveKey(RK As RegistryKey, path As String, toStream As BinaryWriter, recurse As Boolean, settingsToIgnore() As String)
        toStream.Write("USN")
        toStream.Write(USN)
        Dim vals = RK.GetValueNames
        For Each v As String In vals
            ' Reserved "#...#" values such as the serial are not written, so loading never copies
            ' them into another key.
            If v.StartsWith("#") AndAlso v.EndsWith("#") Then Continue For
            toStream.Write("VALUE")
            toStream.Write(v)
            Dim vk = RK.GetValueKind(v)
            toStream.Write(CInt(vk))
            Select Case vk
                Case RegistryValueKind.Binary
                    Dim objbytes() As Byte = DirectCast(RK.GetValue(v), Byte())
                    toStream.Write(objbytes.Length)
                    ' A zero length stands alone with no payload, which LoadKey and SkipKeyValues
                    ' expect.
                    If objbytes.Length = 0 Then Continue For
                    toStream.Write(objbytes)
                Case RegistryValueKind.MultiString
                    Dim objstrings() As String = DirectCast(RK.GetValue(v), String())
                    toStream.Write(objstrings.Length)
                    If objstrings.Length = 0 Then Continue For
                    For Each objstr In objstrings
                        toStream.Write(objstr)
                    Next
                Case Else
                    ' RegistryKey.GetValue returns Object, so the BinaryWriter.Write overload is
                    ' picked late-bound: 4 bytes for a DWord, 8 for a QWord, and length-prefixed
                    ' text for strings. This matches the reads in LoadKey.
                    toStream.Write(RK.GetValue(v))
            End Select
        Next

        If recurse Then
            Dim subkeyNames = RK.GetSubKeyNames
            For Each subName In subkeyNames
                ' Builds the path relative to the saved root: "" and "A" give "A", and then "A"
                ' and "B" give "A\B". LoadKey later passes this to root.CreateSubKey.
                Dim curKey As String = String.Format("{0}\{1}", path, subName)
                If curKey.StartsWith("\") Then curKey = curKey.Substring(1)
                toStream.Write("KEY")
                toStream.Write(subName)
                toStream.Write(curKey)
                ' An ignored key still gets its KEY record but no content. A load run without
                ' matching patterns therefore creates it empty.
                If settingsToIgnore IsNot Nothing AndAlso settingsToIgnore.Any(Function(a) Regex.IsMatch(curKey, a, RegexOptions.IgnoreCase)) Then
                    'Do not save this key
                    Continue For
                End If
                ' Opened read-only, because saving only reads, and closed once its section is
                ' written.
                Using newRK As RegistryKey = RK.OpenSubKey(subName)
                    SaveKey(newRK, curKey, toStream, recurse, settingsToIgnore)
                End Using
            Next
        End If
    End Sub

#End Region

#Region " IDictionary(Of String, Object) Interface Implementation "

    ''' <summary>
    ''' Unlike Dictionary, an existing name is overwritten rather than raising an error.
    ''' </summary>
    Public Sub Add(item As KeyValuePair(Of String, Object)) Implements ICollection(Of KeyValuePair(Of String, Object)).Add
        SetValue(item.Key, item.Value)
    End Sub

    ''' <summary>
    ''' Deletes every value in this key, reserved ones like the serial included, while subkeys stay.
    ''' The serial is reseeded the next time it is read.
    ''' </summary>
    Public Sub Clear() Implements ICollection(Of KeyValuePair(Of String, Object)).Clear
        For Each s In _rk.GetValueNames
            _rk.DeleteValue(s, False)
        Next
    End Sub

    Public Function Contains(item As KeyValuePair(Of String, Object)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).Contains
        Dim RegName As String = GetRegistryName(item.Key)
        If RegName IsNot Nothing AndAlso ContainsKey(RegName) Then
            ' Compares the converted stored value with Equals on that value's runtime type.
            Return GetValueInternal(item.Key).Equals(item.Value)
        End If
        Return False
    End Function

    Public Sub CopyTo(array() As KeyValuePair(Of String, Object), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, Object)).CopyTo
        If array Is Nothing Then Throw New NullReferenceException("The 'array' parameter must not be null and must have the same or greater number of elements as this Properties object.")
        If arrayIndex > array.GetUpperBound(0) Then Throw New ArgumentOutOfRangeException("The 'arrayIndex' value of " & arrayIndex & vbTab & "is greater than the largest index in 'array'")
        ' Count includes reserved entries, and so does the enumeration, so the space check and the
        ' copy loop agree.
        If Me.Count > array.Length - arrayIndex Then Throw New ArgumentException("The number of items in this Propeorties object is greater than the number of available elements in 'array'")
        For Each item In Me
            array(arrayIndex) = item
            arrayIndex += 1
        Next
    End Sub

    Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, Object)).Count
        Get
            ' Counts every stored value, including reserved "#...#" entries, whereas Keys leaves
            ' those out.
            Return _rk.GetValueNames.Length
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).IsReadOnly
        Get
            ' Probes writability by creating and deleting a randomly named subkey. Any exception
            ' counts as read-only, and each call attempts a real write.
            Try
                Dim newKey As String = Guid.NewGuid().ToString()
                _rk.CreateSubKey(newKey, RegistryKeyPermissionCheck.ReadWriteSubTree).Close()
                _rk.DeleteSubKey(newKey, False)
                Return False
            Catch ex As Exception
                Return True
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Renames the specified CurrentName to the NewName. If ValueName doesn't exist, this function does nothing and returns True; otherwise, it returns True if the rename succeeded and False if it failed. It does not throw exceptions
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RenameValue(CurrentName$, NewName$) As Boolean
        ' The value is read converted and then re-stored under NewName, where SetValue gives it a
        ' suffix from its current type. A missing value reads as Nothing and leaves both names
        ' untouched.
        Dim value = ValueInternal(CurrentName)
        If value Is Nothing Then Return True
        ValueInternal(NewName) = value
        Remove(CurrentName)
        Return True
    End Function

    Public Function Remove(item As KeyValuePair(Of String, Object)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).Remove
        ' Deletes only when the stored value equals item.Value, as the ICollection contract
        ' requires.
        If Contains(item) Then
            _rk.DeleteValue(GetRegistryName(item.Key), False)
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Add(name As String, value As Object) Implements IDictionary(Of String, Object).Add
        SetValue(name, value)
    End Sub

    ''' <summary>
    ''' A friendly name matches its suffixed entry or a plain entry, ignoring case. "Size" finds
    ''' "Size:System.Drawing.Size" or "size".
    ''' </summary>
    Public Function ContainsKey(name As String) As Boolean Implements IDictionary(Of String, Object).ContainsKey
        Return _rk.GetValueNames.Any(Function(s) s.StartsWith(name & ":", StringComparison.OrdinalIgnoreCase) OrElse s.Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' The enum overloads use the member's name as the value name, so a member Width reads the
    ''' value "Width".
    ''' </summary>
    Public Function GetValue(Of T)(name As [Enum], Optional DefaultValue As T = Nothing) As T
        Return GetValue(Of T)(name.ToString, DefaultValue)
    End Function
    Public Function GetValue(name As [Enum], Optional DefaultValue As Object = Nothing) As Object
        Return GetValue(name.ToString, DefaultValue)
    End Function
    Public Function GetValue(name As String, Optional DefaultValue As Object = Nothing) As Object
        Dim v = ValueInternal(name)
        ' An empty string array counts as missing, the same as Nothing.
        If v Is Nothing OrElse (TypeOf v Is String() AndAlso DirectCast(v, String()).Length = 0) Then
            ' The default is written back so later reads find it; a Nothing default instead
            ' deletes any stored entry.
            ValueInternal(name) = DefaultValue
            Return DefaultValue
        End If
        Return v
    End Function
    Public Property Value(name As [Enum]) As Object
        Get
            Return GetValueInternal(name.ToString)
        End Get
        Set(value As Object)
            SetValue(name.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Private, so the IDictionary indexer is reachable only through the interface; the class's own
    ''' default indexer is HasChildSettings.
    ''' </summary>
    Private Property ValueInternal(name As String) As Object Implements IDictionary(Of String, Object).Item
        Get
            Return GetValueInternal(name)
        End Get
        Set(value As Object)
            SetValue(name, value)
        End Set
    End Property

    Public Function GetValue(Of T)(name As String, Optional defaultValue As T = Nothing) As T
        Dim v = ValueInternal(name)
        If v Is Nothing OrElse (TypeOf v Is String() AndAlso DirectCast(v, String()).Length = 0) Then
            ValueInternal(name) = defaultValue
            v = defaultValue
        ElseIf Not TypeOf v Is T Then
            Return Nothing
        End If
        Return CType(v, T)
    End Function

    Public Sub SetValue(Of T)(name As [Enum], Value As T)
        SetValue(Of T)(name.ToString, Value)
    End Sub
    Public Sub SetValue(Of T)(name As String, Value As T)
        ValueInternal(name) = Value
    End Sub

    Public ReadOnly Property Keys() As ICollection(Of String) Implements IDictionary(Of String, Object).Keys
        Get
            ' Reserved names are dropped and the type suffix is cut, so "Size:System.Drawing.Size"
            ' lists as "Size"; the result is a snapshot array.
            Return _rk.GetValueNames.Where(Function(__$) Not (__.StartsWith("#") AndAlso __.EndsWith("#"))).Select(Function(__$) __.Split(":")(0)).ToArray
        End Get
    End Property

    ''' <summary>
    ''' Removes the specified named value from this object If it exists; otherwise, does nothing. Returns True if the value exists and was removed and False if it didn't exist.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks>Property value names may or may not include assigned value type names. For example: "PropTest" can be stored under a value name of "PropTest:System.String", so GetRegistryName("PropTest") will contain this full string</remarks>
    Public Function Remove(name As String) As Boolean Implements IDictionary(Of String, Object).Remove
        If ContainsKey(name) Then
            ' GetRegistryName supplies the suffixed stored name that ContainsKey matched.
            _rk.DeleteValue(GetRegistryName(name), False)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On False, value keeps whatever the caller passed in.
    ''' </summary>
    Public Function TryGetValue(name As String, ByRef value As Object) As Boolean Implements IDictionary(Of String, Object).TryGetValue
        If ContainsKey(name) Then
            value = GetValueInternal(name)
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property Values() As ICollection(Of Object) Implements IDictionary(Of String, Object).Values
        Get
            ' Enumerates friendly names in registry order and converts each through
            ' GetValueInternal.
            Return Me.Select(Function(__) __.Value).ToArray
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, Object)) Implements IEnumerable(Of KeyValuePair(Of String, Object)).GetEnumerator
        Return New Enumerator(Me, False)
    End Function
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
    ''' <summary>
    ''' Takes a snapshot of the value names on construction and on Reset. Values are read from the
    ''' registry on each Current access, so they reflect the key at that moment.
    ''' </summary>
    Private Class Enumerator
        Implements IEnumerator(Of KeyValuePair(Of String, Object))

        Private _props As Properties
        Private _cursor As Object = -1
        Private _names() As String
        Private _rawData As Boolean

        Public Sub New(props As Properties, Optional GetRawData As Boolean = False)
            _props = props
            _rawData = GetRawData
            ' The lock only keeps out other code that locks the same Properties instance.
            SyncLock _props
                If GetRawData Then
                    _names = _props._rk.GetValueNames
                Else
                    ' Friendly mode keeps reserved names, since they contain no ":"; this is why
                    ' enumeration agrees with Count.
                    _names = _props._rk.GetValueNames.Select(Function(__) _props.GetFriendlyName(__)).ToArray
                End If
            End SyncLock
        End Sub

        Public ReadOnly Property Current As KeyValuePair(Of String, Object) Implements IEnumerator(Of KeyValuePair(Of String, Object)).Current
            Get
                If _rawData Then
                    ' Raw mode reads by the exact stored name with no conversion, so suffixed
                    ' values come back in their stored form.
                    Return New KeyValuePair(Of String, Object)(_names(_cursor), _props._rk.GetValue(_names(_cursor)))
                Else
                    Return New KeyValuePair(Of String, Object)(_names(_cursor), _props.GetValueInternal(_names(_cursor)))
                End If
            End Get
        End Property
        Private ReadOnly Property _Current As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _cursor += 1
            ' With three names, the upper bound is 2 and the fourth MoveNext returns False. An
            ' empty array's upper bound is -1, so the first call already returns False.
            If _cursor > _names.GetUpperBound(0) Then Return False
            Return True
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            ' Besides moving the cursor back, Reset takes a new snapshot, so names added or
            ' removed since construction show up.
            _cursor = -1
            SyncLock _props
                If _rawData Then
                    _names = _props._rk.GetValueNames
                Else
                    _names = _props._rk.GetValueNames.Select(Function(__) _props.GetFriendlyName(__)).ToArray
                End If
            End SyncLock
        End Sub

#Region " IDisposable Support "
        ''' <summary>
        ''' The enumerator holds no disposable resources; this flag only records that Dispose ran.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
#End Region

    ''' <summary>
    ''' Lazy: subkey names are read when enumeration starts, and each child gets a new
    ''' CustomSettings bound to this instance.
    ''' </summary>
    Public ReadOnly Iterator Property ChildSettings() As IEnumerable(Of CustomSettings)
        Get
            For Each child In _rk.GetSubKeyNames.Select(Function(__) New CustomSettings(Me, __))
                Yield child
            Next
        End Get
    End Property

End Class
