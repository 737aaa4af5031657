Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Represents a DataGridView cell containing colours that can be edited
''' by the user. Edited to be used under a character variable table column 
''' of a datagridview
''' and compatible with .net framework 4+
''' </summary>
Public Class DataGridViewColourPickerCell
    Inherits DataGridViewTextBoxCell

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(DataGridViewColourPickerEditor)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            Return GetType(Color)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return Color.White
        End Get
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        ' Ensure the cell is displayed nicely for different DataGridView.SelectionMode values.
        cellStyle.Padding = New Padding(cellBounds.Height, 0, 0, 0)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim r As New Rectangle(cellBounds.X + 3, cellBounds.Y + 3, cellBounds.Height - 8, cellBounds.Height - 8)

        ' Paint the rectangle with the selected colour.
        Using pincel As New SolidBrush(CType(value, Color))
            graphics.FillRectangle(pincel, r)
        End Using

        ' Draw a border around it.
        graphics.DrawRectangle(Pens.Black, r)

    End Sub

    ''' <summary>
    ''' The selection is matched through Color.FromName, so only a formatted value that is a colour
    ''' name, such as "Red", maps to an entry in the list.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        ' Set the value of the editing control to the current cell value.
        DirectCast(Me.DataGridView.EditingControl, DataGridViewColourPickerEditor).SelectedItem = Color.FromName(CStr(initialFormattedValue))
    End Sub

End Class
