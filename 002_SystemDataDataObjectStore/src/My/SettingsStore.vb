' Keeps application settings as values keyed by a category and a name, stored as Setting objects
' in a DataStore that a StorageGroup opens. The constructor must run first: it checks the store
' name, opens or creates the store, and adds the index and the change/creation timestamps that the
' lookups and date queries use. Reads go through FindObject. Writes go through the Setting
' property, which upserts a value or removes the entry when given Nothing. The typed GetSetting
' and SetSetting both route through that property. A generated MySettings singleton sits
' alongside.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Fasterflect

Imports System.Text.RegularExpressions
Imports System.Linq.Expressions
Namespace My
<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.8.1.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    ''' <summary>
    ''' Synchronized wraps the single instance so that access to it is synchronized across threads.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
    
    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
End Class
End Namespace
Public Class SettingsStore
    Dim _store As DataStore(Of Setting)

    Public Sub New(sg As StorageGroup, Name As String, Optional OpenIfExists As Boolean = True)
        ' The check ignores case, so "Temp_x" and "TEMP_x" are rejected as well as "temp_x".
        If Name.StartsWith("temp_", StringComparison.OrdinalIgnoreCase) Then Throw New FormatException("Store names cannot start with 'TEMP_'")
        ' The pattern must match the whole name and needs at least one character, so an empty name
        ' is rejected here.
        If Not Regex.IsMatch(Name, "^[a-z0-9_.\-\\/$#@=<>()]+$", RegexOptions.IgnoreCase) Then Throw New NotSupportedException("Table names must only contain letters [a-z], numbers [0-9], or any of the following symbols: _.-\\/$#@=()<>")
        If sg.StoreExists(Name) And Not OpenIfExists Then Throw New DuplicateNameException($"A data store already exists with the name '{Name}' and the OpenIfExists option is False.")
        _store = sg.CreateStore(Of Setting)(Name, OpenIfExists)
        ' Indexes the Category and Name pair, which is the key that every lookup below uses.
        _store.CreateMultiPropertyIndex({"Category", "Name"}, True)
        ' These timestamp properties back GetSettingWhenChanged and GetSettingWhenCreated.
        _store.CreateWhenChangedMetaProperty()
        _store.CreateWhenCreatedMetaProperty()
    End Sub

    Public ReadOnly Property SettingNames As (String, String)()
        Get
            Return _store.IterateObjects.Select(Function(__) (__.Category, __.Name)).ToArray
        End Get
    End Property

    Public ReadOnly Property SettingNames(category As String) As String()
        Get
            Return _store.IterateObjects(_store.Where(Function(__) __.Category)(category, "`"c, True).EndCondition).Select(Function(__) __.Name).ToArray
        End Get
    End Property

    Public ReadOnly Property CategoryNames() As String()
        Get
            ' Names that differ only by case collapse into one, so "UI" and "ui" yield a single
            ' entry.
            Return _store.IterateObjects.Select(Function(__) __.Category).Distinct(StringComparer.OrdinalIgnoreCase).ToArray
        End Get
    End Property

    Public Property Setting(category As String, name As String) As Object
        Get
            Return _store.FindObject(("category", category), ("name", name))?.Value
        End Get
        Set(value As Object)
            ' Assigning Nothing deletes the setting rather than storing an empty value.
            If value Is Nothing Then
                _store.Remove(_store.FindObjectID(("category", category), ("name", name)))
            Else
                _store.Upsert({"category", "name"}, (name, category, value))
            End If
        End Set
    End Property

    Public Function Exists(category As String, name As String) As Boolean
        Return _store.FindObjectID(("category", category), ("name", name)) <> Nothing
    End Function

    Public Function GetSettingWhenChanged(category As String, name As String) As Date
        Return _store.WhenChanged(("category", category), ("name", name))
    End Function

    Public Function GetSettingWhenCreated(category As String, name As String) As Date
        Return _store.WhenCreated(("category", category), ("name", name))
    End Function

    Public Overloads Function GetSetting(Of ValueType)(category As String, name As String) As ValueType
        Dim o = Setting(category, name)
        ' A missing setting returns the default of ValueType, for example 0 for Integer.
        If o Is Nothing Then Return Nothing
        If o.GetType = GetType(ValueType) Then
            Return CType(o, ValueType)
        ElseIf GetType(ValueType).IsAssignableFrom(o.GetType) Then
            Return o
        Else
            ' No conversion is attempted, so a stored Integer 5 read as Long gives 0.
            Return Nothing
        End If
    End Function

    Public Sub SetSetting(Of ValueType)(category As String, name As String, value As ValueType)
        ' For reference types, passing Nothing here removes the setting.
        Setting(category, name) = value
    End Sub

End Class
