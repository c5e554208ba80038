''' <summary>
''' Carries a store's name, version, creation time and data type.
''' </summary>
Public Class StoreInfo
    Public Property Name As String
    Public Property Version As Version
    Public Property Created As DateTime
    Public Property DataType As String
End Class
