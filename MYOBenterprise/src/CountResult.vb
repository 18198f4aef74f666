''' <summary>
''' Holds a total count that stays at -1 until it is set.
''' </summary>
Public Class CountResult
    Public Property TotalCount As Integer = -1
End Class
