' Holds the settings of one ODBC data source as string properties, such as driver, login, database
' and host path. It also carries a key and an identify-by field.
Imports IniParser.Model
Imports IniParser

Public Class DSN
    Public Property DSN As String
    Public Property Driver As String
    Public Property TYPE As String
    Public Property UID As String
    Public Property PWD As String
    Public Property DATABASE As String
    Public Property HOST_EXE_PATH As String
    Public Property NETWORK_PROTOCOL As String
    Public Property DRIVER_COMPLETION As String
    Public Property ACCESS_TYPE As String
    Public Property SUPPRESS_WARNINGS As String
    Public Property INSERT_TYPE As String

    Public Property KEY As String
    Public Property IDENTIFY_BY As String
End Class
