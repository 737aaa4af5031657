' Represents one node of a tree drawn in the tree column of a TreeGridView, each node taking its
' own grid row. Children live in the node's Nodes collection, whose Add places their rows right
' after the parent's last descendant, so every subtree is a contiguous block of rows, and
' expanding or collapsing only toggles row visibility. Paint indents the text by depth and draws
' connector lines, the expander glyph, an optional image and an optional checkbox; the mouse
' handlers hit-test the same offsets. Up, Down and Swap reorder sibling subtrees by numbering rows
' in a temporary column and sorting on it.
Imports System.Drawing.Drawing2D

Public Class TreeCell2
    Inherits DataGridViewTextBoxCell
    Private _ImageKey As String = ""
    Private _SelectedImageKey As String = ""
    Private _Expanded As Boolean
    Private _Checked As Boolean = False
    Public CheckBoxes As Boolean = False
    Public Property Checked As Boolean
        Get
            Return _Checked
        End Get
        Set(value As Boolean)
            ' Setting Checked, even to the same value, calls doEvents with BeforeCheck before the
            ' change and AfterCheck after the repaint.
            TreeGridView.doEvents(Me, Evt.BeforeCheck)
            _Checked = value
            RePaint()
            TreeGridView.doEvents(Me, Evt.AfterCheck)
        End Set
    End Property
    Private _Image As Bitmap
    Public Property Image As Bitmap
        Get
            ' An image set directly wins; otherwise the grid's ImageList is indexed by
            ' SelectedImageKey while selected and ImageKey otherwise, and any exception, such as a
            ' grid without an ImageList, yields Nothing.
            If _Image IsNot Nothing Then
                Return _Image
            Else
                Try
                    Return TreeGridView.ImageList.Images(If(Selected, SelectedImageKey, ImageKey))
                Catch
                    Return Nothing
                End Try
            End If
        End Get
        Set(value As Bitmap)
            _Image = value
        End Set
    End Property
    Public ReadOnly Property TreeGridView As TreeGridView
        Get
            ' Nothing until the cell is placed in a TreeGridView; the constructor calls Collapse
            ' before that, so Collapse checks for Nothing.
            Return CType(DataGridView, TreeGridView)
        End Get
    End Property

    Public ReadOnly Nodes As TreeGridNodeCollection
    Public ReadOnly Parent As TreeCell2
    Public ReadOnly Key As String


    Public Sub New(treegrid As TreeGridView, _Parent As TreeCell2, valor As String, _key As String)
        Key = _key
        Parent = _Parent
        Text = valor
        ' The grid is passed in because DataGridView is still Nothing at this point.
        Nodes = New TreeGridNodeCollection(treegrid, Me)
        ' The cell is outside any grid and has no children yet, so this only clears the expanded
        ' flag: new nodes start collapsed.
        Collapse(True)
    End Sub

    Public ReadOnly Property Tab As Integer
        Get
            ' Depth in the tree: 0 for a top-level node, 1 for its children, and so on.
            If Parent IsNot Nothing Then Return Parent.Tab + 1
            Return 0
        End Get
    End Property

    Public Property Text As String
        Get
            Return CStr(Value)
        End Get
        Set(value As String)
            Me.Value = value
        End Set
    End Property

    Public Property ImageKey As String
        Get
            ' An empty key means the node uses the grid-wide ImageKey; SelectedImageKey falls back
            ' the same way.
            If _ImageKey = "" Then
                Return TreeGridView.ImageKey
            Else
                Return _ImageKey
            End If
        End Get
        Set(value As String)
            _ImageKey = value
            RePaint()
        End Set
    End Property

    Public Property ImageIndex As Integer
        Get
            ' Position of the key among the ImageList keys, or -1 when absent.
            Return TreeGridView.ImageList.Images.Keys.IndexOf(ImageKey)
        End Get
        Set(value As Integer)
            ImageKey = TreeGridView.ImageList.Images.Keys(value)
        End Set
    End Property

    Public Property SelectedImageIndex As Integer
        Get
            Return TreeGridView.ImageList.Images.Keys.IndexOf(SelectedImageKey)
        End Get
        Set(value As Integer)
            SelectedImageKey = TreeGridView.ImageList.Images.Keys(value)
        End Set
    End Property

    Public Property SelectedImageKey As String
        Get
            If _SelectedImageKey = "" Then
                Return TreeGridView.SelectedImageKey
            Else
                Return _SelectedImageKey
            End If
        End Get
        Set(value As String)
            _SelectedImageKey = value
            RePaint()
        End Set
    End Property

    ''' <summary>
    ''' Marks this node and every descendant expanded and shows all their rows, raising expand
    ''' events at each level, whatever this node's own visibility.
    ''' </summary>
    Public Sub ExpandAll_No_Suspend()
        TreeGridView.doEvents(Me, Evt.BeforeExpand)
        _Expanded = True
        For Each n In Nodes
            n.DataGridView.Rows(n.RowIndex).Visible = True
            n.ExpandAll_No_Suspend()
        Next
        TreeGridView.doEvents(Me, Evt.AfterExpand)
    End Sub

    Public Sub ExpandAll()
        TreeGridView.SuspendLayout()
        ExpandAll_No_Suspend()
        TreeGridView.ResumeLayout()
    End Sub
    ''' <summary>
    ''' With visivel True, an expanded node's children take that node's visibility and are handled
    ''' alike, while children of a collapsed node stay as they are; with False the whole subtree is
    ''' hidden. Descendants keep their expanded flags, so reopening a branch restores its earlier
    ''' shape.
    ''' </summary>
    Private Sub Recursivo(no As TreeCell2, visivel As Boolean)
        If visivel Then
            If no.isExpanded Then
                For Each n In no.Nodes
                    n.DataGridView.Rows(n.RowIndex).Visible = no.Visible
                    Recursivo(n, True)
                Next
            End If
        Else
            For Each n In no.Nodes
                n.DataGridView.Rows(n.RowIndex).Visible = False
                Recursivo(n, False)
            Next
        End If
    End Sub
    Public Sub Expand()
        TreeGridView.doEvents(Me, Evt.BeforeExpand)
        TreeGridView.SuspendLayout()
        _Expanded = True
        For Each n In Nodes
            ' Children follow this cell's visibility, so expanding a node whose row is hidden
            ' shows nothing; grandchildren reappear only under children left expanded.
            n.DataGridView.Rows(n.RowIndex).Visible = Visible
            Recursivo(n, True)
        Next
        TreeGridView.ResumeLayout()
        TreeGridView.doEvents(Me, Evt.AfterExpand)
    End Sub
    Public Sub Collapse(ignorechild As Boolean)
        If TreeGridView IsNot Nothing Then TreeGridView.SuspendLayout()
        Collapse_No_Suspend(ignorechild)
        If TreeGridView IsNot Nothing Then TreeGridView.ResumeLayout()
    End Sub
    Public Sub Collapse_No_Suspend(ignorechild As Boolean)
        If TreeGridView IsNot Nothing Then TreeGridView.doEvents(Me, Evt.BeforeCollapse)
        _Expanded = False
        For Each n In Nodes
            n.DataGridView.Rows(n.RowIndex).Visible = False
            ' With ignorechild True descendants are hidden but keep their flags and raise no
            ' events; with False each is collapsed too and raises its own collapse events.
            If ignorechild Then
                Recursivo(n, False)
            Else
                n.Collapse_No_Suspend(False)
            End If
        Next
        If TreeGridView IsNot Nothing Then TreeGridView.doEvents(Me, Evt.AfterCollapse)
    End Sub
    Public ReadOnly Property isExpanded As Boolean
        Get
            Return _Expanded
        End Get
    End Property
    Public Sub RePaint()
        ' Assigning Nothing and then the old text changes the value twice, which makes the grid
        ' redraw the cell after an image or check change.
        Dim v = Text
        Value = Nothing
        Value = v
    End Sub
    ''' <summary>
    ''' Row indices of this node and all descendants, sorted; as a subtree takes consecutive rows,
    ''' the first entry is the node's row and the last its final descendant.
    ''' </summary>
    Private Function AllCells() As List(Of Integer)
        Dim r As New List(Of Integer)
        AllCellsRecursivo(Me, r)
        r.Sort()
        Return r
    End Function
    Public Function KeyPath() As String
        Dim r = ""
        Dim tc As TreeCell2 = Me
        While tc IsNot Nothing
            ' Builds root-first: key "0" under key "2" gives "2/0/", and Trim drops the trailing
            ' slash.
            r = tc.Key & "/" & r
            tc = tc.Parent
        End While
        Return r.Trim("/")
    End Function
    Public Function TextPath() As String
        Dim r = ""
        Dim tc As TreeCell2 = Me
        While tc IsNot Nothing
            r = tc.Text & "/" & r
            tc = tc.Parent
        End While
        Return r.Trim("/")
    End Function
    Private Sub AllCellsRecursivo(c As TreeCell2, ByRef l As List(Of Integer))
        l.Add(c.RowIndex)
        For Each n In c.Nodes
            AllCellsRecursivo(n, l)
        Next
    End Sub
    Public Sub Down()
        'teste assim para saber se o this é uma celula ou um no
        Dim mis = If(Tab <> 0, CType(Parent, Object), CType(TreeGridView, Object)).Nodes
        Dim i = mis.indexof(Me)
        If i < mis.Count - 1 Then
            Swap(mis(i + 1))
        End If
    End Sub
    Public Sub Up()
        'teste assim para saber se o this é uma celula ou um no
        Dim mis As TreeGridNodeCollection = If(Tab <> 0, CType(Parent, Object), CType(TreeGridView, Object)).Nodes
        Dim i = mis.IndexOf(Me)
        If i > 0 Then
            Swap(mis(i - 1))
        End If
    End Sub
    Public Sub Swap(b As TreeCell2)
        Dim mis As TreeGridNodeCollection = If(Tab <> 0, CType(Parent, Object), CType(TreeGridView, Object)).Nodes
        ' Only siblings can be swapped; any other cell is ignored.
        If mis.Contains(b) Then
            Dim antes As TreeCell2
            ' Afterwards antes is the sibling with the lower row and b the higher one.
            If RowIndex > b.RowIndex Then
                antes = b
                b = Me
            Else
                antes = Me
            End If
            ' A temporary column gets a sort number per row: rows above both subtrees, then b's
            ' subtree, then rows between, then antes's subtree, then the rest. With A at row 0,
            ' its child at 1, B at 2 and C at 3, swapping A and B numbers rows 2, 0, 1, 3 as 0 to
            ' 3, so sorting gives B, A, A's child, C.
            Dim cc = TreeGridView.Columns.Add("aaaa", "aa")
            Dim i As Integer = 0
            Dim l As Integer = 0
            Dim c = antes.AllCells
            Dim n = b.AllCells
            While l < c.First AndAlso l < n.First
                TreeGridView(cc, l).Value = i
                i += 1
                l += 1
            End While
            For Each p In n
                TreeGridView(cc, p).Value = i
                i += 1
            Next
            l = 1 + If(c.First < n.First, c.Last, n.Last)
            While l < If(c.First < n.First, n.First, c.First)
                TreeGridView(cc, l).Value = i
                i += 1
                l += 1
            End While
            For Each p In c
                TreeGridView(cc, p).Value = i
                i += 1
            Next
            l = 1 + Math.Max(c.Max, n.Max)
            While l < TreeGridView.RowCount
                TreeGridView(cc, l).Value = i
                i += 1
                l += 1
            End While
            ' The collection order is swapped too, so Nodes indices keep matching row order after
            ' the sort.
            With mis
                Dim ix1 = .IndexOf(antes)
                Dim ix2 = .IndexOf(b)
                .Item(ix1) = b
                .Item(ix2) = antes
            End With
            ' Sorting moves whole rows, so every column of both subtrees travels; the helper
            ' column is then dropped.
            TreeGridView.Sort(TreeGridView.Columns(cc), System.ComponentModel.ListSortDirection.Ascending)
            TreeGridView.Columns.RemoveAt(cc)
        End If
    End Sub
    Private Function éultimo(c As TreeCell2) As Boolean
        ' True when c is the last of its siblings; Paint then ends the vertical connector at
        ' mid-row.
        Return (If(c.Parent Is Nothing, TreeGridView.Nodes, c.Parent.Nodes).Last Is c)
    End Function
    Protected Overrides Sub OnMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = MouseButtons.Left Then
            ' The expander hit area runs from half a glyph width left of the glyph to half a width
            ' past its right edge, both cell-relative like e.X; nodes without children fall
            ' through to the checkbox test.
            Dim w = My.Resources.nodemais.Width
            Dim st = StartGraph()
            If e.X >= st - w / 2 And e.X <= st + 1.5 * w And Nodes.Count > 0 Then
                If isExpanded Then Collapse(True) Else Expand()
                Exit Sub
            End If
            Dim i = Image
            ' The same offsets as Paint: the image 6 px past the expander, the box 6 px past that.
            If i IsNot Nothing Then st += i.Width + 6
            Dim chk = TreeGridView.CheckBoxes Or CheckBoxes
            If e.X > st + w + 6 And e.X < st + w + 6 + My.Resources.checked.Width And chk Then
                Checked = Not Checked
            End If
        End If
    End Sub
    Protected Overrides Sub OnMouseDoubleClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' A double click on the expander was already a click there, which toggled the node.
        Dim w = My.Resources.nodemais.Width
        Dim st = StartGraph()
        If e.X >= st - w / 2 And e.X <= st + 1.5 * w And Nodes.Count > 0 Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If isExpanded Then Collapse(True) Else Expand()
        End If
    End Sub
    Default Public Shadows Property Cell(colname As String) As DataGridViewCell
        Get
            Return TreeGridView(colname, RowIndex)
        End Get
        Set(value As DataGridViewCell)
            TreeGridView(colname, RowIndex) = value
        End Set
    End Property
    Default Public Shadows Property Cell(col As DataGridViewColumn) As DataGridViewCell
        Get
            Return TreeGridView(col.Index, RowIndex)
        End Get
        Set(value As DataGridViewCell)
            TreeGridView(col.Index, RowIndex) = value
        End Set
    End Property
    Private Function StartGraph() As Integer
        ' Left offset of the expander within the cell: depth times the grid's Indent plus one
        ' glyph width, e.g. 2 × 16 + 9 = 41 at depth 2 with a 9 px glyph.
        Return (Tab * TreeGridView.Indent) + My.Resources.nodemais.Width
    End Function


    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        If cellState And DataGridViewElementStates.Displayed Then
            Dim chk = TreeGridView.CheckBoxes Or CheckBoxes
            ' Expander at st, image 6 px past the glyph, checkbox 6 px past the image or where it
            ' would be; x is where the text starts, relative to the cell.
            Dim st = StartGraph() + cellBounds.X
            Dim ic = st + My.Resources.nodemais.Width + 6
            Dim i = Image
            Dim ck = ic + If(i IsNot Nothing, i.Width + 6, 0)
            Dim x = ck + If(chk, My.Resources.checked.Width + 6, 0) - cellBounds.X
            ' The padding makes the base class draw the text from x, clear of the glyphs.
            cellStyle.Padding = New Padding(x, 0, 0, 0)   ' gambe. A propriedade Style não é accessível durante o Paint
            Style.Padding = cellStyle.Padding

            Using selecao As New SolidBrush(cellStyle.SelectionBackColor), fundo As New SolidBrush(cellStyle.BackColor)
                ' When selected, the selection colour covers only the text part; the glyph area
                ' keeps the normal background.
                If Selected Then
                    graphics.FillRectangle(selecao, New Rectangle(x + cellBounds.X, cellBounds.Y, cellBounds.Width - x, cellBounds.Height))
                    graphics.FillRectangle(fundo, New Rectangle(cellBounds.X, cellBounds.Y, x, cellBounds.Height))
                Else
                    graphics.FillRectangle(fundo, cellBounds)
                End If
            End Using
            ' Background is masked out so the base class does not paint over the fill above.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText,
                         cellStyle, advancedBorderStyle, (paintParts And Not DataGridViewPaintParts.Background))

            Dim p = Me
            Dim pt = cellBounds.Location
            Dim pn As Pen = Pens.Blue
            Dim mc As Integer = CInt(cellBounds.Height / 2)
            ' Walks from this node up its ancestors, drawing at each one's glyph centre: an
            ' ancestor with later siblings gets a full-height vertical through this row so the
            ' branch reaches them; a last ancestor gets none. For this node the vertical stops at
            ' mid-row when it is last, and a 7 px stub leads right either way.
            While p IsNot Nothing
                Dim i_ = p.StartGraph() + CInt(My.Resources.nodemais.Width / 2) + pt.X
                Dim p1 = New Point(i_, pt.Y)
                If éultimo(p) Then
                    If p Is Me Then
                        Dim p2 = New Point(i_, pt.Y + mc)
                        Dim p3 = New Point(i_ + 7, pt.Y + mc)
                        graphics.DrawLine(pn, p1, p2)
                        graphics.DrawLine(pn, p2, p3)
                    End If
                Else ' não é last
                    Dim p2 = New Point(i_, pt.Y + cellBounds.Height)
                    graphics.DrawLine(pn, p1, p2)
                    If p Is Me Then
                        Dim p3 = New Point(i_, pt.Y + mc)
                        Dim p4 = New Point(i_ + 7, pt.Y + mc)
                        graphics.DrawLine(pn, p3, p4)
                    End If
                End If
                p = p.Parent
            End While
            ' The expander shows only for nodes with children, nodemenos when expanded and
            ' nodemais otherwise, centred vertically like the image and checkbox.
            If Nodes.Count <> 0 Then graphics.DrawImage(GetNearestNeighbor(If(isExpanded, My.Resources.nodemenos, My.Resources.nodemais)), New Point(st, cellBounds.Y + (mc - (My.Resources.nodemais.Height / 2))))
            If i IsNot Nothing Then
                graphics.DrawImage(GetNearestNeighbor(i), New Point(ic, cellBounds.Y + (mc - (i.Height / 2))))
            End If

            If chk Then
                Dim ch = If(Checked, My.Resources.checked, My.Resources.unchecked)
                graphics.DrawImage(GetNearestNeighbor(ch), New Point(ck, cellBounds.Y + (mc - (ch.Height / 2))))
            End If
        End If
    End Sub

End Class
