''' <summary>
''' Holds a name, country, key and identify-by setting, with country defaulting to AU and debugging
''' off.
''' </summary>
Public Class MYOBODBCInformation
    Public Property Name As String = ""
    Public Property Country As String = "AU"
    Public Property Key As String = ""
    Public Property IdentifyBy As String = ""
    Public Property Debugging As Boolean = False
End Class
