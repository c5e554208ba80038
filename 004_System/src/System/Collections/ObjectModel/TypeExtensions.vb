Imports System.Runtime.CompilerServices
Namespace System.Collections.ObjectModel
Module TypeExtensions
	' "Full.Type.Name, AssemblyName": no version, culture or key, as TreeDeserializer matches it.
	<Extension>
	Function AgnosticAssemblyQualifiedName(t As Type) As String
		Return t.FullName & ", " & t.Assembly.GetName().Name
	End Function
End Module
End Namespace
