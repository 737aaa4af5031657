' A grid cell that holds a Double and is edited through DistEditorControl. When editing begins,
' the base class prepares the editing control, and this cell then passes the control its Helper
' and current Value. Painting draws the normal cell first and then an edit icon just inside the
' cell's right edge.
Imports System.Windows.Forms

Public Class DatagridViewDistCell
    Inherits CyretiaCel

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The grid builds the editing control from EditType, so the cast to DistEditorControl
        ' holds for this cell.
        Dim ctrl As DistEditorControl = DataGridView.EditingControl
        ctrl.Helper = Helper
        ctrl.EditingControlFormattedValue = Value
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(DistEditorControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(Double)
        End Get
    End Property

    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex,
             cellState, value, formattedValue, errorText,
             cellStyle, advancedBorderStyle, (paintParts))
        ' The icon's left edge sits _larguraExtras pixels in from the right border, centred
        ' vertically on that same width and shifted 2 pixels down.
        graphics.DrawImage(GERAL.GetNearestNeighbor(My.Resources.editcell), cellBounds.Right - _larguraExtras, cellBounds.Top + CInt((cellBounds.Height - _larguraExtras) / 2) + 2)
    End Sub

End Class
