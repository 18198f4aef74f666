' Holds one contact record as a flat set of read/write properties so that XmlSerializer can turn
' it into XML and back without custom code. Every property wraps a private field that starts as an
' empty string or 0. An element missing from the input therefore leaves that default in place
' rather than Nothing. Six properties carry XmlElement attributes that give their XML element a
' name different from the property, and all the others use the property name unchanged.
Imports System.Xml.Serialization
''' <summary>
''' No constructor is declared, so XmlSerializer calls the implicit public parameterless one before
''' setting properties. With no XmlRoot attribute the root element takes the class name,
''' AccPayResult, and a document with any other root name will not deserialize into this type.
''' </summary>
Public Class AccPayResult
    ''' <summary>
    ''' Because each text field starts as an empty string, a new record serializes every field as an
    ''' empty element. If a caller assigns Nothing through a setter instead, XmlSerializer leaves
    ''' that element out entirely.
    ''' </summary>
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
    ''' XML element names are case-sensitive, so this attribute binds the element MailPostCode, with
    ''' a capital C, to the property. An incoming element spelled MailPostcode matches nothing, is
    ''' skipped by XmlSerializer and leaves the empty default.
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
    ''' <summary>
    ''' The same renaming as MailPostcode applies here, so the element is HomePostCode.
    ''' </summary>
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
    ''' The home country travels under the bare name Country, while MailCountry keeps its own name.
    ''' A Country element therefore only ever fills HomeCountry.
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
    Private _Fax As String = ""
    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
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
    ''' <summary>
    ''' Unlike most fields this one is an Integer, so XmlSerializer parses the element text as an
    ''' int. A value of 30 round-trips as 30, while text such as "30 days" or an empty element makes
    ''' deserialization throw; an absent element leaves 0.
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
    ''' <summary>
    ''' This is stored as free text next to the numeric PaymentTerm, and nothing here checks that
    ''' the two agree.
    ''' </summary>
    Private _PaymentTermType As String = ""
    Public Property PaymentTermType() As String
        Get
            Return _PaymentTermType
        End Get
        Set(ByVal value As String)
            _PaymentTermType = value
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
    ''' This property is written and read as the element ABN rather than TaxNumber, so XML produced
    ''' or parsed elsewhere has to use that name.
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
    Private _AccountName As String = ""
    Public Property AccountName() As String
        Get
            Return _AccountName
        End Get
        Set(ByVal value As String)
            _AccountName = value
        End Set
    End Property
    Private _BSB As String = ""
    Public Property BSB() As String
        Get
            Return _BSB
        End Get
        Set(ByVal value As String)
            _BSB = value
        End Set
    End Property
    Private _AccountNo As String = ""
    Public Property AccountNo() As String
        Get
            Return _AccountNo
        End Get
        Set(ByVal value As String)
            _AccountNo = value
        End Set
    End Property
    Private _Account As String = ""
    Public Property Account() As String
        Get
            Return _Account
        End Get
        Set(ByVal value As String)
            _Account = value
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
    Private _AccPayContactID As String = ""
    ''' <summary>
    ''' The identifier travels as the element ID and is held as text, so values with leading zeros
    ''' or non-digits survive unchanged and no numeric parsing can fail.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property AccPayContactID() As String
        Get
            Return _AccPayContactID
        End Get
        Set(ByVal value As String)
            _AccPayContactID = value
        End Set
    End Property
    Private _AccPayContactName As String = ""
    ''' <summary>
    ''' This maps to CompanyName in XML; ContactName, FirstName and LastName below are separate
    ''' fields that keep their own element names.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="CompanyName")>
    Public Property AccPayContactName() As String
        Get
            Return _AccPayContactName
        End Get
        Set(ByVal value As String)
            _AccPayContactName = value
        End Set
    End Property
    Private _ContactName As String = ""
    Public Property ContactName() As String
        Get
            Return _ContactName
        End Get
        Set(ByVal value As String)
            _ContactName = value
        End Set
    End Property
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
    Private _Mobile As String = ""
    Public Property Mobile() As String
        Get
            Return _Mobile
        End Get
        Set(ByVal value As String)
            _Mobile = value
        End Set
    End Property
    Private _Position As String = ""
    Public Property Position() As String
        Get
            Return _Position
        End Get
        Set(ByVal value As String)
            _Position = value
        End Set
    End Property
    Private _Tax As String = ""
    Public Property Tax() As String
        Get
            Return _Tax
        End Get
        Set(ByVal value As String)
            _Tax = value
        End Set
    End Property
    Private _Type As String = ""
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' This is serialized like every other property, as an element named json. Nothing in this
    ''' class fills, reads or checks it, so it holds whatever the caller assigned.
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
