''' <summary>
''' Holds one key, value and type entry, each defaulting to empty.
''' </summary>
Public Class ExtraList
    Public Property key As String = ""
    Public Property value As Object = ""
    Public Property type As String = ""
End Class
