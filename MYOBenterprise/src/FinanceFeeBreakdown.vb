''' <summary>
''' Holds a tax code, amounts with and without tax, the tax amount, a category and an account number
''' as strings, each empty by default.
''' </summary>
Public Class FinanceFeeBreakdown
    Public Sub New()

    End Sub

    Public Property TaxCode As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountExTax As String = ""
    Public Property TaxAmount As String = ""
    Public Property Category As String = ""
    Public Property AccountNo As String = ""
End Class
