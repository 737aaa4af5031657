' Extends the Windows Forms DataGridView text box cell so that one cell, the owner, can span a
' block of columns and rows, with columns counted by display order. Each cell stores its own
' spans, and Pai scans up and to the left of a cell to find the owner whose block covers it, or
' else returns the cell itself. Value, Tag, ReadOnly, painting, border widths, preferred size and
' the editing panel all go through Pai, so a covered cell acts on its owner. Most methods use a
' column list sorted by DisplayIndex, built by getColsByDisplayIndex once per operation and passed
' along, so an index into it is a display position. The casts in GetCels, Pai and Paint expect
' every cell of a block to be of this type.
Imports System.Windows.Forms
Imports System.Drawing

Public Class DataGridViewTextBoxMergeCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Number of display-order columns this cell covers as an owner, and 1 when there is no merge.
    ''' SetSpan resets covered cells to 1.
    ''' </summary>
    Protected m_ColumnSpan As Integer = 1
    ''' <summary>
    ''' Number of rows covered, starting at RowIndex. Covered cells are kept at 1.
    ''' </summary>
    Protected m_RowSpan As Integer = 1

    ''' <summary>
    ''' Acts only when the cell is in a grid and no other owner covers it. A negative span becomes
    ''' 1, while zero is kept as it is.
    ''' </summary>
    Public Sub SetSpan(columnSpan As Integer, rowSpan As Integer)
        ' The sorted list is built only when there is a grid, because getColsByDisplayIndex reads
        ' DataGridView.Columns.
        Dim colsByDisplayIndex as List(Of DataGridViewColumn) = If(Me.DataGridView Is Nothing, Nothing, getColsByDisplayIndex())
        If Me.DataGridView IsNot Nothing AndAlso Pai(colsByDisplayIndex) Is Me Then
            If columnSpan < 0 Then columnSpan = 1
            ' Clamps the span so the block ends at the last column. For example, DisplayIndex 3 in
            ' a 5-column grid asking for 4 columns gets 5 - 3 = 2. Rows are clamped the same way
            ' below.
            If columnSpan + Me.DisplayIndex > Me.DataGridView.ColumnCount Then columnSpan = Me.DataGridView.ColumnCount - DisplayIndex
            m_ColumnSpan = columnSpan

            If rowSpan < 0 Then rowSpan = 1
            If rowSpan + Me.RowIndex > Me.DataGridView.RowCount Then rowSpan = Me.DataGridView.RowCount - Me.RowIndex
            m_RowSpan = rowSpan

            ' Starts from the owner's own stored value. If that value is Nothing, the first
            ' non-Nothing value found among the covered cells is taken, so merging keeps the
            ' block's only value.
            Dim v = NativeGetValue(Me.RowIndex)
            ' GetCels walks the block with the new spans, column by column and then row by row. It
            ' resets every covered cell to 1x1, so no owner stays nested inside the block.
            For Each c As DataGridViewTextBoxMergeCell In GetCels(colsByDisplayIndex)
                If c IsNot Me Then
                    c.m_ColumnSpan = 1
                    c.m_RowSpan = 1
                    ' NativeGetValue reads the cell's own stored value. GetValue would instead
                    ' redirect to the owner.
                    If v Is Nothing Then v = c.NativeGetValue(c.RowIndex)
                End If
            Next
             
            If NativeGetValue(Me.RowIndex) Is Nothing And (Not v Is Nothing) Then SetValue(RowIndex, v)
            ' The whole grid is repainted because the bounds change for every cell the block now
            ' covers or has released.
            Me.DataGridView.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Reading the span clips it to the columns that still exist and stores the clipped value. It
    ''' needs the cell to be in a grid.
    ''' </summary>
    Public Property ColumnSpan() As Integer
        Get
            If Me.DisplayIndex + m_ColumnSpan > Me.DataGridView.ColumnCount Then
                m_ColumnSpan = Me.DataGridView.ColumnCount - Me.DisplayIndex
            End If
            Return m_ColumnSpan
        End Get
        Set(value As Integer)
            ' Setting the span goes through SetSpan, so it is ignored on a covered cell and
            ' clamped the same way.
            Me.SetSpan(value, Me.RowSpan)
        End Set
    End Property
    ''' <summary>
    ''' Clips to the rows that still exist, in the same way as ColumnSpan.
    ''' </summary>
    Public Property RowSpan() As Integer
        Get
            If Me.RowIndex + m_RowSpan > Me.DataGridView.RowCount Then
                m_RowSpan = Me.DataGridView.RowCount - Me.RowIndex
            End If
            Return m_RowSpan
        End Get
        Set(value As Integer)
            Me.SetSpan(Me.ColumnSpan, value)
        End Set
    End Property

    ''' <summary>
    ''' Scans rows from this one up to 0, and within each row scans display positions from this one
    ''' left to 0. The first other cell whose block contains this cell wins. For example, with an
    ''' owner at display 1, row 0 spanning 2x2, the cell at display 2, row 1 checks (1,1), (0,1) and
    ''' (2,0), then stops at (1,0). Any exception, such as a cell of another type in the path or no
    ''' grid, ends the scan, and the cell returns itself.
    ''' </summary>
    Public Function Pai(Optional colsInOrder as List(Of DataGridViewColumn)=Nothing) As DataGridViewTextBoxMergeCell
        Try
            ' Callers that already hold the sorted list pass it in so it is not rebuilt.
            ' colsInOrder(j) maps display position j to its column.
            If colsInOrder Is Nothing Then colsInOrder = getColsByDisplayIndex()
			For I = Me.RowIndex To 0 Step -1
	            For J = Me.DisplayIndex To 0 Step -1
	                Dim c As DataGridViewTextBoxMergeCell=Me.DataGridView(colsInOrder(j).Index, i)
	                If c IsNot Me AndAlso _
	                        (Me.DisplayIndex >= c.DisplayIndex And Me.DisplayIndex < c.DisplayIndex + c.ColumnSpan And _
	                        Me.RowIndex >= c.RowIndex And Me.RowIndex < c.RowIndex + c.RowSpan) Then
	                    Return C
	                End If
	            Next
	        Next
        Catch
        End Try
        Return Me
    End Function
    ''' <summary>
    ''' Setting the flag applies it to this cell, then to every cell of the covering block starting
    ''' from its owner, so the merged area shares one read-only state. Reading returns this cell's
    ''' own flag.
    ''' </summary>
    Public Overrides Property [ReadOnly] As Boolean 
        Get
            Return MyBase.ReadOnly
        End Get        
        Set
            ' SetReadOnly writes the base flag directly, so spreading to the block happens once
            ' per outer set and does not recurse through this setter.
            Me.SetReadOnly(Value)
            If Me.DataGridView IsNot Nothing Then
                Dim colsByDisplayIndex As List(Of DataGridViewColumn) = getColsByDisplayIndex()
                For Each c As DataGridViewTextBoxMergeCell in Pai(colsByDisplayIndex).GetCels(colsByDisplayIndex)
                    c.SetReadOnly(value)
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the owning column's display position. Setting it moves the whole column.
    ''' </summary>
    Public Property DisplayIndex As Integer
        Get
            Return Me.OwningColumn.DisplayIndex
        End Get
        Set
            Me.OwningColumn.DisplayIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Both of these return False. Paint and AdjustCellBorderStyle2 pass them, so the one-pixel
    ''' single-border widening in GetSpannedCellBoundsFromChildCellBounds never applies on those
    ''' paths.
    ''' </summary>
    Private  Function SingleHorizontalBorderAdded() As Boolean
        Return False
    End Function
    Private Function SingleVerticalBorderAdded() As Boolean
		Return False
	End Function
    Protected Sub SetReadOnly(v as Boolean)
        MyBase.ReadOnly=v
    End Sub

    ''' <summary>
    ''' An unmerged cell paints normally. Any cell of a block instead paints the owner's content
    ''' over the whole block rectangle, clipped to the part on screen, using the owner's row, value,
    ''' error text, state and style.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, _
       ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, _
       ByVal rIndex As Integer, ByVal cellState As DataGridViewElementStates, _
       ByVal value As Object, ByVal formattedValue As Object, _
       ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, _
       ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
       ByVal paintParts As DataGridViewPaintParts)

        ' Paint a cell based on the cellStyle.
        Dim colsByDisplayIndex as List(Of DataGridViewColumn) = getColsByDisplayIndex()
        Dim ownerCell As DataGridViewTextBoxMergeCell = Pai(colsByDisplayIndex)
		' The base path needs both conditions: the cell is not covered, and it spans nothing.
		If ownerCell Is Me AndAlso Me.ColumnSpan = 1 AndAlso Me.RowSpan = 1 Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rIndex, _
                cellState, value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, paintParts)
            Return
        End If

        ' A covered cell swaps in the owner's data, so whichever member repaints draws the same
        ' content for the block.
        If ownerCell IsNot Me Then
            rIndex = ownerCell.RowIndex
            value = ownerCell.GetValue(rIndex)
            errorText = ownerCell.GetErrorText(rIndex)
            cellState = ownerCell.State
            cellStyle = ownerCell.GetInheritedStyle(Nothing, rIndex, True)
            formattedValue = ownerCell.GetFormattedValue(value, rIndex, cellStyle, _
                Nothing, Nothing, DataGridViewDataErrorContexts.Display)
        End If

        ' Expand the current bounds to include the bounds 
        ' of the spanned cells.
        Dim firstDisplayIndex As Integer = ownerCell.DisplayIndex
        Dim columnSpan As Integer = ownerCell.ColumnSpan
        Dim rowSpan As Integer = ownerCell.RowSpan
        ' The grid selects cells one by one, so a selection anywhere in the block highlights it as
        ' a whole.
        If CellsRegionContainsSelectedCell( _
                firstDisplayIndex, rIndex, columnSpan, rowSpan, colsByDisplayIndex) Then
            cellState = cellState Or DataGridViewElementStates.Selected
        End If

        ' cellBounds becomes the full block rectangle. clipBounds then removes the parts scrolled
        ' off to the left or top.
        cellBounds = Me.GetSpannedCellBoundsFromChildCellBounds( _
            cellBounds, Me.SingleVerticalBorderAdded, Me.SingleHorizontalBorderAdded, colsByDisplayIndex)
        clipBounds = Me.GetSpannedCellClipBounds(ownerCell, cellBounds, Me.SingleVerticalBorderAdded, Me.SingleHorizontalBorderAdded, colsByDisplayIndex)

        ' Content is drawn first on the passed Graphics, then again without borders on a Graphics
        ' created for the whole grid and clipped to clipBounds.
        Using dgvGraphics As Graphics = Me.DataGridView.CreateGraphics()
            ownerCell.NativePaint(graphics, clipBounds, cellBounds, rIndex, _
                cellState, value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, paintParts)
            dgvGraphics.SetClip(clipBounds)
            ' The border style is worked out for the owner's position, using whether its block
            ' holds the first displayed column or row, not for this cell's position.
            advancedBorderStyle = AdjustCellBorderStyle2(ownerCell)
            ownerCell.NativePaint(dgvGraphics, clipBounds, cellBounds, rIndex, _
                cellState, value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, paintParts And Not DataGridViewPaintParts.Border)

            ' Paint only the left and top border of the cell and part
            ' of the right and bottom borders that may encompass
            ' this portion.
            If (paintParts And DataGridViewPaintParts.Border) <> 0 Then
                ' The owner draws only the block's left and top edges. The bottom-right cell draws
                ' only the right and bottom edges. Both use the full block rectangle, so no inner
                ' grid lines appear inside the merge.
                ownerCell.PaintBorder(dgvGraphics, clipBounds, cellBounds, _
                    cellStyle, New DataGridViewAdvancedBorderStyle() With _
                        {
                            .Left = advancedBorderStyle.Left,
                            .Top = advancedBorderStyle.Top,
                            .Right = DataGridViewAdvancedCellBorderStyle.None,
                            .Bottom = DataGridViewAdvancedCellBorderStyle.None
                        })
                ' The bottom-right cell is at display firstDisplayIndex + columnSpan - 1 and row
                ' rIndex + rowSpan - 1. For example, an owner at display 2, row 4 spanning 3x2
                ' gives display 4, row 5.
                CType(Me.DataGridView(colsByDisplayIndex(firstDisplayIndex + columnSpan - 1).Index, rIndex + rowSpan - 1), DataGridViewTextBoxMergeCell).PaintBorder(dgvGraphics, clipBounds, _
                    cellBounds, cellStyle, New DataGridViewAdvancedBorderStyle() With _
                        {
                            .Left = DataGridViewAdvancedCellBorderStyle.None,
                            .Top = DataGridViewAdvancedCellBorderStyle.None,
                            .Right = advancedBorderStyle.Right,
                            .Bottom = advancedBorderStyle.Bottom
                        })
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Asks the given cell for its style under the grid's AdvancedCellBorderStyle. It counts as
    ''' first displayed column or row when the first displayed scrolling column or row falls inside
    ''' its block.
    ''' </summary>
    Private Function AdjustCellBorderStyle2(cell as DataGridViewTextBoxMergeCell) As DataGridViewAdvancedBorderStyle
        Return cell.AdjustCellBorderStyle(Me.DataGridView.AdvancedCellBorderStyle, _
            New DataGridViewAdvancedBorderStyle(), _
            Me.SingleVerticalBorderAdded, _
            Me.SingleHorizontalBorderAdded, _
            Me.InFirstDisplayedColumn(cell), _
            Me.InFirstDisplayedRow(cell))
    End Function

    ''' <summary>
    ''' Runs the base painting on the owner instance. Calling the overridden Paint there would go
    ''' back into the merge logic.
    ''' </summary>
    Protected Sub NativePaint(ByVal graphics As Graphics, _
       ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, _
       ByVal rIndex As Integer, ByVal cellState As DataGridViewElementStates, _
       ByVal value As Object, ByVal formattedValue As Object, _
       ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, _
       ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
       ByVal paintParts As DataGridViewPaintParts)

        MyBase.Paint(graphics, clipBounds, cellBounds, rIndex, _
                cellState, value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, paintParts)
    End Sub

    ''' <summary>
    ''' When a covered cell is edited, the editing control takes the owner's style and its parent
    ''' panel takes the owner's back color. For any block, the panel is placed over the block
    ''' rectangle and clip, with first-displayed flags taken from the owner's block.
    ''' </summary>
    Public Overrides Function PositionEditingPanel(ByVal cellBounds As Rectangle, ByVal cellClip As Rectangle, ByVal cellStyle As DataGridViewCellStyle, ByVal singleVerticalBorderAdded As Boolean, ByVal singleHorizontalBorderAdded As Boolean, ByVal isFirstDisplayedColumn As Boolean, ByVal isFirstDisplayedRow As Boolean) As Rectangle
        Dim colsByDisplayIndex As List(Of DataGridViewColumn) = getColsByDisplayIndex()
        Dim ownerCell As DataGridViewTextBoxMergeCell = Me.Pai(colsByDisplayIndex)
		If ownerCell IsNot Me Then
			cellStyle = ownerCell.GetInheritedStyle(Nothing, ownerCell.RowIndex, True)
            Dim dgvEditingControl As IDataGridViewEditingControl = TryCast(Me.DataGridView.EditingControl, IDataGridViewEditingControl)
	        If (dgvEditingControl IsNot Nothing) Then
	            dgvEditingControl.ApplyCellStyleToEditingControl(cellStyle)
	            Dim dgvPanel As Object = Me.DataGridView.EditingControl.Parent
                If dgvPanel IsNot Nothing Then dgvPanel.BackColor = cellStyle.BackColor
	        End If
		End If
        If ownerCell.ColumnSpan <> 1 Or ownerCell.RowSpan <> 1 Then
            cellBounds = Me.GetSpannedCellBoundsFromChildCellBounds(cellBounds, singleVerticalBorderAdded, singleHorizontalBorderAdded, colsByDisplayIndex)
            cellClip = Me.GetSpannedCellClipBounds(ownerCell, cellBounds, singleVerticalBorderAdded, singleHorizontalBorderAdded, colsByDisplayIndex)
            isFirstDisplayedColumn = InFirstDisplayedColumn(ownerCell)
            isFirstDisplayedRow = InFirstDisplayedRow(ownerCell)
        End If
        Return MyBase.PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow)
    End Function

    ''' <summary>
    ''' Reads the value stored at this cell, bypassing the redirect in GetValue.
    ''' </summary>
    Protected Function NativeGetValue(r as Integer) As Object
        Return MyBase.GetValue(r)
    End Function
    ''' <summary>
    ''' A covered cell returns the owner's value read at the owner's own row, so the block shows one
    ''' value whichever row is asked for.
    ''' </summary>
    Protected Overrides Function GetValue(rIndex As Integer) As Object
        Dim ownerCell As DataGridViewTextBoxMergeCell = Pai()
        If ownerCell IsNot Me Then  Return ownerCell.GetValue(ownerCell.RowIndex)
        Return MyBase.GetValue(rIndex)
    End Function

    ''' <summary>
    ''' Declared without Overrides, this hides the base Tag. The owner redirect applies only when
    ''' the cell is reached through this type.
    ''' </summary>
    Public Property Tag() As Object 
        Get
            Dim ownerCell as DataGridViewTextBoxMergeCell=Pai()
            If ownerCell is Me Then return MyBase.Tag
            Return ownerCell.Tag
        End Get
        Set(ByVal value as Object)
            Dim ownerCell as DataGridViewTextBoxMergeCell=Pai()
            If ownerCell is Me Then
                MyBase.Tag=value
            Else
                ownerCell.Tag=value
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' When this cell is covered, the value is written to the owner at the owner's row, so editing
    ''' any cell of a block changes the one shared value. If anything throws, the value is written
    ''' to this cell itself.
    ''' </summary>
    Protected Overrides Function SetValue(rIndex As Integer, value As Object) As Boolean
	    Try
	        Dim ownerCell as DataGridViewTextBoxMergeCell=Pai()
            If ownerCell Is Me Then
                Return MyBase.SetValue(rIndex,value)
            Else
                Return ownerCell.SetValue(ownerCell.RowIndex,value)
            End If
        Catch
            Return MyBase.SetValue(rIndex,value)
	    End Try
	End Function

    ''' <summary>
    ''' Once the cell leaves a grid its spans return to 1, since they referred to positions in that
    ''' grid.
    ''' </summary>
    Protected Overrides Sub OnDataGridViewChanged()
        MyBase.OnDataGridViewChanged()
        If Me.DataGridView Is Nothing Then
            m_ColumnSpan = 1
            m_RowSpan = 1
        End If
    End Sub

    ''' <summary>
    ''' For a block, keeps this cell's left and top widths (X and Y) but takes the right and bottom
    ''' widths (Width and Height) from the block's bottom-right cell, which draws those edges in
    ''' Paint. Any exception falls back to this cell's own widths.
    ''' </summary>
    Protected Overrides Function BorderWidths(ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle) As Rectangle
        Dim cellBounds As Rectangle = MyBase.BorderWidths(advancedBorderStyle)
        Try
        Dim colsByDisplayIndex As List(Of DataGridViewColumn) = getColsByDisplayIndex()
        If Pai(colsByDisplayIndex) Is Me AndAlso Me.ColumnSpan = 1 AndAlso Me.RowSpan = 1 Then
            Return cellBounds
        End If
		Dim lastSpannedCell As DataGridViewTextBoxMergeCell = _
                CType(Me.DataGridView( _
                    colsByDisplayIndex(Me.DisplayIndex + Me.ColumnSpan - 1).Index, Me.RowIndex + Me.RowSpan - 1),  DataGridViewTextBoxMergeCell)
            Dim r As Rectangle = If(Not lastSpannedCell is Nothing ,lastSpannedCell.NativeBorderWidths(advancedBorderStyle),cellBounds)
		Return New Rectangle(cellBounds.X, _
               cellBounds.Y, r.Width, r.Height)
		Catch
			Return cellBounds
		End Try

    End Function

    ''' <summary>
    ''' Base widths without the override, used on the bottom-right cell so its own span logic is
    ''' skipped.
    ''' </summary>
    Protected Function NativeBorderWidths(ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle) As Rectangle
        Return MyBase.BorderWidths(advancedBorderStyle)
    End Function

    ''' <summary>
    ''' Covered cells return 0x0 so they do not drive autosizing. The owner subtracts the other
    ''' spanned columns' widths and rows' heights from its base size. For example, a preferred width
    ''' of 200 over a span whose second column is 50 wide gives 150. The result can be negative. i
    ''' records the last step reached; it is shown with the error text, and 0x0 is returned.
    ''' </summary>
    Protected Overrides Function GetPreferredSize(ByVal graphics As Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rIndex As Integer, ByVal constraintSize As Size) As Size
        Dim i As Integer=1
		Try
			Dim colsByDisplayIndex as List(Of DataGridViewColumn) = getColsByDisplayIndex()
			i=2
		   	If Pai(colsByDisplayIndex) IsNot Me Then
               Return New Size(0, 0)
			End If
			i=3
			Dim preferredSize As Size = MyBase.GetPreferredSize(graphics, cellStyle, rIndex, constraintSize)
			i=4
			Dim preferredWidth As Integer = preferredSize.Width
			Dim preferredHeight As Integer = preferredSize.Height
			i=5
			' Hidden columns and rows are subtracted here too, while the bounds calculation counts
			' only visible ones.
			For columnIndex As Integer = Me.DisplayIndex + 1 To Me.DisplayIndex + Me.ColumnSpan - 1
	            preferredWidth -= colsByDisplayIndex(columnIndex).Width
	        Next
	        i=6
	        For rowIndex As Integer = Me.RowIndex + 1 To Me.RowIndex + Me.RowSpan - 1
	            preferredHeight -= Me.DataGridView.Rows(rowIndex).Height
	        Next
			i=7
			Return New Size(preferredWidth, preferredHeight)
		Catch
			MsgBox(Err.Description & vbNewLine & i)
		End Try
		Return New Size(0,0)
    End Function

    ''' <summary>
    ''' cIndex is a display position, and colsInOrder maps it to a column. Returns True at the first
    ''' selected cell of the block.
    ''' </summary>
    Private Function CellsRegionContainsSelectedCell( _
        cIndex As  Integer, ByVal rIndex As Integer, _
        ByVal columnSpan As Integer, ByVal rowSpan As Integer,
        ByVal colsInOrder as List(Of DataGridViewColumn)) As Boolean
        For c = cIndex To cIndex + columnSpan - 1
            For r = rIndex To rIndex + rowSpan - 1
                If ME.DataGridView(
                        colsInOrder(c).Index,r).Selected Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Starts from the block rectangle and trims what is scrolled away horizontally, then the rows
    ''' scrolled above the top. Finally it intersects the result with the grid's client area when
    ''' the grid has a border.
    ''' </summary>
    Private Function GetSpannedCellClipBounds(ByVal ownerCell As DataGridViewTextBoxMergeCell, ByVal cellBounds As Rectangle, ByVal singleVerticalBorderAdded As Boolean, ByVal singleHorizontalBorderAdded As Boolean, ByVal colsInOrder as List(Of DataGridViewColumn)) As Drawing.Rectangle
        Dim clipBounds As Rectangle = cellBounds
        For columnIndex As Integer = ownerCell.DisplayIndex To ownerCell.DisplayIndex + ownerCell.ColumnSpan - 1
            Dim dataGridViewColumn As  DataGridViewColumn = colsInOrder(columnIndex)
            If (Not dataGridViewColumn.Visible) Then
                Continue For
            End If
            ' Frozen columns do not scroll, and columns past the first displayed one are fully
            ' shown, so trimming stops.
            If dataGridViewColumn.Frozen OrElse columnIndex > Me.FirstDisplayedScrollingColumnDisplayIndex Then
                Exit For
            End If
            ' Only the hidden part of the partly scrolled first column is removed. In
            ' right-to-left, X stays where it is and only the width shrinks.
            If columnIndex = Me.FirstDisplayedScrollingColumnDisplayIndex Then
                clipBounds.Width -= Me.DataGridView.FirstDisplayedScrollingColumnHiddenWidth
                If (Me.DataGridView.RightToLeft = RightToLeft.Yes) Then Exit for
                clipBounds.X += Me.DataGridView.FirstDisplayedScrollingColumnHiddenWidth
                Exit For
            End If
            ' A spanned column wholly scrolled off loses its full width, and in left-to-right the
            ' left edge moves past it.
            clipBounds.Width -= dataGridViewColumn.Width
            If (Me.DataGridView.RightToLeft <> RightToLeft.Yes) Then clipBounds.X += dataGridViewColumn.Width
        Next
        For rowIndex As Integer = ownerCell.RowIndex To ownerCell.RowIndex + ownerCell.RowSpan - 1
            Dim dataGridViewRow As DataGridViewRow = Me.DataGridView.Rows(rowIndex)
            If (Not dataGridViewRow.Visible) Then
                Continue For
            End If
            ' Rows scroll whole, so trimming stops at the first displayed scrolling row or at a
            ' frozen row.
            If dataGridViewRow.Frozen OrElse rowIndex >= Me.DataGridView.FirstDisplayedScrollingRowIndex Then
                Exit For
            End If
            clipBounds.Y += dataGridViewRow.Height
            clipBounds.Height -= dataGridViewRow.Height
        Next
        ' The client area loses one pixel of width and height. In right-to-left it is also shifted
        ' one pixel right and down.
        If (Me.DataGridView.BorderStyle <> BorderStyle.None) Then
            Dim dgvInnerBounds As Rectangle = Me.DataGridView.ClientRectangle
            dgvInnerBounds.Width -= 1
            dgvInnerBounds.Height -= 1
            If (Me.DataGridView.RightToLeft = RightToLeft.Yes) Then
                dgvInnerBounds.X += 1
                dgvInnerBounds.Y += 1
            End If
            clipBounds.Intersect(dgvInnerBounds)
        End If
        Return clipBounds
    End Function

    ''' <summary>
    ''' Turns this cell's rectangle into the block's. The left edge is the first visible spanned
    ''' column's screen X if that column is frozen; otherwise it is this cell's X minus the visible
    ''' spanned widths before it. For example, a cell at X 300 behind visible columns of 100 and 80
    ''' gives X 120. Rows are handled the same way. Width and height sum only the visible columns
    ''' and rows.
    ''' </summary>
    Private Function GetSpannedCellBoundsFromChildCellBounds(ByVal childCellBounds As Rectangle, ByVal singleVerticalBorderAdded As Boolean, ByVal singleHorizontalBorderAdded As Boolean, ByVal colsInOrder as List(Of DataGridViewColumn)) As Rectangle
        Dim ownerCell As DataGridViewTextBoxMergeCell = Me.Pai(colsInOrder)
        Dim bounds As Rectangle = childCellBounds
        Dim firstColumnIndex  As Integer = Me.GetFirstVisibleColumnIndex(ownerCell.DisplayIndex, ownerCell.ColumnSpan, colsInOrder)
        If (colsInOrder(firstColumnIndex).Frozen) Then
            bounds.X = Me.DataGridView.GetColumnDisplayRectangle(colsInOrder(firstColumnIndex).Index, False).X
        Else
            Dim leftoverSpanWidth As Integer = 0
            For columnIndex As Integer = firstColumnIndex To Me.DisplayIndex - 1
                Dim leftoverSpanDataGridViewColumn As DataGridViewColumn = colsInOrder(columnIndex)
                If (leftoverSpanDataGridViewColumn.Visible) Then
                    leftoverSpanWidth += leftoverSpanDataGridViewColumn.Width
                End If
            Next
            ' In right-to-left, earlier columns lie to the right, so X moves right instead of
            ' left.
            bounds.X = If(Me.DataGridView.RightToLeft = RightToLeft.Yes, _
                bounds.X + leftoverSpanWidth, _
                bounds.X - leftoverSpanWidth)
        End If
        Dim firstRowIndex As Integer = Me.GetFirstVisibleRowIndex(ownerCell.RowIndex, ownerCell.RowSpan)
        If (Me.DataGridView.Rows(firstRowIndex).Frozen) Then
            bounds.Y = Me.DataGridView.GetRowDisplayRectangle(firstRowIndex, False).Y
        Else
            Dim leftoverSpanHeight As Integer = 0
            For r As Integer = firstRowIndex To Me.RowIndex - 1
                Dim rowElement As DataGridViewRow = Me.DataGridView.Rows(r)
                If rowElement.Visible Then
                     leftoverSpanHeight += rowElement.Height
                End If
            Next
            bounds.Y -= leftoverSpanHeight
        End If
        Dim spanWidth As Integer = 0
        Dim spanColumnIndex As Integer = ownerCell.DisplayIndex
        While spanColumnIndex < ownerCell.DisplayIndex + ownerCell.ColumnSpan And spanColumnIndex < colsInOrder.Count
            Dim dataGridViewColumn As DataGridViewColumn = colsInOrder(spanColumnIndex)
            If dataGridViewColumn.Visible Then
                spanWidth += dataGridViewColumn.Width
            End If
            spanColumnIndex += 1
        End While
        ' In right-to-left, the block keeps the right edge computed from this cell's width and
        ' extends leftward.
        If (Me.DataGridView.RightToLeft = RightToLeft.Yes) Then
            bounds.X = bounds.Right - spanWidth
        End If
        bounds.Width = spanWidth
        Dim spanHeight As Integer = 0
        For rowIndex As Integer = ownerCell.RowIndex To ownerCell.RowIndex + ownerCell.RowSpan - 1
            Dim dataGridViewRow As DataGridViewRow = Me.DataGridView.Rows(rowIndex)
            If dataGridViewRow.Visible Then
                spanHeight += dataGridViewRow.Height
            End If
        Next
        bounds.Height = spanHeight
        ' When a single border line is added and the block includes the first displayed column,
        ' the rectangle gains a pixel. In left-to-right, X moves back unless this cell is at that
        ' column; in right-to-left, X moves back only for that cell.
        If (singleVerticalBorderAdded AndAlso Me.InFirstDisplayedColumn(ownerCell)) Then
            bounds.Width += 1
            If (Me.DataGridView.RightToLeft <> RightToLeft.Yes) Then
                If Me.DisplayIndex <> Me.FirstDisplayedScrollingColumnDisplayIndex Then bounds.X -= 1
            ElseIf (Me.DisplayIndex = Me.FirstDisplayedScrollingColumnDisplayIndex) Then
                bounds.X -= 1
            End If

        End If
        ' Applies the same one-pixel growth for rows, moving Y up unless this cell is on the first
        ' displayed row.
        If (singleHorizontalBorderAdded AndAlso Me.InFirstDisplayedRow(ownerCell)) Then
            bounds.Height += 1
            If Me.RowIndex <> Me.DataGridView.FirstDisplayedScrollingRowIndex Then bounds.Y -= 1
        End If
        Return bounds
    End Function

    ''' <summary>
    ''' True when the first displayed scrolling column's display position lies inside the cell's
    ''' span. For example, a span starting at display 2 with span 3 covers positions 2 to 4.
    ''' </summary>
    Private Function InFirstDisplayedColumn(cell As DataGridViewTextBoxMergeCell) As Boolean
        Return Me.FirstDisplayedScrollingColumnDisplayIndex >= cell.DisplayIndex AndAlso _
            Me.FirstDisplayedScrollingColumnDisplayIndex < cell.DisplayIndex + cell.ColumnSpan
    End Function

    Private Function InFirstDisplayedRow(cell As DataGridViewTextBoxMergeCell) As Boolean
        Return Me.DataGridView.FirstDisplayedScrollingRowIndex >= cell.RowIndex AndAlso _
            Me.DataGridView.FirstDisplayedScrollingRowIndex < cell.RowIndex + cell.RowSpan
    End Function

    ''' <summary>
    ''' Returns the first visible display position in the span, or -1 when every spanned column is
    ''' hidden.
    ''' </summary>
    Private Function GetFirstVisibleColumnIndex(ByVal startIndex As Integer, ByVal span AS Integer,  ByVal colsInOrder  as List(Of DataGridViewColumn)) As Integer
        For columnIndex As Integer = startIndex To startIndex + span - 1
            If (colsInOrder(columnIndex).Visible) Then
                Return columnIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Converts the grid's first displayed scrolling column index to a display position, keeping -1
    ''' when the grid reports none.
    ''' </summary>
    Private Function FirstDisplayedScrollingColumnDisplayIndex() as Integer
        IF Me.DataGridView.FirstDisplayedScrollingColumnIndex = -1 Then
            Return -1
        Else
            Return Me.DataGridView.Columns(Me.DataGridView.FirstDisplayedScrollingColumnIndex).DisplayIndex
        End If
    End Function

    ''' <summary>
    ''' Returns the first visible row in the span, or -1 when all of them are hidden.
    ''' </summary>
    Private Function GetFirstVisibleRowIndex(ByVal startIndex As Integer, ByVal span AS Integer) As Integer
        For rowIndex  As Integer = startIndex To startIndex + span - 1
            If (Me.DataGridView.Rows(rowIndex).Visible) Then
                return rowIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' List position equals display position after sorting. The list is rebuilt on each call, so
    ''' callers pass one list through a whole operation.
    ''' </summary>
    Private Function getColsByDisplayIndex() As List(Of DataGridViewColumn)
        Dim colsInOrder As New List(Of DataGridViewColumn)
        For Each x As Object In Me.DataGridView.Columns
            colsInOrder.Add(x)
        Next
		colsInOrder.Sort(Function(A, B) A.DisplayIndex.CompareTo(B.DisplayIndex))
		Return colsInOrder
	end Function

	''' <summary>
	''' Lists this cell's block column by column, then row by row, with this cell included.
	''' </summary>
	Private Function GetCels( colsInOrder as List(Of DataGridViewColumn)) As  List(Of DataGridViewTextBoxMergeCell)
        Dim cels as List(Of DataGridViewTextBoxMergeCell)=new List(Of DataGridViewTextBoxMergeCell)   
        For c As Integer = Me.DisplayIndex To Me.DisplayIndex + Me.ColumnSpan - 1
            For r As Integer = Me.RowIndex To Me.RowIndex + Me.RowSpan - 1
                cels.Add(DirectCast((Me.DataGridView(colsInOrder(c).Index, r)), DataGridViewTextBoxMergeCell))
            Next
        Next
        Return cels
	End Function
End Class
