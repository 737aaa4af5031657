' Lets the user choose which columns of a grid are shown and in what order, and save named layouts
' as templates. Each template is an item element under a templates node, with visible and index
' attributes looked up per column name. The form edits a deep clone of that node. lbDestino lists
' the shown columns in order and lbOrigem the hidden ones, and both show the template of
' dtTemplates' current row. Every toolbar click writes the lists back into that template, and
' selecting a row reloads the lists from it. OK rebuilds the grid's columns from the lists and
' swaps the clone in for the original node.
Imports System.Xml
Imports cyretia.Components
Imports System.Collections.Generic

Public Class FormOrdenaCols
    Private _dt As DataGridView2
    ''' <summary>
    ''' Working copy of the templates node; every edit goes here, and only OK puts it into the
    ''' document in place of _nodeTemplates, so Cancel leaves the original untouched.
    ''' </summary>
    Private _nodeTemplatesClone As XmlNode
    Private _nodeTemplates As XmlNode
    ''' <summary>
    ''' Keeps SelectionChanged and CellValueChanged from acting while the constructor fills rows,
    ''' while a new template row is made current, and until Load has chosen the current template.
    ''' </summary>
    Private _processa As Boolean = False
    ''' <summary>
    ''' List box item for one column; the list shows its header text, and the column object itself
    ''' is re-added to the grid on OK.
    ''' </summary>
    Private Class NameParse
        Public Col As DataGridViewColumn
        Public Overrides Function ToString() As String
            Return Col.HeaderText
        End Function
    End Class
    Public Sub New(lang As String, dt As DataGridView, nodeTemplates As XmlNode)
        _dt = dt
        _nodeTemplates = nodeTemplates
        _nodeTemplatesClone = nodeTemplates.Clone
        Using New MyCultureOverride(lang)
            InitializeComponent()
        End Using


        Icon = My.Resources.cyretia
        OkCancelHelp1.HELPFILE = GERAL.Galrivio2HelpFile(lang)

        'Adiciona as colunas nas propriedades
        Dim defaultTemplateNode As XmlNode = _nodeTemplatesClone.GetChildNodeById("default", "item")
        ' The default template is refreshed from the grid's present visibility and display order
        ' each time the form opens, so it matches the grid as it is now.
        For Each col As DataGridViewColumn In dt.Columns
            defaultTemplateNode.GetNode(col.Name).GetAttribute("visible").Value = col.Visible
            defaultTemplateNode.GetNode(col.Name).GetAttribute("index").Value = col.DisplayIndex
        Next

        'Se não foi previamente selecionado indica a primeira
        Dim currentAttr As XmlAttribute = _nodeTemplatesClone.GetAttribute("current")
        ' With no template chosen yet, Load will select the default row.
        If currentAttr.Value = "" Then
            currentAttr.Value = "default"
        End If

        'Monta a tabela de templates conhecidos
        For Each n As XmlNode In _nodeTemplatesClone.ChildNodes
            ' Only element children are templates; whitespace or comment nodes get no row.
            If TypeOf n IsNot XmlElement Then Continue For
            Dim dtr As DataGridViewRow = dtTemplates.Rows(dtTemplates.Rows.Add)
            dtr.Tag = n
            dtr.Cells(0).Value = n.GetAttribute("id").Value
        Next


    End Sub

    ''' <summary>
    ''' Lowest selected index, or Integer.MaxValue when nothing is selected, which gives Reposiciona
    ''' an out-of-range position so it does nothing.
    ''' </summary>
    Private Function Min(lb As ListBox) As Integer
        Dim menor As Integer = Integer.MaxValue
        For Each i As Integer In lb.SelectedIndices
            menor = Math.Min(menor, i)
        Next
        Return menor
    End Function
    ''' <summary>
    ''' Highest selected index, or Integer.MinValue when nothing is selected, which likewise makes
    ''' Reposiciona do nothing.
    ''' </summary>
    Private Function Max(lb As ListBox) As Integer
        Dim maior As Integer = Integer.MinValue
        For Each i As Integer In lb.SelectedIndices
            maior = Math.Max(maior, i)
        Next
        Return maior
    End Function
    ''' <summary>
    ''' Moves the selected items of origem to just below the selected item of destino, or to the top
    ''' when none is selected, keeping their order and leaving them selected there. Example: origem
    ''' A,B,C,D with B and D selected and destino's selection at index 1: B and D go to indexes 2
    ''' and 3, origem becomes A,C and its selection falls to index 1, on C.
    ''' </summary>
    Private Sub TransFere(origem As ListBox, destino As ListBox)
        Dim pos As Integer = destino.SelectedIndex + 1
        Dim sel As ListBox.SelectedObjectCollection = origem.SelectedItems
        Dim menor As Integer = Min(origem)
        For Each item As Object In sel
            destino.Items.Insert(pos, item)
            pos += 1
        Next
        destino.SelectedItems.Clear()
        Dim n As Integer = sel.Count
        ' SelectedItems is live and shrinks as each item leaves origem, so it is walked from the
        ' end.
        While n > 0
            n -= 1
            Dim o As Object = sel(n)
            origem.Items.Remove(o)
            destino.SelectedItems.Add(o)
        End While
        ' Reselects at the old first position, clamped to the last item; an empty list gets -1,
        ' meaning no selection.
        origem.SelectedIndex = Math.Min(menor, origem.Items.Count - 1)
    End Sub
    ''' <summary>
    ''' The selection is copied first because clearing it empties the live collection.
    ''' </summary>
    Private Sub InverteSel(lb As ListBox)
        Dim sels As New List(Of NameParse)()
        For Each np As NameParse In lb.SelectedItems
            sels.Add(np)
        Next

        lb.SelectedItems.Clear()
        For Each np As NameParse In ToList(lb)
            If Not sels.Contains(np) Then
                lb.SelectedItems.Add(np)
            End If
        Next
    End Sub
    Private Function ToList(lb As ListBox) As List(Of NameParse)
        Dim ret As New List(Of NameParse)
        For Each item In lb.Items
            ret.Add(CType(item, NameParse))
        Next
        Return ret
    End Function
    Private Sub SelecionaTodos(lb As ListBox)
        lb.SelectedItems.Clear()
        For Each item In ToList(lb)
            lb.SelectedItems.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Moves the selected block of lbDestino so it starts at pos, or with inverte ends at pos,
    ''' keeping its order. Items are taken last to first: without inverte each is inserted at the
    ''' same pos, in front of those already placed; with inverte pos drops by one after each.
    ''' Example: A,B,C,D,E with B,C selected, pos 3, inverted: C goes to 3 giving A,B,D,C,E, then B
    ''' to 2 giving A,D,B,C,E.
    ''' </summary>
    Private Sub Reposiciona(pos As Integer, inverte As Boolean)
        If pos >= 0 AndAlso pos < lbDestino.Items.Count Then
            Dim sels As ListBox.SelectedObjectCollection = lbDestino.SelectedItems
            Dim listSels As New List(Of NameParse)
            Dim c As Integer = sels.Count
            While c > 0
                c -= 1
                Dim obj As Object = sels(c)
                listSels.Add(CType(obj, NameParse))
                lbDestino.Items.Remove(obj)
                lbDestino.Items.Insert(pos, obj)
                If inverte Then
                    pos -= 1
                End If
            End While
            ' Removing an item drops it from the selection, so the moved items are reselected
            ' here.
            For Each item In listSels
                lbDestino.SelectedItems.Add(item)
            Next
        End If
    End Sub

    Private Sub ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked, ToolStrip2.ItemClicked, tsTemplate.ItemClicked
        If e.ClickedItem Is btAddSelecionado Then
            TransFere(lbOrigem, lbDestino)
        ElseIf e.ClickedItem Is btInvertOrigem Then
            InverteSel(lbOrigem)
        ElseIf e.ClickedItem Is btInverteDestino Then
            InverteSel(lbDestino)
        ElseIf e.ClickedItem Is btSelTodosOrigem Then
            SelecionaTodos(lbOrigem)
        ElseIf e.ClickedItem Is btSeleTodosDestino Then
            SelecionaTodos(lbDestino)
        ElseIf e.ClickedItem Is btRemoveSel Then
            TransFere(lbDestino, lbOrigem)
        ElseIf e.ClickedItem Is btSobeTopo Then
            Reposiciona(0, False)
        ElseIf e.ClickedItem Is btSobeUm Then
            Reposiciona(Min(lbDestino) - 1, False)
        ElseIf e.ClickedItem Is btDesceUm Then
            Reposiciona(Max(lbDestino) + 1, True)
        ElseIf e.ClickedItem Is btDesceBaixo Then
            Reposiciona(lbDestino.Items.Count - 1, True)
        ElseIf e.ClickedItem Is btOrdena Then
            Dim l As List(Of NameParse) = ToList(lbOrigem)
            ' Only the hidden list is sorted, by header text; the shown list keeps the user's
            ' order.
            l.Sort(Function(a, b) a.ToString().CompareTo(b.ToString))
            lbOrigem.Items.Clear()
            lbOrigem.Items.AddRange(l.ToArray)
        ElseIf e.ClickedItem Is btAddTemplate Then
            ' The new template is named *novo*; its id can then be edited in the cell.
            dtTemplates.RowCount += 1
            Dim n As XmlNode = _nodeTemplatesClone.AppendChild(_nodeTemplatesClone.OwnerDocument.CreateElement("item"))
            n.GetAttribute("id").Value = "*novo*"
            Dim dtr As DataGridViewRow = dtTemplates.Rows(dtTemplates.RowCount - 1)
            dtr.Tag = n
            dtr.Cells(0).Value = n.GetAttribute("id").Value
            ' The lists are not reloaded from the new item while it becomes current; the
            ' write-back at the end of this handler then stores the lists now shown into it.
            _processa = False
            dtTemplates.CurrentCell = dtr.Cells(0)
            _processa = True
        ElseIf e.ClickedItem Is btDelTemplate Then
            'Deleta os nodes de templates
            Dim remover As New List(Of DataGridViewRow)
            ' Rows are collected first and removed only after the selection is cleared, so
            ' SelectedRows is not changed while it is being walked.
            For Each dtr As DataGridViewRow In dtTemplates.SelectedRows
                _nodeTemplatesClone.RemoveChild(CType(dtr.Tag, XmlNode))
                remover.Add(dtr)
            Next
            dtTemplates.ClearSelection()
            remover.ForEach(Sub(dtr As DataGridViewRow) dtTemplates.Rows.Remove(dtr))
        End If
        ' After any button, including selection-only ones and double clicks, the lists are stored
        ' into the current template: shown columns get visible True and indexes 0 to k-1, hidden
        ' ones visible False and the indexes after. Example: shown X,Y and hidden Z give X 0, Y 1,
        ' Z 2.
        If dtTemplates.CurrentRow IsNot Nothing AndAlso dtTemplates.CurrentRow.Tag IsNot Nothing Then
            Dim n As XmlNode = CType(dtTemplates.CurrentRow.Tag, XmlNode)
            Dim pos As Integer = 0
            For Each lbi As NameParse In lbDestino.Items
                Dim col As XmlNode = n.GetNode(lbi.Col.Name)
                ' The Boolean is stored as its string form, True or False, which is what
                ' SelectionChanged compares against.
                col.GetAttribute("visible").Value = True
                col.GetAttribute("index").Value = pos
                pos += 1
            Next
            For Each lbi As NameParse In lbOrigem.Items
                Dim col As XmlNode = n.GetNode(lbi.Col.Name)
                col.GetAttribute("visible").Value = False
                col.GetAttribute("index").Value = pos
                pos += 1
            Next
        End If
    End Sub

    Private Sub OkCancelHelp1_BtOKClick(sender As Object, e As EventArgs) Handles OkCancelHelp1.BtOKClick
        ' The grid's columns are rebuilt from the list items' own column objects, shown ones
        ' first, so the grid's column order becomes the list order.
        _dt.Columns.Clear()
        For Each np As NameParse In lbDestino.Items
            np.Col.Visible = True
            _dt.Columns.Add(np.Col)
        Next
        For Each np As NameParse In lbOrigem.Items
            np.Col.Visible = False
            _dt.Columns.Add(np.Col)
        Next
        ' Commits the template edits by replacing the original node in its parent with the clone;
        ' the original must have a parent.
        _nodeTemplates.ParentNode.ReplaceChild(_nodeTemplatesClone, _nodeTemplates)
    End Sub

    Private Sub lbOrigem_DoubleClick(sender As Object, e As EventArgs) Handles lbOrigem.DoubleClick
        btAddSelecionado.PerformClick()
    End Sub

    Private Sub lbDestino_DoubleClick() Handles lbDestino.DoubleClick
        btRemoveSel.PerformClick()
    End Sub

    ''' <summary>
    ''' Reloads both lists from the current row's template and records that template's id as
    ''' current.
    ''' </summary>
    Private Sub dtTemplates_SelectionChanged() Handles dtTemplates.SelectionChanged
        If dtTemplates.CurrentRow Is Nothing OrElse dtTemplates.CurrentRow.Tag Is Nothing OrElse Not _processa Then Exit Sub
        Dim n As XmlNode = CType(dtTemplates.CurrentRow.Tag, XmlNode)
        Dim l As New List(Of DataGridViewColumn)
        lbOrigem.Items.Clear()
        lbDestino.Items.Clear()
        For Each col As DataGridViewColumn In _dt.Columns
            Dim node As XmlNode = n.GetNode(col.Name)
            If node.GetAttribute("visible").Value = "True" Then
                l.Add(col)
            Else
                lbOrigem.Items.Add(New NameParse With {.Col = col})
            End If
        Next
        ' Visible columns are listed by the stored index; hidden ones keep the grid's column
        ' order. The grid itself changes only on OK.
        l = l.OrderBy(Function(c) CInt(n.GetNode(c.Name).GetAttribute("index").Value)).ToList()

        For Each col As DataGridViewColumn In l
            lbDestino.Items.Add(New NameParse With {.Col = col})
        Next

        ' The current mark follows the first selected row, not the current row.
        If dtTemplates.SelectedRows IsNot Nothing AndAlso dtTemplates.SelectedRows.Count > 0 Then
            Dim sr As XmlNode = CType(dtTemplates.SelectedRows(0).Tag, XmlNode)
            _nodeTemplatesClone.GetAttribute("current").Value = sr.GetAttribute("id").Value
        End If
    End Sub

    Private Sub dtTemplates_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dtTemplates.CellValueChanged
        ' Also fires while the constructor fills the id cells; _processa is still false then, so
        ' those values are not written back.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Not _processa Then Exit Sub
        Dim n As XmlNode = CType(dtTemplates.Rows(e.RowIndex).Tag, XmlNode)
        If n IsNot Nothing Then
            n.GetAttribute("id").Value = CStr(dtTemplates(e.ColumnIndex, e.RowIndex).Value)
            ' The template being edited is the current one, and keeps that mark under its new id.
            If dtTemplates.CurrentRow IsNot Nothing AndAlso dtTemplates.CurrentRow.Index = e.RowIndex Then _nodeTemplatesClone.GetAttribute("current").Value = n.GetAttribute("id").Value
        End If
    End Sub

    ''' <summary>
    ''' Makes current the row whose id matches the stored current id; with duplicate ids the last
    ''' match wins.
    ''' </summary>
    Private Sub FormOrdenaCols_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Seleciona o template atual
        Dim current As String = _nodeTemplatesClone.GetAttribute("current").Value
        dtTemplates.ClearSelection()
        For Each dtr As DataGridViewRow In dtTemplates.Rows
            If CType(dtr.Tag, XmlNode).GetAttribute("id").Value = current Then
                dtTemplates.CurrentCell = dtr.Cells(0)
            End If
        Next

        ' Selection events were ignored until now, so the first load of the lists is triggered
        ' here.
        _processa = True
        dtTemplates_SelectionChanged()
    End Sub
End Class
