' Plain data holders for payment and invoice results, shaped for XmlSerializer. In PaymentResult,
' attributes rename some XML elements and keep the list-typed members and PaymentDetails out of
' the XML. The other classes carry no attributes, so their element names match their property
' names. Every string property starts as an empty string, so a value that is never set still
' serializes as an empty element rather than being left out. Amounts, rates and dates are all kept
' as unparsed text.
Imports System.Xml.Serialization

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
Public Class PaymentResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' The element name differs from the property only in letter case (PostCode versus Postcode),
    ''' so renaming either side changes the XML.
    ''' </summary>
    <XmlElement("MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement("HomePostCode")>
    Public Property HomePostcode As String = ""
    <XmlElement("Country")>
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

    <XmlIgnore>
    Public Property PaymentDetails As String = ""
    Public Property Notes As String = ""
    Public Property ExchangeRate As String = ""
    ''' <summary>
    ''' The list is excluded so that only FinanceFeeAmount below, which is written under the element
    ''' name FinanceFee, claims that name; serializing both would give two members the same element.
    ''' </summary>
    <XmlIgnore()>
    Public Property FinanceFee As IList(Of FinanceFeeBreakdown)
    <XmlElement("FinanceFee")>
    Public Property FinanceFeeAmount As String = ""
    Public Property FinanceAccountNo As String = ""
    <XmlIgnore()>
    Public Property FinanceFeeBreakdown As IList(Of FinanceFeeBreakdown)
    ''' <summary>
    ''' Because of this attribute, invoice rows are never written to or read from this XML.
    ''' </summary>
    <XmlIgnore()>
    Public Property Invoices As IList(Of paymentInvoice)
    <XmlElement("PaymentNo")>
    Public Property AccRecPaymentNo As String = ""
    <XmlElement("CompanyName")>
    Public Property AccRecContactName As String = ""
    ''' <summary>
    ''' The three AccRec properties are written as PaymentNo, CompanyName and ID, so the contact
    ''' name appears in the XML as CompanyName.
    ''' </summary>
    <XmlElement("ID")>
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
Public Class paymentInvoice
    Public Property InvoiceNo As String = ""
    ''' <summary>
    ''' Unlike the other fields in these classes, JobNo is an Integer that defaults to 0 rather than
    ''' text.
    ''' </summary>
    Public Property JobNo As Integer = 0
    Public Property Amount As String = ""
End Class
Public Class FinanceFeeBreakdown
    Public Property TaxCode As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountExTax As String = ""
    Public Property TaxAmount As String = ""
    Public Property Category As String = ""
    Public Property AccountNo As String = ""
End Class
