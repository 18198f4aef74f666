' Plain data holders for invoice and payment records, shaped for System.Xml.Serialization. Every
' scalar is a String that starts as an empty string, so a new object serializes with empty
' elements rather than omitting them. XmlElement attributes give several properties different XML
' names. The IList collections are marked XmlIgnore, so they exist only in memory. InvoiceResult
' carries its line items both as the ignored Departments list and as the serialized DepartmentXML
' string.
Imports System.Xml.Serialization
''' <summary>
''' Holds the contact, address and amount fields of one invoice; amounts and dates are strings, so
''' this class does no parsing or formatting.
''' </summary>
Public Class InvoiceResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' The XML name differs from the property only in case ("PostCode" vs "Postcode"); element
    ''' names are case-sensitive, so editing this attribute changes the document shape.
    ''' </summary>
    <XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    ''' <summary>
    ''' HomeCountry is written as plain "Country", while MailCountry keeps its own name.
    ''' </summary>
    <XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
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
    Public Property AmountApplied As String = ""
    ''' <summary>
    ''' XmlSerializer cannot serialize an interface-typed member such as IList, so this attribute is
    ''' required. The list has no initializer and is Nothing until assigned.
    ''' </summary>
    <XmlIgnore()>
    Public Property Departments As IList(Of InvoiceDepartmentResult)
    ''' <summary>
    ''' Serialized counterpart of Departments; nothing in this class keeps the two in step.
    ''' </summary>
    Public Property DepartmentXML As String = ""
    ''' <summary>
    ''' This property and the two after it carry the AccRec prefix in code but are written under the
    ''' shorter XML names InvoiceNo, ID and CompanyName.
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
''' <summary>
''' One line item, held in InvoiceResult.Departments. GSTAmount is its only numeric field and
''' defaults to 0 rather than an empty string.
''' </summary>
Public Class InvoiceDepartmentResult
    Public Property Name As String = ""
    Public Property Section As String = ""
    Public Property Description As String = ""
    Public Property AccountNo As String = ""
    Public Property TaxCode As String = ""
    Public Property Tracking As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property GSTAmount As Double = 0
    Public Property InvoiceDescription As String = ""
    Public Property JobNo As String = ""
End Class
''' <summary>
''' A line item with fewer fields than InvoiceDepartmentResult and no GST amount.
''' </summary>
Public Class SupplierInvoiceDepartmentResult
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property JobNo As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property TaxCode As String = ""
    Public Property AccountNo As String = ""
    Public Property Tracking As String = ""
End Class
''' <summary>
''' Repeats InvoiceResult's contact and address fields with the same XML renames, then adds payment
''' method, bank and card fields.
''' </summary>
Public Class PaymentResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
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
    Public Property Currency As String = ""
    Public Property DateIssued As String = ""
    Public Property PaymentMethod As String = ""
    Public Property AccountNo As String = ""
    ''' <summary>
    ''' This property is ignored by XmlSerializer even though it is a String.
    ''' </summary>
    <XmlIgnore()>
    Public Property PaymentDetails As String = ""
    Public Property Notes As String = ""
    Public Property ExchangeRate As String = ""
    ''' <summary>
    ''' Both FinanceFeeBreakdown lists are interface-typed, ignored in XML and Nothing until
    ''' assigned.
    ''' </summary>
    <XmlIgnore()>
    Public Property FinanceFee As IList(Of FinanceFeeBreakdown)
    ''' <summary>
    ''' The XML name "FinanceFee" is free for this string only because the list property named
    ''' FinanceFee is ignored. Removing that XmlIgnore would give two members the same element name.
    ''' </summary>
    <XmlElement(ElementName:="FinanceFee")>
    Public Property FinanceFeeAmount As String = ""
    Public Property FinanceAccountNo As String = ""
    <XmlIgnore()>
    Public Property FinanceFeeBreakdown As IList(Of FinanceFeeBreakdown)
    <XmlIgnore()>
    Public Property Invoices As IList(Of paymentInvoice)
    <XmlElement(ElementName:="PaymentNo")>
    Public Property AccRecPaymentNo As String = ""
    <XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName As String = ""
    <XmlElement(ElementName:="ID")>
    Public Property AccRecContactID As String = ""
    Public Property json As String = ""
    Public Property ChequeNo As String = ""
    Public Property CardNo As String = ""
    Public Property CardName As String = ""
    Public Property CardExpiry As String = ""
    Public Property CardAuthNo As String = ""
    Public Property BSB As String = ""
    Public Property BankAccountNo As String = ""
    Public Property BankAccountName As String = ""
End Class
''' <summary>
''' Entry in PaymentResult.Invoices tying an amount to an invoice and job number, all as strings.
''' </summary>
Public Class paymentInvoice
    Public Property InvoiceNo As String = ""
    Public Property JobNo As String = ""
    Public Property Amount As String = ""
End Class
