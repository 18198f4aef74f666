''' <summary>
''' One address of an MYOB card, as read from the Address columns of Customers, Suppliers and Employees.
''' </summary>
Public Class MYOBAddress
    Public StreetLine1 As String
    Public StreetLine2 As String
    Public StreetLine3 As String
    Public StreetLine4 As String
    Public City As String
    Public State As String
    Public PostCode As String
    Public Country As String
    Public Phone1 As String
    Public Phone2 As String
    Public Phone3 As String
    Public Fax As String
    Public Email As String
    Public WWW As String
End Class
