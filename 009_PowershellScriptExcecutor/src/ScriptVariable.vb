Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Management.Automation
''' <summary>
''' One named value passed between the application and a script. Name is the PowerShell variable
''' name that RunScript sets and later reads back.
''' </summary>
Public Class ScriptVariable
    Implements ICloneable

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String

    ''' <summary>
    ''' Held and serialized as plain text; nothing in this class checks it against Value.
    ''' </summary>
    Public Property VariableType() As String
        Get
            Return _VariableType
        End Get
        Set(ByVal value As String)
            _VariableType = value
        End Set
    End Property
    Private _VariableType As String

    <Browsable(False)> _
    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property
    Private _Value As Object

    Public Property AccessLevel() As ScriptingLevels
        Get
            Return _AccessLevel
        End Get
        Set(ByVal value As ScriptingLevels)
            _AccessLevel = value
        End Set
    End Property
    Private _AccessLevel As ScriptingLevels

    Public Sub New()
    End Sub
    ''' <summary>
    ''' AccessLevel and VariableType keep their defaults.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal value As Object, Optional ByVal Description As String = "")
        Me.Name = name
        Me.Description = Description
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Parses "NAME:Description": the name is everything before the first colon, and the
    ''' description is everything after it up to a line break. "Count:Items found" gives Name
    ''' "Count" and Description "Items found"; "Count" alone gives an empty description, and a
    ''' leading colon leaves both empty. Value stays Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal v As String) As ScriptVariable
        If String.IsNullOrEmpty(v) Then Throw New Exception("Cannot implicitly cast an empty or uninitialized string to a script variable.  String casting must be in the following format:  VARNAME:[Description]")
        Dim name As String = Text.RegularExpressions.Regex.Match(v, "^[^:]+").Value
        Dim descr As String = Text.RegularExpressions.Regex.Match(v, "(?<=^[^:]+:).+").Value
        Return New ScriptVariable(name, Nothing, descr)
    End Operator

    Public Overrides Function ToString() As String
        If String.IsNullOrEmpty(Me.Name) Then Return ""
        Return Me.Name
    End Function


    ''' <summary>
    ''' Copies every property, but Value is copied by reference, so a clone holding an object shares
    ''' that object with the original.
    ''' </summary>
    Function Clone() As Object Implements ICloneable.Clone
        Return New ScriptVariable With {.Name = Me.Name, .Description = Me.Description, .AccessLevel = Me.AccessLevel, .VariableType = Me.VariableType, .Value = Me.Value}
    End Function

    ''' <summary>
    ''' Collection editor that offers ScriptVariable as the only type for new items.
    ''' </summary>
    Friend Class ScriptVariableEditor
        Inherits CollectionEditor
        Private _form As CollectionEditor.CollectionForm

        Public Sub New(ByVal type As System.Type)
            MyBase.New(type)
        End Sub

        Private Shared supportedTypes() As System.Type = New Type() {GetType(ScriptVariable)}

        Protected Overrides Function CreateNewItemTypes() As Type()
            Return supportedTypes
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' When a form from this editor is already showing, the nested edit runs in a fresh
            ' editor instance, and its result is copied into a new List(Of ScriptVariable).
            If _form IsNot Nothing AndAlso _form.Visible Then
                Return New List(Of ScriptVariable)(CType(New ScriptVariableEditor(Me.CollectionType).EditValue(context, provider, value), List(Of ScriptVariable)))
            Else
                Return MyBase.EditValue(context, provider, value)
            End If
        End Function

        Protected Overrides Function CreateCollectionForm() As CollectionForm
            ' Kept so that EditValue can tell whether a form from this instance is already open.
            _form = MyBase.CreateCollectionForm()
            Return _form
        End Function

    End Class

End Class
