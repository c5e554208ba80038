' Script replacement parameters (kept here, not in DomainObjects (026), because HelperClass.ScriptParameters builds them).
Namespace DomainObjects
    <Serializable>
    Public Class ScriptParameter
        Public Property Id As String
        Public Property Name As String
        Public Property Description As String
        Public Property ReplacementParameter As String
        Public Property Enabled As Boolean
        Public Property PropertyIndex As String
        Public ReadOnly Property FormattedId As String
            Get
                ' Wraps Id in percent signs, so an Id of "User" gives "%User%" and a Nothing Id
                ' gives "%%".
                Return "%" & Id & "%"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Serializable list of ScriptParameter with no members of its own; every operation comes from
    ''' List(Of ScriptParameter).
    ''' </summary>
    <Serializable>
    Public Class ParametersCollection
        Inherits List(Of ScriptParameter)
    End Class
End Namespace
