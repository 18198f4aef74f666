' Describes a supplier invoice as a flat set of strings for XmlSerializer. Several properties are
' written under other element names: OrderNo, MailPostCode, HomePostCode, Country, ReceiptID,
' SupplierInvoiceNo, ID, CompanyName and FrieghtAmountIncTax. A reader of the XML sees those
' element names, not the property names. The Integer order number, departments, tax rounding,
' freight account, freight tax code and all restocking-fee fields live only on the object and are
' excluded from the output.
Imports System.Xml.Serialization

Public Class SupplierInvoiceResult
    Public Sub New()

    End Sub
    ''' <summary>
    ''' This Integer is not serialized, so its value reaches the XML only if it is copied into
    ''' oldOrderNo, which is emitted as OrderNo.
    ''' </summary>
    <XmlIgnore> Public Property OrderNo As Integer = 0
    <XmlElement(ElementName:="OrderNo")> Public Property oldOrderNo As String = ""
    Public Property Reference As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    <XmlElement(ElementName:="MailPostCode")> Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")> Public Property HomePostcode As String = ""
    <XmlElement(ElementName:="Country")> Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    Public Property PaymentTerm As String = ""
    Public Property PaymentTermType As String = ""
    Public Property DateIssued As String = ""
    Public Property PackingSlipNo As String = ""
    Public Property Description As String = ""
    Public Property Notes As String = ""
    <XmlIgnore> Public Property Departments As IList(Of SupplierInvoiceDepartmentResult)
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    ''' <summary>
    ''' This property keeps its own element name, so the output holds both an AccPayReceiptID
    ''' element and a ReceiptID element.
    ''' </summary>
    Public Property AccPayReceiptID As String = ""
    <XmlElement(ElementName:="ReceiptID")> Public Property AccPayReceiptNo As String = ""
    <XmlElement(ElementName:="SupplierInvoiceNo")> Public Property AccPayInvoiceNo As String = ""
    <XmlElement(ElementName:="ID")> Public Property AccPayContactID As String = ""
    <XmlElement(ElementName:="CompanyName")> Public Property AccPayContactName As String = ""
    Public Property Currency As String = ""
    Public Property ExchangeRate As String = ""
    Public Property Feight As String = ""
    Public Property Category As String = ""
    Public Property Type As String = ""
    Public Property json As String = ""
    ''' <summary>
    ''' These four properties start with non-empty values, so they appear in the XML with these
    ''' values unless the caller overwrites them.
    ''' </summary>
    Public Property Inclusive As String = "1"
    Public Property DeliveryStatus As String = "A"
    Public Property PurchaseStatus As String = "B"
    Public Property DiscountDays As String = "0"
    Public Property FreightAmountExTax As String = ""
    Public Property InvoiceType As String = ""
    <XmlIgnore> Public Property TaxRounding As String = ""
    ''' <summary>
    ''' The element name is spelled differently from the property, so consumers of the XML must look
    ''' for FrieghtAmountIncTax exactly.
    ''' </summary>
    <XmlElement(ElementName:="FrieghtAmountIncTax")> Public Property FreightAmountIncTax As String = ""
    Public Property FreightGSTAmount As String = ""
    ''' <summary>
    ''' The freight account and tax code are kept out of the XML, while the freight amounts above
    ''' are written.
    ''' </summary>
    <XmlIgnore> Public Property FreightAccount As String = ""
    <XmlIgnore> Public Property FreightTaxCode As String = ""

    ''' <summary>
    ''' Restocking-fee amounts, account and tax code are excluded from the XML and are available
    ''' only to code that reads the object.
    ''' </summary>
    <XmlIgnore> Public Property RestockingFeeAmountIncTax As String = ""
    <XmlIgnore> Public Property RestockingFeeAmountExTax As String = ""
    <XmlIgnore> Public Property RestockingFeeAccount As String = ""
    <XmlIgnore> Public Property RestockingFeeTaxCode As String = ""
End Class
