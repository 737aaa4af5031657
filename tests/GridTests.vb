Imports System.ComponentModel
Imports System.Reflection

''' <summary>A plug-in's side of the picks: the helper a caller subclasses.</summary>
Friend Class HelperDeTeste
    Inherits CyreTiaHelper
    ''' <summary>
    ''' GetDistance and GetStation add Valor to what they are given, so an empty distance picks 12.5
    ''' and station 100 picks 112.5. PickPoint and PickObject decline.
    ''' </summary>
    Public Valor As Double = 12.5
    Public Overrides Sub GetDistance(ByRef valor As Double)
        valor += Me.Valor
    End Sub
    Public Overrides Function PickPoint(ByRef valor As Ponto2D) As Boolean
        Return False
    End Function
    Public Overrides Sub PickAngle(ByRef valor As Double)
    End Sub
    Public Overrides Sub GetStation(AlignId As galrivioObjectId, ByRef sta As Double)
        sta += Valor
    End Sub
    Public Overrides Function PickObject(objtipo As ObjTipo, multi As Boolean, ByRef valor As Object) As DialogResult
        Return DialogResult.Cancel
    End Function
    Public Overrides Function GetNameOfObject(oid As Object) As String
        Return If(oid Is Nothing, "", oid.ToString())
    End Function
    Public Overrides Function GetDescrOfObject(oid As Object) As String
        Return ""
    End Function
    Public Overrides Function ConvertStationWithEquation(oid As galrivioObjectId, sta As Double, precisao As Integer, formato As StationFormat, caracDecimal As CaractereSeparador, carcEstaca As CarctereEstaca) As String
        ' The copy tests expect plain numbers such as "123.5", not this "E" form, so clipboard
        ' copying must not go through it.
        Return "E" & sta
    End Function
End Class

''' <summary>DataGridView2's paste and delete, the station cell's copy and the pick buttons.</summary>
Public Class GridTests
    Implements IDisposable

    Private ReadOnly _form As New Form
    ''' <summary>
    ''' xUnit builds a new instance for each test and calls Dispose after it, so every test starts
    ''' with an empty grid on a fresh form.
    ''' </summary>
    Private ReadOnly _grid As New DataGridView2 With {.Dock = DockStyle.Fill}

    Public Sub New()
        _form.Controls.Add(_grid)
        ' The form is shown so the grid has a handle and a layout, which CurrentCell,
        ' GetCellDisplayRectangle and DrawToBitmap rely on.
        _form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Close()
        _form.Dispose()
    End Sub

    Private Function Cola(texto As String) As Boolean
        Clipboard.SetText(texto)
        ' Paste goes through the grid's own Ctrl+V handling, and True means the key was handled.
        Return _grid.ProcessaOnKeyDown(New KeyEventArgs(Keys.Control Or Keys.V))
    End Function

    <Fact>
    Sub PasteSkipsHiddenColumns()
        For Each nome In {"c0", "c1", "c2"}
            _grid.Columns.Add(nome, nome)
        Next
        _grid.Columns("c1").Visible = False
        _grid.Rows.Add(2)
        _grid.CurrentCell = _grid(0, 0)
        ' Column c1 is hidden, so "a" goes to c0, c1 stays empty, and "b" goes to c2. "c" has no
        ' visible column left and is dropped, while "d" starts the next row.
        Assert.True(Cola("a" & vbTab & "b" & vbTab & "c" & vbCrLf & "d"))
        Assert.Equal({"a", Nothing, "b"}, Enumerable.Range(0, 3).Select(Function(i) _grid(i, 0).Value).ToArray())
        Assert.Equal("d", _grid(0, 1).Value)
        _grid(2, 0).Selected = True
        ' Delete clears only the selected cell, (2,0).
        Assert.True(_grid.ProcessaOnKeyDown(New KeyEventArgs(Keys.Delete)))
        Assert.Null(_grid(2, 0).Value)
    End Sub

    <Fact>
    Sub PasteKeepsALeadingEmptyCell()
        _grid.Columns.Add("c0", "c0")
        _grid.Columns.Add("c1", "c1")
        _grid.Rows.Add(3)
        _grid.CurrentCell = _grid(0, 0)
        ' The leading tab stands for an empty first cell, so "z" lands in c1 rather than shifting
        ' left into c0.
        Assert.True(Cola(vbTab & "z"))
        Assert.Equal("z", _grid(1, 0).Value)
        Assert.True(Cola("a" & vbTab & "b" & vbCrLf & "c" & vbTab & "d" & vbCrLf))
        Assert.Equal({"a", "b", "c", "d"}, {_grid(0, 0).Value, _grid(1, 0).Value, _grid(0, 1).Value, _grid(1, 1).Value})
        ' The trailing line break must not paste an extra empty row into row 2.
        Assert.Null(_grid(0, 2).Value)
    End Sub

    <Fact>
    Sub PasteUsesThePropertysTypeConverter()
        Dim lista As New BindingList(Of Referencial2) From {New Referencial2 With {.Nome = "SAD69"}}
        _grid.DataSource = lista
        _grid.CurrentCell = _grid(_grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "SemiEixoMaior").Index, 0)
        ' The text uses '.' for thousands and ',' for decimals, and it must reach the bound double
        ' as 6378160.
        Assert.True(Cola("6.378.160,000"))
        Assert.Equal(6378160, lista(0).SemiEixoMaior)
    End Sub

    <Fact>
    Sub StationCellCopiesItsNumberBetweenSeparators()
        _grid.Columns.Add(New DatagridViewStationColumn With {.Name = "estaca", .Helper = New HelperDeTeste})
        _grid.Columns.Add("texto", "texto")
        _grid.Rows.Add(123.5, "x")
        _grid.Rows.Add(Nothing, "y")
        _grid.SelectAll()
        Using New MyCultureOverride("en")
            ' The empty station still yields a leading tab, so columns stay aligned, and the
            ' number copies without the helper's "E" prefix.
            Assert.Equal("123.5" & vbTab & "x" & Environment.NewLine & vbTab & "y", _grid.GetClipboardContent().GetText().TrimEnd())
        End Using
    End Sub

    <Fact>
    Sub StationCellCopiesOnlyWhenSelected()
        For i = 0 To 2
            _grid.Columns.Add(New DatagridViewStationColumn With {.Helper = New HelperDeTeste})
        Next
        _grid.Rows.Add(1234.56, 1234.56, 1234.56)
        _grid.ClearSelection()
        ' The middle cell is left unselected, and it must copy as nothing between two tabs,
        ' keeping the third value in its own column.
        _grid(0, 0).Selected = True
        _grid(2, 0).Selected = True
        Using New MyCultureOverride("en")
            Assert.Equal("1234.56" & vbTab & vbTab & "1234.56", _grid.GetClipboardContent().GetText().TrimEnd())
        End Using
    End Sub

    <Fact>
    Sub FindSkipsItemsWithoutAValue()
        Dim lista As New SortableBindingList(Of Referencial2)
        For Each nome In {"Natal", "Recife", Nothing, "Recife", "Belém"}
            lista.Add(New Referencial2 With {.Nome = nome})
        Next
        Dim prop = TypeDescriptor.GetProperties(GetType(Referencial2))("Nome")
        ' The item with no name sits at index 2, and it must be passed over so that "Belém" is
        ' found at 4. A missing name gives -1.
        Assert.Equal(4, CType(lista, IBindingList).Find(prop, "Belém"))
        Assert.Equal(-1, CType(lista, IBindingList).Find(prop, "Olinda"))
    End Sub

    <Fact>
    Sub MergeCellSpansOnlyInsideAGrid()
        Dim solta As New DataGridViewTextBoxMergeCell
        ' Spanning a cell outside any grid must not fail.
        solta.SetSpan(2, 2)
        For i = 0 To 2
            _grid.Columns.Add(New DataGridViewColumn(New DataGridViewTextBoxMergeCell))
        Next
        _grid.Rows.Add(2)
        Dim dono = CType(_grid(0, 0), DataGridViewTextBoxMergeCell)
        ' The grid has only three columns, so a five-column span is cut to 3, and cell (2,1)
        ' inside the span reports the top-left cell as its owner.
        dono.SetSpan(5, 2)
        Assert.Equal({3, 2}, {dono.ColumnSpan, dono.RowSpan})
        Assert.Same(dono, CType(_grid(2, 1), DataGridViewTextBoxMergeCell).Pai())
    End Sub

    <Fact>
    Sub ObjectCellWithoutATypeIsPaintedAsText()
        Dim col As New DatagridviewSelObjColumn
        col.DefaultCellStyle.BackColor = Color.Red
        _grid.Columns.Add(col)
        _grid.Rows.Add(1)
        ' Selection is cleared so the selection colour does not replace the red background sampled
        ' at the cell's centre.
        _grid.ClearSelection()
        Using imagem As New Bitmap(_grid.Width, _grid.Height)
            _grid.DrawToBitmap(imagem, New Rectangle(Point.Empty, imagem.Size))
            Dim r = _grid.GetCellDisplayRectangle(0, 0, False)
            Assert.Equal(Color.Red.ToArgb(), imagem.GetPixel(r.X + r.Width \ 2, r.Y + r.Height \ 2).ToArgb())
        End Using
    End Sub

    <Fact>
    Sub ColourEditorGivesTheNameOfItsColourOrNone()
        Using editor As New DataGridViewColourPickerEditor With {.EditingControlDataGridView = _grid}
            editor.EditingControlFormattedValue = "Red"
            Assert.Equal("Red", editor.GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting))
            editor.EditingControlFormattedValue = ""
            Assert.Equal("", editor.GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting))
            ' An empty value must give "" from both the method and the property.
            Assert.Equal("", editor.EditingControlFormattedValue)
        End Using
    End Sub

    Private Shared Sub Clica(editor As Control)
        ' This calls the private click handler directly; if the method were renamed, GetMethod
        ' would return Nothing and Invoke would fail.
        editor.GetType().GetMethod("btGetValor_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(editor, {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Sub PickButtonsFillAnEmptyCell()
        _grid.Columns.Add("c0", "c0")
        _grid.Rows.Add(1)
        _grid.CurrentCell = _grid(0, 0)
        Dim dist As New DistEditorControl With {.Helper = New HelperDeTeste, .EditingControlDataGridView = _grid, .EditingControlFormattedValue = ""}
        Clica(dist)
        ' The empty cell counts as zero before the helper adds 12.5.
        Assert.Equal(12.5, CDbl(dist.EditingControlFormattedValue))
        Dim estaca As New StationEditorControl With {.Helper = New HelperDeTeste, .EditingControlDataGridView = _grid, .EditingControlFormattedValue = CStr(100.0)}
        Clica(estaca)
        Assert.Equal(112.5, CDbl(estaca.EditingControlFormattedValue))
        ' The host form must still be visible after both picks.
        Assert.True(_form.Visible)
    End Sub

End Class
