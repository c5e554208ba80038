' ConfigFile: what ConfigSettingsManager saves: the collected property values, the host's other values and named extra config streams, with product metadata.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' BinaryFormatter in Save needs every reachable object to be serializable, including whatever
''' OtherValues and AdditionalConfigs hold; one that is not makes Serialize throw
''' SerializationException.
''' </summary>
<Serializable>
Public Class ConfigFile
    Private ReadOnly _values As ArrayList
    Public Property FileName As String
    Public Property OtherValues As Object
    Public Property AdditionalConfigs As ConfigStreamCollection
    Public Property CompanyName As String
    Public Property ProductName As String
    Public Property ProductVersion As Version
    Public Property SubVersionString As String

    Public Sub New(fileName As String, values As ArrayList, otherValues As Object, additionalConfigs As ConfigStreamCollection)
        Me.FileName = fileName
        ' The caller's ArrayList is kept, not copied; it must hold only SettingValue items, since
        ' the indexer casts each one.
        _values = values
        Me.OtherValues = otherValues
        Me.AdditionalConfigs = additionalConfigs
    End Sub

    Default Public ReadOnly Property Item(controlGroup As String) As ArrayList
        Get
            ' Returns a new ArrayList on each call. An empty or Nothing group returns every value,
            ' because VB's = treats Nothing as ""; with groups A, B, A, Item("A") returns two.
            Return New ArrayList(_values.Cast(Of ConfigSettingsManager.SettingValue).Where(Function(v) controlGroup = "" OrElse v.ControlGroup = controlGroup).ToArray)
        End Get
    End Property

    Public Function Save() As MemoryStream
        Dim ms As New MemoryStream
        Call New BinaryFormatter().Serialize(ms, Me)
        ' Rewinds so the caller can read the serialized bytes from the start.
        ms.Position = 0
        Return ms
    End Function
End Class

<Serializable>
Public Class ConfigStreamCollection
    Inherits Hashtable
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Hashtable is ISerializable, so deserializing this subclass calls this constructor; without
    ''' it deserialization fails.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

Public Class StringArrayTypeConverter
    Inherits TypeConverter
    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
        ' Splits on commas, drops empty pieces, then trims: "a, b,,c " gives a, b, c.
        If TypeOf value Is String Then Return CStr(value).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim).ToArray
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        ' Joining with ", " lets ConvertFrom split the text back into the same items when none of
        ' them contains a comma.
        If destinationType Is GetType(String) AndAlso TypeOf value Is String() Then Return String.Join(", ", CType(value, String()))
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
