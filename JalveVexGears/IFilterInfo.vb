''' <summary>
''' An installed IFilter and the extensions it is registered for.
''' </summary>
Public Class IFilterInfo
    Public Title As String
    Public DllName As String
    Public ClassID As Guid
    Friend ReadOnly Extensions As New List(Of String)

    Public Function GetExtensionsString() As String
        Return String.Join(", ", Extensions)
    End Function
End Class
