' Stand-in for WMI's ManagementBaseObject (System.Management): the named parameters that go into
' a method and the values that come out of it.
Public Class ManagementBaseObject
    Public ReadOnly Property Properties As New Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Properties(propertyName).Value
        End Get
    End Property

    Public Sub SetPropertyValue(propertyName As String, propertyValue As Object)
        Properties(propertyName) = New PropertyData With {.Value = propertyValue}
    End Sub
End Class

Public Class PropertyData
    Public Property Value As Object
End Class
