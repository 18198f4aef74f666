' Holds one contact record for XmlSerializer in the same way as AccPayResult, with plain
' read/write properties over private fields that default to an empty string or 0. It uses the same
' XmlElement renamings for both postcodes, HomeCountry, TaxNumber, the ID and the company name. It
' adds Phone2, SecondaryEmail, OnStop, CreditLimit and CompanyGroupID, and it lacks the bank,
' Account, Position, Tax and Type fields. Missing elements keep their defaults.
Imports System.Xml.Serialization
''' <summary>
''' XmlSerializer uses the implicit parameterless constructor. Without XmlRoot the root element must
''' be named AccRecResult, so XML written from AccPayResult, whose root name differs, cannot be read
''' into this type.
''' </summary>
Public Class AccRecResult
    ''' <summary>
    ''' FirstName and LastName come first here, whereas AccPayResult declares them near the end. On
    ''' read, element names rather than positions decide where each value lands.
    ''' </summary>
    Private _FirstName As String = ""
    Public Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    Private _LastName As String = ""
    Public Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _MailAddress As String = ""
    Public Property MailAddress() As String
        Get
            Return _MailAddress
        End Get
        Set(ByVal value As String)
            _MailAddress = value
        End Set
    End Property
    Private _MailSuburb As String = ""
    Public Property MailSuburb() As String
        Get
            Return _MailSuburb
        End Get
        Set(ByVal value As String)
            _MailSuburb = value
        End Set
    End Property
    Private _MailState As String = ""
    Public Property MailState() As String
        Get
            Return _MailState
        End Get
        Set(ByVal value As String)
            _MailState = value
        End Set
    End Property
    Private _MailPostcode As String = ""
    ''' <summary>
    ''' This binds the element MailPostCode with a capital C; because names are case-sensitive,
    ''' MailPostcode in incoming XML would be skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode() As String
        Get
            Return _MailPostcode
        End Get
        Set(ByVal value As String)
            _MailPostcode = value
        End Set
    End Property
    Private _MailCountry As String = ""
    Public Property MailCountry() As String
        Get
            Return _MailCountry
        End Get
        Set(ByVal value As String)
            _MailCountry = value
        End Set
    End Property

    Private _HomeAddress As String = ""
    Public Property HomeAddress() As String
        Get
            Return _HomeAddress
        End Get
        Set(ByVal value As String)
            _HomeAddress = value
        End Set
    End Property
    Private _HomeSuburb As String = ""
    Public Property HomeSuburb() As String
        Get
            Return _HomeSuburb
        End Get
        Set(ByVal value As String)
            _HomeSuburb = value
        End Set
    End Property
    Private _HomeState As String = ""
    Public Property HomeState() As String
        Get
            Return _HomeState
        End Get
        Set(ByVal value As String)
            _HomeState = value
        End Set
    End Property
    Private _HomePostcode As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode() As String
        Get
            Return _HomePostcode
        End Get
        Set(ByVal value As String)
            _HomePostcode = value
        End Set
    End Property
    Private _HomeCountry As String = ""
    ''' <summary>
    ''' HomeCountry reads and writes the bare Country element, and MailCountry is unaffected by it.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Country")>
    Public Property HomeCountry() As String
        Get
            Return _HomeCountry
        End Get
        Set(ByVal value As String)
            _HomeCountry = value
        End Set
    End Property

    Private _Phone1 As String = ""
    Public Property Phone1() As String
        Get
            Return _Phone1
        End Get
        Set(ByVal value As String)
            _Phone1 = value
        End Set
    End Property
    ''' <summary>
    ''' Phone2 and, further down, SecondaryEmail exist only in this class, so XML shaped like the
    ''' other result types leaves them as empty strings.
    ''' </summary>
    Private _Phone2 As String = ""
    Public Property Phone2() As String
        Get
            Return _Phone2
        End Get
        Set(ByVal value As String)
            _Phone2 = value
        End Set
    End Property
    Private _Fax As String = ""
    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property
    Private _Mobile As String = ""
    Public Property Mobile() As String
        Get
            Return _Mobile
        End Get
        Set(ByVal value As String)
            _Mobile = value
        End Set
    End Property
    Private _Email As String = ""
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property
    Private _SecondaryEmail As String = ""
    Public Property SecondaryEmail() As String
        Get
            Return _SecondaryEmail
        End Get
        Set(ByVal value As String)
            _SecondaryEmail = value
        End Set
    End Property
    ''' <summary>
    ''' The element is parsed as an int on read. A value of 14 gives 14, an empty or non-numeric
    ''' element throws during deserialization, and an absent element leaves 0.
    ''' </summary>
    Private _PaymentTerm As Integer = 0
    Public Property PaymentTerm() As Integer
        Get
            Return _PaymentTerm
        End Get
        Set(ByVal value As Integer)
            _PaymentTerm = value
        End Set
    End Property
    Private _PaymentTermType As String = ""
    Public Property PaymentTermType() As String
        Get
            Return _PaymentTermType
        End Get
        Set(ByVal value As String)
            _PaymentTermType = value
        End Set
    End Property
    Private _Currency As String = ""
    Public Property Currency() As String
        Get
            Return _Currency
        End Get
        Set(ByVal value As String)
            _Currency = value
        End Set
    End Property
    Private _Website As String = ""
    Public Property Website() As String
        Get
            Return _Website
        End Get
        Set(ByVal value As String)
            _Website = value
        End Set
    End Property
    Private _Notes As String = ""
    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            _Notes = value
        End Set
    End Property
    Private _TaxNumber As String = ""
    ''' <summary>
    ''' TaxNumber travels as ABN, matching AccPayResult.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ABN")>
    Public Property TaxNumber() As String
        Get
            Return _TaxNumber
        End Get
        Set(ByVal value As String)
            _TaxNumber = value
        End Set
    End Property
    ''' <summary>
    ''' This is held as an Integer, so the element text must be a whole number. Text such as "true"
    ''' fails to parse and stops deserialization, and an absent element leaves 0.
    ''' </summary>
    Private _OnStop As Integer = 0
    Public Property OnStop() As Integer
        Get
            Return _OnStop
        End Get
        Set(ByVal value As Integer)
            _OnStop = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the Integer fields around it, this is kept as text, so an empty element or an amount
    ''' with decimals or symbols is accepted as is. Any comparison or sum needs the caller to
    ''' convert it first, and that conversion can fail.
    ''' </summary>
    Private _CreditLimit As String = ""
    Public Property CreditLimit() As String
        Get
            Return _CreditLimit
        End Get
        Set(ByVal value As String)
            _CreditLimit = value
        End Set
    End Property
    ''' <summary>
    ''' This follows the same parsing rule as OnStop: an absent element means 0, and non-numeric
    ''' text throws.
    ''' </summary>
    Private _CompanyGroupID As Integer = 0
    Public Property CompanyGroupID() As Integer
        Get
            Return _CompanyGroupID
        End Get
        Set(ByVal value As Integer)
            _CompanyGroupID = value
        End Set
    End Property

    Private _AccRecContactID As String = ""
    ''' <summary>
    ''' The identifier comes from the element ID and is held as text, so no parsing can fail on
    ''' read.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property AccRecContactID() As String
        Get
            Return _AccRecContactID
        End Get
        Set(ByVal value As String)
            _AccRecContactID = value
        End Set
    End Property
    Private _AccRecContactName As String = ""
    ''' <summary>
    ''' The company name travels as the element CompanyName.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName() As String
        Get
            Return _AccRecContactName
        End Get
        Set(ByVal value As String)
            _AccRecContactName = value
        End Set
    End Property

    ''' <summary>
    ''' This is serialized as an element named json like the rest, and this class never reads or
    ''' fills it.
    ''' </summary>
    Private _json As String = ""
    Public Property json() As String
        Get
            Return _json
        End Get
        Set(ByVal value As String)
            _json = value
        End Set
    End Property
End Class
