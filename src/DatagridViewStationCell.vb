Imports System.Windows.Forms

''' <summary>
''' Cell that stores a station as a Double and shows it formatted against an alignment object id.
''' Room is reserved on the right for the pick icon.
''' </summary>
Public Class DatagridViewStationCell
    Inherits CyretiaCel

    Private _Objectid As galrivioObjectId = galrivioObjectId.Null()

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property Objectid As galrivioObjectId
        Get
            ' Lookup order is the id set on this cell, then the bound ItemObj's id, then the
            ' column's id. The first non-null wins, and Null is returned when none is set.
            If Not _Objectid.isNull() Then Return _Objectid
            Dim item As ItemObj = TryCast(OwningRow.DataBoundItem, ItemObj)
            If item IsNot Nothing AndAlso Not item.ObjectId.isNull() Then Return item.ObjectId
            Dim col As DatagridViewStationColumn = TryCast(OwningColumn, DatagridViewStationColumn)
            If col IsNot Nothing AndAlso Not col.Objectid.isNull() Then Return col.Objectid
            Return galrivioObjectId.Null()
        End Get
        Set(value As galrivioObjectId)
            _Objectid = value
        End Set
    End Property

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The cast holds because EditType returns StationEditorControl. Objectid and Helper are
        ' passed on before the value is assigned.
        Dim ctl As StationEditorControl = CType(DataGridView.EditingControl, StationEditorControl)
        ctl.Objectid = Objectid()
        ctl.Helper = Helper
        ctl.EditingControlFormattedValue = Value
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(StationEditorControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(Double)
        End Get
    End Property
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        ' Draws the icon in the strip that CyretiaCel adds to the right padding, centred
        ' vertically plus 2 px. For a 30 px row: top + CInt((30 - 22) / 2) + 2 = top + 6.
        graphics.DrawImage(GetNearestNeighbor(My.Resources.getstation), cellBounds.Right - _larguraExtras, cellBounds.Top + CInt((cellBounds.Height - _larguraExtras) / 2) + 2)
    End Sub

    Protected Overrides Function GetClipboardContent(rowIndex As Integer, firstCell As Boolean, lastCell As Boolean, inFirstRow As Boolean, inLastRow As Boolean, format As String) As Object
        ' Copies the raw number, not the formatted station text, followed by the separator the
        ' base class puts after text: a tab or comma between cells, a line break after a row. A
        ' cell of the range that is not selected gives only the separator, as in the base class.
        If format <> DataFormats.Text AndAlso format <> DataFormats.UnicodeText AndAlso format <> DataFormats.CommaSeparatedValue Then Return MyBase.GetClipboardContent(rowIndex, firstCell, lastCell, inFirstRow, inLastRow, format)
        Return If(Selected, If(Value, "").ToString(), "") & If(Not lastCell, If(format = DataFormats.CommaSeparatedValue, ",", vbTab), If(inLastRow, "", Environment.NewLine))
    End Function
    Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As System.ComponentModel.TypeConverter, formattedValueTypeConverter As System.ComponentModel.TypeConverter, context As DataGridViewDataErrorContexts) As Object
        Dim fv As Object
        ' Without an alignment id the cell shows the h("NoAlin") text instead of a station.
        If Not (Objectid.isNull()) Then
            fv = Helper.ConvertStationWithEquation(Objectid, CDbl(value), 0, StationFormat.StationFormat, CaractereSeparador.Virgula, CarctereEstaca.Plus)
        Else
            fv = h("NoAlin")
        End If
        Return fv
    End Function

End Class
