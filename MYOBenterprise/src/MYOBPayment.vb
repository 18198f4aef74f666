''' <summary>
''' Holds one payment as strings, including deposit account, receipt date, invoice number, amount
''' applied, method and card ID, each defaulting to empty.
''' </summary>
Public Class MYOBPayment
    Public Property DepositAccount As String = ""
    Public Property ID As String = ""
    Public Property ReceiptDate As String = ""
    Public Property InvoiceNumber As String = ""
    Public Property AmountApplied As String = ""
    Public Property Memo As String = ""
    Public Property PaymentMethod As String = ""
    Public Property PaymentNotes As String = ""
    Public Property CardID As String = ""
End Class
