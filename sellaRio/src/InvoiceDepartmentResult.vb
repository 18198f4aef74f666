''' <summary>
''' Carries one record of text fields that start empty, holding both the ex-tax and inc-tax amounts
''' as strings, while GSTAmount alone is a Double starting at zero.
''' </summary>
Public Class InvoiceDepartmentResult

    Public Property Name As String = ""
    Public Property Section As String = ""
    Public Property Description As String = ""
    Public Property AccountNo As String = ""
    Public Property TaxCode As String = ""
    Public Property Tracking As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property GSTAmount As Double = 0
    Public Property InvoiceDescription As String = ""
    Public Property Job As String = ""

End Class
