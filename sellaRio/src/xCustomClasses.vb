''' <summary>
''' Two plain data holders for contact records, one for receivable accounts and one for payable
''' accounts, with each string defaulting to "" and each integer to 0, so a missing value reads as
''' empty or zero rather than Nothing. XmlElement attributes rename some properties for
''' XmlSerializer, so elements named ID, CompanyName, ABN, Country, MailPostCode and HomePostCode
''' fill properties with different names.
''' </summary>
Public Class AccRecResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' XmlSerializer matches element names case-sensitively, so this maps "MailPostCode" onto
    ''' MailPostcode; without it that element would be skipped and the property would stay "".
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="MailPostCode")> Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="HomePostCode")> Public Property HomePostcode As String = ""
    ''' <summary>
    ''' The home country comes from an element called plain "Country", while MailCountry uses its
    ''' own name.
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="Country")> Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Currency As String = ""
    Public Property Website As String = ""
    Public Property Notes As String = ""
    ''' <summary>
    ''' The "ABN" element fills TaxNumber.
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="ABN")> Public Property TaxNumber As String = ""
    Public Property OnStop As Integer = 0
    ''' <summary>
    ''' The credit limit is kept as text and is never parsed here.
    ''' </summary>
    Public Property CreditLimit As String = ""
    Public Property CompanyGroupID As Integer = 0

    ''' <summary>
    ''' The identifier stays a String, so any value in the "ID" element loads without numeric
    ''' conversion.
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="ID")> Public Property AccRecContactID As String = ""
    <Xml.Serialization.XmlElement(ElementName:="CompanyName")> Public Property AccRecContactName As String = ""
    ''' <summary>
    ''' Without an attribute, this property serializes under its own lowercase name "json".
    ''' </summary>
    Public Property json As String = ""
End Class
''' <summary>
''' Shares AccRecResult's element mappings for common fields and adds bank details.
''' </summary>
Public Class AccPayResult
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="MailPostCode")> Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="HomePostCode")> Public Property HomePostcode As String = ""
    <Xml.Serialization.XmlElement(ElementName:="Country")> Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Website As String = ""
    Public Property Notes As String = ""
    <Xml.Serialization.XmlElement(ElementName:="ABN")> Public Property TaxNumber As String = ""
    Public Property AccountName As String = ""
    ''' <summary>
    ''' Bank numbers are strings, so leading zeros survive serialization.
    ''' </summary>
    Public Property BSB As String = ""
    Public Property AccountNo As String = ""
    Public Property Account As String = ""
    Public Property Currency As String = ""
    ''' <summary>
    ''' The same ID and CompanyName mapping as AccRecResult lets both types read identity from
    ''' identical element names.
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="ID")> Public Property AccPayContactID As String = ""
    <Xml.Serialization.XmlElement(ElementName:="CompanyName")> Public Property AccPayContactName As String = ""
    Public Property ContactName As String = ""
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property Mobile As String = ""
    Public Property Position As String = ""
    Public Property Tax As String = ""
    Public Property Type As String = ""
    Public Property json As String = ""
End Class
