' Text cell that reserves a strip of _larguraExtras pixels on its right for an icon drawn by
' subclasses, and takes its helper from itself or else from its column.
Imports System.ComponentModel
Imports System.Windows.Forms

Public MustInherit Class CyretiaCel
    Inherits DataGridViewTextBoxMergeCell

    Protected _larguraExtras As Integer = 22
    Private _helper As CyreTiaHelper

    Protected Overrides Function GetPreferredSize(graphics As Graphics, cellStyle As DataGridViewCellStyle, rowIndex As Integer, constraintSize As Size) As Size
        ' Padding is changed on the style object passed in, so the base measures the text plus the
        ' strip; a right padding of 3 becomes 25.
        cellStyle.Padding = New System.Windows.Forms.Padding(cellStyle.Padding.Left, cellStyle.Padding.Top, cellStyle.Padding.Right + _larguraExtras, cellStyle.Padding.Bottom)
        Return MyBase.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize)
    End Function

    <Browsable(False)>
    Public Property Helper() As CyreTiaHelper
        Get
            ' A helper set on the cell wins over the column's. Without one, the cell must sit in a
            ' CyretiaCol column.
            If Not _helper Is Nothing Then Return _helper
            Return CType(OwningColumn, CyretiaCol).Helper
        End Get
        Set(value As CyreTiaHelper)
            _helper = value
        End Set
    End Property
End Class
