' Holds one record for XmlSerializer as read/write properties over fields that default to an empty
' string or 0, so absent elements keep those defaults. Only ID, HomePostCode and Country are
' renamed in XML. Every other element, including EmployeeName and TaxFileNo, uses its property
' name. There are home address fields but no mailing ones.
Imports System.Xml.Serialization
''' <summary>
''' With no XmlRoot given, the root element must be EmployeeResult. XmlSerializer calls the implicit
''' parameterless constructor before filling properties.
''' </summary>
Public Class EmployeeResult

    Private _EmployeeID As String = ""
    ''' <summary>
    ''' The identifier is read from the element ID and stored as text, so values with leading zeros
    ''' round-trip unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property EmployeeID() As String
        Get
            Return _EmployeeID
        End Get
        Set(ByVal value As String)
            _EmployeeID = value
        End Set
    End Property
    Private _EmployeeName As String = ""
    ''' <summary>
    ''' This carries no attribute, so the element is EmployeeName itself, unlike the CompanyName
    ''' mapping in the other result classes.
    ''' </summary>
    Public Property EmployeeName() As String
        Get
            Return _EmployeeName
        End Get
        Set(ByVal value As String)
            _EmployeeName = value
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
    ''' The bare Country element fills the home country, and with no mailing fields here it is the
    ''' only country value.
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
    Private _PaymentTerm As Integer = 0
    ''' <summary>
    ''' Because this is an Integer, the element text is parsed as an int. An empty or non-numeric
    ''' element throws on read, and an absent one leaves 0.
    ''' </summary>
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
    Private _Position As String = ""
    Public Property Position() As String
        Get
            Return _Position
        End Get
        Set(ByVal value As String)
            _Position = value
        End Set
    End Property
    Private _TaxFileNo As String = ""
    ''' <summary>
    ''' This is not renamed, so it appears as TaxFileNo rather than ABN, the name TaxNumber uses in
    ''' the other result classes.
    ''' </summary>
    Public Property TaxFileNo() As String
        Get
            Return _TaxFileNo
        End Get
        Set(ByVal value As String)
            _TaxFileNo = value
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
    ''' <summary>
    ''' DOB and DOC below are held as text rather than dates, so no date parsing or format check
    ''' happens on read. Whatever the element contains is stored unchanged and must be parsed by the
    ''' caller.
    ''' </summary>
    Private _DOB As String = ""
    Public Property DOB() As String
        Get
            Return _DOB
        End Get
        Set(ByVal value As String)
            _DOB = value
        End Set
    End Property
    Private _DOC As String = ""
    Public Property DOC() As String
        Get
            Return _DOC
        End Get
        Set(ByVal value As String)
            _DOC = value
        End Set
    End Property


    ''' <summary>
    ''' This is serialized as an element named json, and nothing here reads or sets it.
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
