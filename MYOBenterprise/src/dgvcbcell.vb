' Check-box grid cell that first draws the normal cell. Then, only when the cell is read-only, it
' paints a disabled-style check box over it, checked or unchecked according to the formatted
' value.
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Class dgvcbcell
    Inherits DataGridViewCheckBoxCell

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        If Me.ReadOnly = True Then
            Dim pos As New System.Drawing.Point
            Dim glyphsize = CheckBoxRenderer.GetGlyphSize(graphics, System.Windows.Forms.VisualStyles.CheckBoxState.CheckedDisabled)
            pos = cellBounds.Location()
            ' Centres the glyph in the cell, using a glyph size measured once with the
            ' CheckedDisabled state for both states. Example: a 40 by 20 cell with a 13 by 13
            ' glyph gives offsets (40-13-1)/2 = 13 and (20-13-1)/2 = 3 from the cell's top-left
            ' corner.
            pos.Offset((cellBounds.Width - glyphsize.Width - 1) / 2, (cellBounds.Height - glyphsize.Height - 1) / 2)

            ' Only a painted value of True or CheckState.Checked draws checked. Nothing, DBNull
            ' or any other value draws unchecked.
            If True.Equals(formattedValue) OrElse CheckState.Checked.Equals(formattedValue) Then
                CheckBoxRenderer.DrawCheckBox(graphics, pos, VisualStyles.CheckBoxState.CheckedDisabled)
            Else
                CheckBoxRenderer.DrawCheckBox(graphics, pos, VisualStyles.CheckBoxState.UncheckedDisabled)
            End If
        End If
    End Sub

End Class
