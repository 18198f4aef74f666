' Holds one supplier invoice as flat string fields that XmlSerializer can write and read, with
' attributes setting the XML names. Several properties are written under element names that differ
' from their property names, and others are kept out of the XML entirely. Initializers give every
' string field a non-null default, so each one is emitted as an element even when it was never
' set.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Serialization

Public Class SupplierInvoiceResult
    ''' <summary>
    ''' The integer order number is kept out of XML; the OrderNo element instead carries the string
    ''' in oldOrderNo.
    ''' </summary>
    <XmlIgnore> _
    Public Property OrderNo As Integer = 0

    <XmlElement(ElementName:="OrderNo")>
    Public Property oldOrderNo As String = ""

    Public Property Reference As String = ""

    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' These overrides change only the element spelling, so XML readers must expect MailPostCode,
    ''' HomePostCode and Country.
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
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    Public Property PaymentTerm As String = ""
    Public Property PaymentTermType As String = ""
    Public Property DateIssued As String = ""
    Public Property PackingSlipNo As String = ""
    Public Property Description As String = ""
    Public Property Notes As String = ""
    ''' <summary>
    ''' Departments is excluded from XML and has no initializer, so it is Nothing until assigned and
    ''' must be checked before use.
    ''' </summary>
    <XmlIgnore> _
    Public Property Departments As IList(Of SupplierInvoiceDepartmentResult)

    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountTax As String = ""
    Public Property AccPayReceiptID As String = ""
    ''' <summary>
    ''' AccPayReceiptID keeps its own name while AccPayReceiptNo becomes ReceiptID, so both appear
    ''' as separate elements.
    ''' </summary>
    <XmlElement(ElementName:="ReceiptID")>
    Public Property AccPayReceiptNo As String = ""
    <XmlElement(ElementName:="SupplierInvoiceNo")>
    Public Property AccPayInvoiceNo As String = ""
    <XmlElement(ElementName:="ID")>
    Public Property AccPayContactID As String = ""
    <XmlElement(ElementName:="CompanyName")>
    Public Property AccPayContactName As String = ""
    Public Property Currency As String = ""
    Public Property ExchangeRate As String = ""
    Public Property Feight As String = ""
    Public Property Category As String = ""
    Public Property Type As String = ""
    Public Property json As String = ""
    ''' <summary>
    ''' These four start with non-empty values, unlike every other string here, so a new instance
    ''' already serializes them.
    ''' </summary>
    Public Property Inclusive As String = "1"
    Public Property DeliveryStatus As String = "A"
    Public Property PurchaseStatus As String = "B"
    Public Property DiscountDays As String = "0"
    Public Property FreightAmountExTax As String = ""
    Public Property InvoiceType As String = ""
    <XmlElement(ElementName:="FrieghtAmountIncTax")>
    Public Property FreightAmountIncTax As String = ""
    Public Property FreightGSTAmount As String = ""
    ''' <summary>
    ''' The freight account and tax code and all restocking-fee fields never reach the XML.
    ''' </summary>
    <XmlIgnore> _
    Public Property FreightAccount As String = ""
    <XmlIgnore> _
    Public Property FreightTaxCode As String = ""
    <XmlIgnore> _
    Public Property RestockingFeeAmountIncTax As String = ""
    <XmlIgnore> _
    Public Property RestockingFeeAmountExTax As String = ""
    <XmlIgnore> _
    Public Property RestockingFeeAccount As String = ""
    <XmlIgnore> _
    Public Property RestockingFeeTaxCode As String = ""
End Class
