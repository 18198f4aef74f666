' Holds one employee's contact, payment and bank details for XML serialization. Each string starts
' empty and PaymentTerm starts at zero, so a field missing from the XML keeps that default instead
' of Nothing.
Imports System.Xml.Serialization
Public Class EmployeeResult
    ''' <summary>
    ''' Bound to an element named ID, not EmployeeID.
    ''' </summary>
    <XmlElement(ElementName:="ID")>
    Public Property EmployeeID As String = ""
    Public Property EmployeeName As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    <XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""

    ''' <summary>
    ''' This is an Integer, so its element text must parse as a whole number when read.
    ''' </summary>
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Position As String = ""
    Public Property TaxFileNo As String = ""
    Public Property AccountName As String = ""
    Public Property BSB As String = ""
    Public Property AccountNo As String = ""
    Public Property DOB As String = ""
    Public Property DOC As String = ""
    Public Property json As String = ""
End Class
