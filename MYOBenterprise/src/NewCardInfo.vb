''' <summary>
''' Carries a card's RecordID, CardID and Name together with a second card ID, OldCardID, so both
''' IDs can travel side by side. All four are strings that default to "" and are stored without
''' checks.
''' </summary>
Public Class NewCardInfo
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
    Private _OldCardID As String = ""
    Property OldCardID() As String
        Get
            Return _OldCardID
        End Get
        Set(ByVal value As String)
            _OldCardID = value
        End Set
    End Property
End Class
