''' <summary>
''' Holds the card details of suppliers, employees and customers as three separate classes of plain
''' properties. Each property wraps a private field with no checks, so any value, including Nothing,
''' is stored and returned unchanged. String fields start as empty strings and Booleans as False, so
''' an unset member reads back as "" or False. The address members have no initializer. The three
''' classes repeat the shared members (RecordID, CardID, Name, bank details, IsInactive,
''' IsIndividual, names and address) without a common base type, so a change to a shared member has
''' to be made in each class by hand.
''' </summary>
Public Class MYOBSupplier

    ''' <summary>
    ''' RecordID is kept as a String, not a number, so it is stored and compared as text, and it
    ''' reads as "" until a caller assigns it.
    ''' </summary>
    Private _RecordID As String = ""
    Property RecordID() As String
        Get
            Return _RecordID
        End Get
        Set(ByVal value As String)
            _RecordID = value
        End Set
    End Property
    ''' <summary>
    ''' CardID is a separate text field from RecordID, and nothing here links the two or checks one
    ''' against the other.
    ''' </summary>
    Private _CardID As String = ""
    Property CardID() As String
        Get
            Return _CardID
        End Get
        Set(ByVal value As String)
            _CardID = value
        End Set
    End Property
    ''' <summary>
    ''' Name is stored independently of FirstName and LastName below. Setting one never changes the
    ''' others, so code that reads both forms has to set them together.
    ''' </summary>
    Private _Name As String = ""
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    ''' <summary>
    ''' The three bank members, BankAccountName, BSB and BankAccountNumber, are plain strings with
    ''' no format or length check, so leading zeros, spaces or dashes are kept exactly as given.
    ''' </summary>
    Private _BankAccountName As String = ""
    Property BankAccountName() As String
        Get
            Return _BankAccountName
        End Get
        Set(ByVal value As String)
            _BankAccountName = value
        End Set
    End Property
    Private _BSB As String = ""
    Property BSB() As String
        Get
            Return _BSB
        End Get
        Set(ByVal value As String)
            _BSB = value
        End Set
    End Property
    Private _BankAccountNumber As String = ""
    Property BankAccountNumber() As String
        Get
            Return _BankAccountNumber
        End Get
        Set(ByVal value As String)
            _BankAccountNumber = value
        End Set
    End Property
    ''' <summary>
    ''' IsInactive defaults to False, so a new supplier reports False here until a caller sets it.
    ''' </summary>
    Private _IsInactive As Boolean = False
    Property IsInactive() As Boolean
        Get
            Return _IsInactive
        End Get
        Set(ByVal value As Boolean)
            _IsInactive = value
        End Set
    End Property
    ''' <summary>
    ''' ABN appears only on the supplier and has no check, so an empty string is all a reader sees
    ''' whether it was never set or was set to "".
    ''' </summary>
    Private _ABN As String = ""
    Property ABN() As String
        Get
            Return _ABN
        End Get
        Set(ByVal value As String)
            _ABN = value
        End Set
    End Property
    ''' <summary>
    ''' IsIndividual is not tied to the name fields by any code here; it is only a flag that
    ''' defaults to False.
    ''' </summary>
    Private _IsIndividual As Boolean = False
    Property IsIndividual() As Boolean
        Get
            Return _IsIndividual
        End Get
        Set(ByVal value As Boolean)
            _IsIndividual = value
        End Set
    End Property
    Private _LastName As String = ""
    Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _FirstName As String = ""
    Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the string fields, Address1 has no initializer, so a new instance holds the type's
    ''' default until a caller assigns one.
    ''' </summary>
    Private _Address1 As MYOBAddress
    Property Address1() As MYOBAddress
        Get
            Return _Address1
        End Get
        Set(ByVal value As MYOBAddress)
            _Address1 = value
        End Set
    End Property
    ''' <summary>
    ''' FormattedAddress is stored apart from Address1. Nothing here builds it from Address1 or
    ''' updates it when Address1 changes, so the two can differ unless the caller sets both.
    ''' </summary>
    Private _FormattedAddress As String = ""
    Property FormattedAddress() As String
        Get
            Return _FormattedAddress
        End Get
        Set(ByVal value As String)
            _FormattedAddress = value
        End Set
    End Property
End Class
''' <summary>
''' Employee card with the same shared members as the supplier, minus ABN, plus StartDate,
''' DateofBirth and TaxFileNumber.
''' </summary>
Public Class MYOBEmployee

    Private _RecordID As String = ""
    Property RecordID() As String
        Get
            Return _RecordID
        End Get
        Set(ByVal value As String)
            _RecordID = value
        End Set
    End Property
    Private _CardID As String = ""
    Property CardID() As String
        Get
            Return _CardID
        End Get
        Set(ByVal value As String)
            _CardID = value
        End Set
    End Property
    Private _Name As String = ""
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _BankAccountName As String = ""
    Property BankAccountName() As String
        Get
            Return _BankAccountName
        End Get
        Set(ByVal value As String)
            _BankAccountName = value
        End Set
    End Property
    Private _BSB As String = ""
    Property BSB() As String
        Get
            Return _BSB
        End Get
        Set(ByVal value As String)
            _BSB = value
        End Set
    End Property
    Private _BankAccountNumber As String = ""
    Property BankAccountNumber() As String
        Get
            Return _BankAccountNumber
        End Get
        Set(ByVal value As String)
            _BankAccountNumber = value
        End Set
    End Property
    ''' <summary>
    ''' StartDate is a String, not a Date, so no parsing or validation happens here. Whatever text
    ''' the caller supplies is kept as is, and comparing two values compares text, not dates.
    ''' </summary>
    Private _StartDate As String = ""
    Property StartDate() As String
        Get
            Return _StartDate
        End Get
        Set(ByVal value As String)
            _StartDate = value
        End Set
    End Property
    ''' <summary>
    ''' DateofBirth follows the same rule as StartDate: it is text only and defaults to "", which a
    ''' caller has to tell apart from a real date before converting.
    ''' </summary>
    Private _DateofBirth As String = ""
    Property DateofBirth() As String
        Get
            Return _DateofBirth
        End Get
        Set(ByVal value As String)
            _DateofBirth = value
        End Set
    End Property
    Private _IsInactive As Boolean = False
    Property IsInactive() As Boolean
        Get
            Return _IsInactive
        End Get
        Set(ByVal value As Boolean)
            _IsInactive = value
        End Set
    End Property
    ''' <summary>
    ''' TaxFileNumber is kept as text, so leading zeros or separators survive, and there is no check
    ''' on length or digits.
    ''' </summary>
    Private _TaxFileNumber As String = ""
    Property TaxFileNumber() As String
        Get
            Return _TaxFileNumber
        End Get
        Set(ByVal value As String)
            _TaxFileNumber = value
        End Set
    End Property
    Private _IsIndividual As Boolean = False
    Property IsIndividual() As Boolean
        Get
            Return _IsIndividual
        End Get
        Set(ByVal value As Boolean)
            _IsIndividual = value
        End Set
    End Property
    Private _LastName As String = ""
    Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _FirstName As String = ""
    Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    ''' <summary>
    ''' As on the supplier, Address1 starts unassigned, and FormattedAddress below is kept
    ''' separately from it.
    ''' </summary>
    Private _Address1 As MYOBAddress
    Property Address1() As MYOBAddress
        Get
            Return _Address1
        End Get
        Set(ByVal value As MYOBAddress)
            _Address1 = value
        End Set
    End Property
    Private _FormattedAddress As String = ""
    Property FormattedAddress() As String
        Get
            Return _FormattedAddress
        End Get
        Set(ByVal value As String)
            _FormattedAddress = value
        End Set
    End Property
End Class
''' <summary>
''' Customer card with the shared members plus TaxFileNumber, payment terms, a second address pair
''' and a credit limit. It is the only class here holding both Address1/FormattedAddress and
''' Address2/FormattedAddress2.
''' </summary>
Public Class MYOBCustomer

    Private _RecordID As String = ""
    Property RecordID() As String
        Get
            Return _RecordID
        End Get
        Set(ByVal value As String)
            _RecordID = value
        End Set
    End Property
    Private _CardID As String = ""
    Property CardID() As String
        Get
            Return _CardID
        End Get
        Set(ByVal value As String)
            _CardID = value
        End Set
    End Property
    Private _Name As String = ""
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _BankAccountName As String = ""
    Property BankAccountName() As String
        Get
            Return _BankAccountName
        End Get
        Set(ByVal value As String)
            _BankAccountName = value
        End Set
    End Property
    Private _BSB As String = ""
    Property BSB() As String
        Get
            Return _BSB
        End Get
        Set(ByVal value As String)
            _BSB = value
        End Set
    End Property
    Private _BankAccountNumber As String = ""
    Property BankAccountNumber() As String
        Get
            Return _BankAccountNumber
        End Get
        Set(ByVal value As String)
            _BankAccountNumber = value
        End Set
    End Property
    ''' <summary>
    ''' TermsOfPayment and BalanceDays are both strings, so a day count in BalanceDays has to be
    ''' converted by the caller before any arithmetic, and an unset value is "".
    ''' </summary>
    Private _TermsOfPayment As String = ""
    Property TermsOfPayment() As String
        Get
            Return _TermsOfPayment
        End Get
        Set(ByVal value As String)
            _TermsOfPayment = value
        End Set
    End Property
    Private _BalanceDays As String = ""
    Property BalanceDays() As String
        Get
            Return _BalanceDays
        End Get
        Set(ByVal value As String)
            _BalanceDays = value
        End Set
    End Property
    Private _IsInactive As Boolean = False
    Property IsInactive() As Boolean
        Get
            Return _IsInactive
        End Get
        Set(ByVal value As Boolean)
            _IsInactive = value
        End Set
    End Property
    Private _TaxFileNumber As String = ""
    Property TaxFileNumber() As String
        Get
            Return _TaxFileNumber
        End Get
        Set(ByVal value As String)
            _TaxFileNumber = value
        End Set
    End Property
    Private _IsIndividual As Boolean = False
    Property IsIndividual() As Boolean
        Get
            Return _IsIndividual
        End Get
        Set(ByVal value As Boolean)
            _IsIndividual = value
        End Set
    End Property
    Private _LastName As String = ""
    Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _FirstName As String = ""
    Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    ''' <summary>
    ''' Address1 and Address2 are independent members with no initializer. Each pairs with its own
    ''' formatted string, FormattedAddress and FormattedAddress2, and no code here keeps a pair in
    ''' step.
    ''' </summary>
    Private _Address1 As MYOBAddress
    Property Address1() As MYOBAddress
        Get
            Return _Address1
        End Get
        Set(ByVal value As MYOBAddress)
            _Address1 = value
        End Set
    End Property
    Private _Address2 As MYOBAddress
    Property Address2() As MYOBAddress
        Get
            Return _Address2
        End Get
        Set(ByVal value As MYOBAddress)
            _Address2 = value
        End Set
    End Property
    Private _FormattedAddress As String = ""
    Property FormattedAddress() As String
        Get
            Return _FormattedAddress
        End Get
        Set(ByVal value As String)
            _FormattedAddress = value
        End Set
    End Property
    Private _FormattedAddress2 As String = ""
    Property FormattedAddress2() As String
        Get
            Return _FormattedAddress2
        End Get
        Set(ByVal value As String)
            _FormattedAddress2 = value
        End Set
    End Property
    ''' <summary>
    ''' CreditLimit is a Double starting at 0.0, so a customer whose limit was never set reads the
    ''' same as one explicitly set to zero.
    ''' </summary>
    Private _CreditLimit As Double = 0.0
    Property CreditLimit() As Double
        Get
            Return _CreditLimit
        End Get
        Set(ByVal value As Double)
            _CreditLimit = value
        End Set
    End Property
End Class
