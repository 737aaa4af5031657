' Extends the grid with tracking of the cell under the mouse, optional 1-based row numbers in the
' row headers, and black lines after the last frozen row and column. It also handles the Delete
' key and Ctrl+V for callers that route key presses through ProcessaOnKeyDown. Both key paths
' write through SetValue, which converts display text for special cell types and, on bound rows,
' may set the bound object's property through a TypeConverter. Paste maps clipboard columns onto
' visible columns in display order, as given by GetColumnsVisibleSortedByDisplayIndex.
Imports System.ComponentModel
Imports System.Reflection

Public Class DataGridView2
    Inherits DataGridView

    ''' <summary>
    ''' Column and row indices of the cell the mouse last entered. Both start at 0, so before any
    ''' entry CurrentMouseCell returns cell (0,0) if that cell exists.
    ''' </summary>
    Private _column, _row As Integer

    Private _RowCounters As Boolean
    ''' <summary>
    ''' When True, OnCellPainting draws each row's 1-based number in its header cell.
    ''' </summary>
    Public Property RowCounters() As Boolean
        Get
            Return _RowCounters
        End Get
        Set(value As Boolean)
            _RowCounters = value
        End Set
    End Property

    Public Function CurrentMouseCell() As DataGridViewCell
        Try
            ' An index that does not fit the grid, such as -1 from a header cell, throws here and
            ' ends as Nothing.
            Return Me.Item(_column, _row)
        Catch
            Return Nothing
        End Try
    End Function

    Sub New()
        MyBase.New()

        ' Reduces flicker from the extra drawing done in OnCellPainting.
        MyBase.DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnCellMouseEnter(e As DataGridViewCellEventArgs)
        _column = e.ColumnIndex
        _row = e.RowIndex

        MyBase.OnCellMouseEnter(e)
    End Sub

    Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)

        ' The whole cell is painted first so the number and lines go on top. Because Handled is
        ' set to True below, the grid does not paint the cell a second time.
        e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

        If e.ColumnIndex < 0 And e.RowIndex >= 0 And Me.RowCounters Then
            ' Row 0 shows "1". The Integer becomes text by implicit conversion.
            Dim indexString As String = (e.RowIndex + 1)
            Dim centerFormat As StringFormat = New StringFormat()
            centerFormat.Alignment = StringAlignment.Far
            centerFormat.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(indexString, e.CellStyle.Font, SystemBrushes.ControlText, e.CellBounds, centerFormat)
            centerFormat.Dispose()
        End If

        If e.RowIndex <> -1 And e.ColumnIndex <> -1 Then

            ' Scans every row on each data-cell paint. The last frozen row in collection order
            ' gets a line along its bottom edge, drawn one pixel inside the cell.
            Dim lastFrozenRow As DataGridViewRow = Nothing
            For Each r As DataGridViewRow In Me.Rows
                If r.Frozen Then lastFrozenRow = r
            Next
            If Me.Rows(e.RowIndex).Frozen And Me.Rows(e.RowIndex) Is lastFrozenRow Then
                e.Graphics.DrawLine(Pens.Black, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1)
            End If

            ' Uses visible columns in display order, so the line marks the right edge of the
            ' frozen block as the user sees it.
            Dim lastFrozenColumn As DataGridViewColumn = Nothing
            For Each c As DataGridViewColumn In Me.GetColumnsVisibleSortedByDisplayIndex
                If c.Frozen Then lastFrozenColumn = c
            Next
            If Me.Columns(e.ColumnIndex).Frozen And Me.Columns(e.ColumnIndex) Is lastFrozenColumn Then
                e.Graphics.DrawLine(Pens.Black, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
            End If
        End If

        e.Handled = True

        ' The base call raises the CellPainting event for outside handlers after the custom
        ' drawing.
        MyBase.OnCellPainting(e)

    End Sub

    Private Sub SetValue(c As DataGridViewCell, valor As Object)
        ' Read-only cells are skipped, so Delete and paste leave them unchanged.
        If c.ReadOnly Then Exit Sub

        Dim objCell = TryCast(c, DatagridviewSelObjComboBoxCell)
        If objCell IsNot Nothing Then
            valor = objCell.GetValueByDisplayName(valor)
        End If

        Dim cbCell = TryCast(c, DataGridViewCheckBoxCell)
        If cbCell IsNot Nothing Then
            If cbCell.ThreeState Then
                ' A three-state check box gets the position of the text in this list (0, 1 or 2),
                ' or -1 when nothing matches.
                valor = Array.IndexOf({"Limpo".h, "Selecionado".h, "Indeterminado".h}, valor)
            End If
        End If

        If c.OwningRow.DataBoundItem IsNot Nothing Then
            ' The property is found by the column's DataPropertyName on the bound item's runtime
            ' type.
            Dim propInfo As PropertyInfo = c.OwningRow.DataBoundItem.GetType.GetProperty(c.OwningColumn.DataPropertyName)
            Dim customAttributesTypeConverter As TypeConverter = Nothing
            ' Any failure here leaves the converter Nothing, and the cell value is then set
            ' directly. Examples are a property with no TypeConverterAttribute, or a type name
            ' that Type.GetType cannot resolve.
            Try
                '#####################TYPE CONVERTER CUSTOM CLASS ############
                customAttributesTypeConverter = CType(Activator.CreateInstance(Type.GetType(CType(propInfo.GetCustomAttributes(GetType(TypeConverterAttribute), True)(0), TypeConverterAttribute).ConverterTypeName)), TypeConverter)
            Catch
            End Try

            ' With a converter, the value is written straight to the bound object's property
            ' instead of the cell. A failed conversion keeps the raw value, and a failed set is
            ' ignored.
            If customAttributesTypeConverter IsNot Nothing Then
                Try
                    valor = customAttributesTypeConverter.ConvertFrom(valor)
                Catch
                End Try

                Try
                    propInfo.SetValue(c.OwningRow.DataBoundItem, valor)
                Catch
                End Try
            Else
                c.Value = valor
            End If

        Else
            c.Value = valor

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True when Delete or Ctrl+V was handled, so the caller can stop further key
    ''' processing. Other keys, or an error during paste, return False.
    ''' </summary>
    Public Function ProcessaOnKeyDown(e As KeyEventArgs) As Boolean
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Delete Then
                Try

                    For Each c As DataGridViewCell In Me.SelectedCells
                        If Not (c.ColumnIndex < 0 Or c.RowIndex < 0) Then
                            ' Each selected data cell gets its column's new-row default. Header
                            ' cells with index -1 are skipped.
                            SetValue(c, c.DefaultNewRowValue)
                        End If
                    Next

                Catch

                End Try

                ' Delete is reported as handled even if clearing stopped partway through an error.
                Return True

            ElseIf e.KeyCode = System.Windows.Forms.Keys.V And e.Control Then

                Dim str$ = Clipboard.GetText()

                Dim colsSorted = GetColumnsVisibleSortedByDisplayIndex()
                ' Paste starts at the current cell. The start column is its position among visible
                ' columns in display order, not its Index.
                Dim countRow As Integer = Me.CurrentCell.RowIndex
                Dim countColumn As Integer = colsSorted.IndexOf(Me.CurrentCell.OwningColumn)

                ' Split on CR only. The LF that follows stays at the start of the next row and is
                ' trimmed off. The outer trim drops the trailing line break, so no empty last row
                ' is pasted. Only line breaks are trimmed, so an empty first cell keeps its place.
                Dim rowsClipboard As String() = str.Trim(ControlChars.Cr, ControlChars.Lf).Split(vbCr)
                ' Example: RowCount 5 including the new-row line, current row 3 and two clipboard
                ' rows give 5 >= 5. The loop then runs from 0 to 0 and adds one item through the
                ' data source, after pending edits are cancelled.
                If countRow + rowsClipboard.Count >= Me.RowCount And Me.AllowUserToAddRows Then
                    CancelEdit() '' CANCELA OPERAÇÕES DO USUÁRIO
                    For i As Integer = 0 To (countRow + rowsClipboard.Count) - Me.RowCount
                        Me.DataSource.AddNew()
                    Next
                End If '' GARANTE QUE EXISTIRÃO LINHAS NOVAS (PARA EVITAR O ERRO DE 'CELLTOVALIDATE' QUE OCORRE ASSIM)

                For CR As Integer = 0 To rowsClipboard.Count - 1  '' PARA CADA ITEM DO ARRAY.
                    Dim cellsClipboard As String() = rowsClipboard(CR).Trim(ControlChars.Cr, ControlChars.Lf).Split(vbTab) '' CRIA UM ARRAY COM AS CELLS(items) COM BASE NO SEPARADOR ($TAB), ONDE CADA LINHA É UMA LINHA DO DGV3

                    ' Clipboard rows beyond the last grid row are dropped.
                    If countRow + CR > Me.RowCount - 1 Then Exit For

                    For CC As Integer = 0 To cellsClipboard.Count - 1 '' PARA CADA ITEM DO ARRAY.
                        ' Clipboard columns beyond the last visible column are dropped. Each value
                        ' is trimmed of surrounding whitespace before it is set.
                        If countColumn + CC > colsSorted.Count - 1 Then Exit For
                        SetValue(Me.Item(colsSorted(countColumn + CC).Index, countRow + CR), cellsClipboard(CC).Trim)
                    Next
                Next

                Return True

            End If

        Catch : End Try
        Return False
    End Function

    Public Function GetColumnsVisibleSortedByDisplayIndex() As List(Of DataGridViewColumn)
        Dim col As New List(Of DataGridViewColumn)
        For Each c As DataGridViewColumn In Me.Columns
            If c.Visible Then col.Add(c)
        Next
        ' DisplayIndex values are unique within a grid, so the sort gives one left-to-right order.
        col.Sort(Function(da, db) da.DisplayIndex.CompareTo(db.DisplayIndex)) '' ORDENA COM BASE NO DISPLAY_INDEX
        Return col
    End Function

    ''' <summary>
    ''' Only CyretiaCol columns get the helper. Columns added afterwards do not.
    ''' </summary>
    Public Sub SetHelper(helper As CyreTiaHelper)
        For Each item As DataGridViewColumn In Me.Columns
            Dim col = TryCast(item, CyretiaCol)
            If col IsNot Nothing Then
                col.Helper = helper
            End If
        Next
    End Sub

#Region "FIX TEXTBOX MOVING INSIDE CELL"

    Private Sub DataGridView2_MouseLeave(sender As Object, _
        e As EventArgs) Handles MyBase.MouseLeave

        ' Acts only while a cell is in edit mode. Enabled is switched off and straight back on, so
        ' the grid ends up enabled.
        If Not Me.IsCurrentCellInEditMode Then Return

        Me.Enabled = False
        Me.Enabled = True
    End Sub

#End Region

End Class
