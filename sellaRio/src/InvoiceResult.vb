' Describes one invoice for XML serialization: the contact's mail and home addresses, order
' details, amounts and a department breakdown. Amounts, dates and rates are all strings, so any
' parsing or arithmetic happens outside this class. Several properties are bound to element names
' that differ from the property name.
Imports System.Xml.Serialization
Public Class InvoiceResult

    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' XML names are case-sensitive, so the element must be spelled MailPostCode with a capital C.
    ''' </summary>
    <XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    <XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""

    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""

    ''' <summary>
    ''' Reads and writes the LocationName element, not SiteName.
    ''' </summary>
    <XmlElement(ElementName:="LocationName")>
    Public Property SiteName As String = ""

    <XmlElement(ElementName:="SalesPerson")>
    Public Property Salesperson As String = ""

    Public Property OrderNo As String = ""
    Public Property Currency As String = ""
    Public Property ExchangeRate As String = ""
    Public Property Description As String = ""
    Public Property DateIssued As String = ""
    Public Property DateDue As String = ""
    Public Property PaymentTerm As String = ""
    Public Property PaymentTermType As String = ""
    Public Property Category As String = ""
    Public Property JobNo As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountTax As String = ""
    Public Property AmountApplied As String = ""
    ''' <summary>
    ''' XML serialization skips this property, and it has no initializer, so it stays Nothing until
    ''' set; callers must check for that.
    ''' </summary>
    <XmlIgnore>
    Public Property Departments As IList(Of InvoiceDepartmentResult)
    Public Property DepartmentXML As String = ""

    ''' <summary>
    ''' Bound to InvoiceNo, and the next two bind to ID and CompanyName, so the AccRec prefix never
    ''' appears in the XML.
    ''' </summary>
    <XmlElement(ElementName:="InvoiceNo")>
    Public Property AccRecInvoiceNo As String = ""
    <XmlElement(ElementName:="ID")>
    Public Property AccRecContactID As String = ""
    <XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName As String = ""
    Public Property Tracking As String = ""
    Public Property Type As String = ""

    Public Property json As String = ""
End Class
