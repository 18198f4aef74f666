''' <summary>
''' Lets the user give each invoice and supplier-invoice field a slot number and an on/off checkbox,
''' and saves every change at once through common.iniSave under the "NUD" section, keyed by control
''' name. The up-down handlers keep numbers unique within each group. When a user's change collides
''' with another control that has the same name prefix, that other control moves to the lowest free
''' number and is saved too. On load, common.iniLoad reads stored values back into every
''' NumericUpDown and CheckBox on the form, and controls with no stored value keep their designer
''' values.
''' </summary>
Public Class viewDataTabOptions

    ''' <summary>
    ''' Highest slot number the conflict search may give to a control whose name contains
    ''' "nud_invoice".
    ''' </summary>
    Public thisNumber As Integer = 10
    ''' <summary>
    ''' Highest slot number for the "nud_supinvoice" group, so a displaced supplier control gets a
    ''' number from 1 to 8.
    ''' </summary>
    Public thisSupNumber As Integer = 8
    ''' <summary>
    ''' Shared by every handler for reading and writing settings.
    ''' </summary>
    Public common As New Common

    ''' <summary>
    ''' Runs on MouseUp, KeyUp and Validated, not ValueChanged, so values set from code (on load or by the
    ''' clash reset below) never re-enter this. The KeyUp handler is a copy; change both together.
    ''' </summary>
    Private Sub NumericUpDown9_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles nud_invoice_jobNo.MouseUp, _
        nud_invoice_clientName.MouseUp, nud_invoice_category.MouseUp, nud_invoice_currency.MouseUp, nud_invoice_date.MouseUp, _
        nud_invoice_orderNumber.MouseUp, nud_invoice_gst.MouseUp, nud_invoice_totalInc.MouseUp, nud_invoice_totalEx.MouseUp, _
        nud_invoice_dueDate.MouseUp, nud_supinvoice_clientName.MouseUp, nud_supinvoice_currency.MouseUp, nud_supinvoice_category.MouseUp, _
        nud_supinvoice_PONumber.MouseUp, nud_supinvoice_supplierNumber.MouseUp, nud_supinvoice_date.MouseUp, nud_supinvoice_totalEx.MouseUp, nud_supinvoice_totalInc.MouseUp
        'Save position
        Dim thisControl As NumericUpDown = sender
        ' The new value is saved before the clash check, so it is kept even when no other control
        ' has to move.
        common.iniSave("NUD", thisControl.Name, thisControl.Value)
        'find max number
        Dim maxNum As Decimal = 0
        Dim prefix As String = ""
        ' InStr returns a position, so any nonzero result counts as True; "nud_supinvoice" does
        ' not contain "nud_invoice", so supplier controls take the Else branch.
        If InStr(thisControl.Name, "nud_invoice") Then
            maxNum = thisNumber
            prefix = "nud_invoice"
        Else
            maxNum = thisSupNumber
            prefix = "nud_supinvoice"
        End If
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is NumericUpDown Then
                Dim nud As NumericUpDown = ctrl
                ' Only controls in the sender's own group count as clashes; equal values across
                ' the two groups are allowed.
                If (nud.Value = thisControl.Value And Not nud Is thisControl) And InStr(nud.Name, prefix) Then
                    'they have conflicted - reset opposing control to the first number not used
                    Dim num As Decimal = 1
                    Dim countTove As Boolean = False
                    ' If every number up to maxNum is held, the loop ends without assigning
                    ' newNum, which then keeps its default of 0.
                    Dim newNum As Decimal
                    ' Tries 1, 2 and so on up to maxNum, taking the first number that no other
                    ' same-group control holds. The clashing control is still scanned, but its
                    ' value equals the sender's, so that number counts as taken. Example: jobNo
                    ' moves from 4 to 2 while clientName holds 2 and the others hold 1, 3 and 5 to
                    ' 10. Then 4 is the only free number, so clientName becomes 4 and the two
                    ' swap.
                    While num <> maxNum + 1
                        countTove = False
                        For Each ctrl2 As Control In Me.Controls
                            If TypeOf ctrl2 Is NumericUpDown Then
                                Dim nud2 As NumericUpDown = ctrl2
                                If nud2 IsNot thisControl AndAlso InStr(nud2.Name, prefix) Then
                                    If nud2.Value = num Then
                                        countTove = True
                                    End If
                                End If
                            End If
                        Next
                        If countTove = False Then
                            newNum = num
                            Exit While
                        End If
                        num += 1
                    End While
                    ' Assigning Value from code raises no MouseUp, KeyUp or Validated, so the
                    ' displaced control is not checked again.
                    nud.Value = newNum
                    common.iniSave("NUD", nud.Name, newNum)
                    ' Only the first clashing control is moved; the scan stops here.
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub NumericUpDown9_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles nud_invoice_jobNo.KeyUp, _
        nud_invoice_clientName.KeyUp, nud_invoice_category.KeyUp, nud_invoice_currency.KeyUp, nud_invoice_date.KeyUp, _
        nud_invoice_orderNumber.KeyUp, nud_invoice_gst.KeyUp, nud_invoice_totalInc.KeyUp, nud_invoice_totalEx.KeyUp, _
        nud_invoice_dueDate.KeyUp, nud_supinvoice_clientName.KeyUp, nud_supinvoice_currency.KeyUp, nud_supinvoice_category.KeyUp, _
        nud_supinvoice_PONumber.KeyUp, nud_supinvoice_supplierNumber.KeyUp, nud_supinvoice_date.KeyUp, nud_supinvoice_totalEx.KeyUp, nud_supinvoice_totalInc.KeyUp
        'Save position
        Dim thisControl As NumericUpDown = sender
        common.iniSave("NUD", thisControl.Name, thisControl.Value)
        'find max number
        Dim maxNum As Decimal = 0
        Dim prefix As String = ""
        If InStr(thisControl.Name, "nud_invoice") Then
            maxNum = thisNumber
            prefix = "nud_invoice"
        Else
            maxNum = thisSupNumber
            prefix = "nud_supinvoice"
        End If
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is NumericUpDown Then
                Dim nud As NumericUpDown = ctrl
                If (nud.Value = thisControl.Value And Not nud Is thisControl) And InStr(nud.Name, prefix) Then
                    'they have conflicted - reset opposing control to the first number not used
                    Dim num As Decimal = 1
                    Dim countTove As Boolean = False
                    Dim newNum As Decimal
                    While num <> maxNum + 1
                        countTove = False
                        For Each ctrl2 As Control In Me.Controls
                            If TypeOf ctrl2 Is NumericUpDown Then
                                Dim nud2 As NumericUpDown = ctrl2
                                If nud2 IsNot thisControl AndAlso InStr(nud2.Name, prefix) Then
                                    If nud2.Value = num Then
                                        countTove = True
                                    End If
                                End If
                            End If
                        Next
                        If countTove = False Then
                            newNum = num
                            Exit While
                        End If
                        num += 1
                    End While
                    nud.Value = newNum
                    common.iniSave("NUD", nud.Name, newNum)
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Covers mouse-wheel changes and typed values, which are committed when the control loses focus.
    ''' </summary>
    Private Sub NumericUpDown9_Validated(sender As System.Object, e As System.EventArgs) Handles nud_invoice_jobNo.Validated, _
        nud_invoice_clientName.Validated, nud_invoice_category.Validated, nud_invoice_currency.Validated, nud_invoice_date.Validated, _
        nud_invoice_orderNumber.Validated, nud_invoice_gst.Validated, nud_invoice_totalInc.Validated, nud_invoice_totalEx.Validated, _
        nud_invoice_dueDate.Validated, nud_supinvoice_clientName.Validated, nud_supinvoice_currency.Validated, nud_supinvoice_category.Validated, _
        nud_supinvoice_PONumber.Validated, nud_supinvoice_supplierNumber.Validated, nud_supinvoice_date.Validated, nud_supinvoice_totalEx.Validated, nud_supinvoice_totalInc.Validated
        ' Reuses the MouseUp logic and passes Nothing for the event args, because that handler
        ' never reads them.
        NumericUpDown9_MouseUp(sender, Nothing)
    End Sub

    Private Sub cb_invoice_jobNo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb_invoice_jobNo.CheckedChanged, _
        cb_invoice_clientName.CheckedChanged, cb_invoice_category.CheckedChanged, cb_invoice_currency.CheckedChanged, cb_invoice_date.CheckedChanged, _
        cb_invoice_orderNumber.CheckedChanged, cb_invoice_gst.CheckedChanged, cb_invoice_totalInc.CheckedChanged, cb_invoice_totalEx.CheckedChanged, _
        cb_invoice_dueDate.CheckedChanged, cb_supinvoice_clientName.CheckedChanged, cb_supinvoice_currency.CheckedChanged, cb_supinvoice_category.CheckedChanged, _
        cb_supinvoice_PONumber.CheckedChanged, cb_supinvoice_supplierNumber.CheckedChanged, cb_supinvoice_date.CheckedChanged, cb_supinvoice_totalEx.CheckedChanged, cb_supinvoice_totalInc.CheckedChanged
        'Save position
        Dim thisControl As CheckBox = sender
        ' Checkbox states share the "NUD" section with the numbers and are stored as the Boolean's
        ' text, which CBool reads back on load.
        common.iniSave("NUD", thisControl.Name, thisControl.Checked.ToString)
    End Sub

    Private Sub viewDataTabOptions_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        'Load Settings
        'load numbers
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is NumericUpDown Then
                Dim thisControl As NumericUpDown = ctrl
                ' An empty result means nothing is stored for this control, so its designer value
                ' stays.
                Dim sett = common.iniLoad("NUD", thisControl.Name)
                If sett <> "" Then
                    ' Setting Value here does not run the clash handlers, so stored numbers are
                    ' applied as they are, without reshuffling.
                    thisControl.Value = CDec(sett)
                End If
            End If
        Next
        'load checkboxes
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                Dim thisControl As CheckBox = ctrl
                Dim sett = common.iniLoad("NUD", thisControl.Name)
                If sett <> "" Then
                    ' Setting Checked raises CheckedChanged, which writes the same value straight
                    ' back to the settings.
                    thisControl.Checked = CBool(sett)
                End If
            End If
        Next
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Closing needs no save step, because every change was written when it was made.
        Me.Close()
    End Sub
End Class
