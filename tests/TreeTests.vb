Imports System.Reflection
Imports cyretia.Utils5.Voronoi

''' <summary>The tree grid, and the list and red-black tree of the Voronoi code.</summary>
Public Class TreeTests

    Private Shared Function NovaArvore() As TreeGridView
        ' TreeColumnName must match the name of the column added next.
        Dim g As New TreeGridView With {.TreeColumnName = "arvore"}
        g.Columns.Add("arvore", "Árvore")
        Return g
    End Function

    Private Shared Function Linhas(g As TreeGridView) As String()
        ' A trailing "-" marks a hidden row, so order and visibility are compared in one array.
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) g.TCelAt(r.Index).Text & If(r.Visible, "", "-")).ToArray()
    End Function

    <Fact>
    Sub NodesExpandCollapseAndMove()
        Dim g = NovaArvore()
        Dim a = g.Nodes.Add("a")
        g.Nodes.Add("b")
        a.Nodes.Add("a1")
        Dim a2 = a.Nodes.Add("a2")
        a2.Nodes.Add("a21")
        ' New children start hidden under a collapsed parent.
        Assert.Equal({"a", "a1-", "a2-", "a21-", "b"}, Linhas(g))
        a.Expand()
        ' Expand shows only a's direct children, so a21 stays hidden under the unexpanded a2.
        Assert.Equal({"a", "a1", "a2", "a21-", "b"}, Linhas(g))
        a2.Up()
        ' Up moves a2 above a1 and carries its subtree with it.
        Assert.Equal({"a", "a2", "a21-", "a1", "b"}, Linhas(g))
        a.Down()
        ' Down moves a, with all its rows, below its next sibling b.
        Assert.Equal({"b", "a", "a2", "a21-", "a1"}, Linhas(g))
        g.ExpandAll()
        Assert.Equal({"b", "a", "a2", "a21", "a1"}, Linhas(g))
        a.Collapse(True)
        ' Collapse(True) collapses recursively and hides every descendant, not only the direct
        ' children.
        Assert.Equal({"b", "a", "a2-", "a21-", "a1-"}, Linhas(g))
        ' Row 3 is a21, and its path joins the ancestors' texts with "/".
        Assert.Equal("a/a2/a21", g.TCelAt(3).TextPath())
    End Sub

    <Fact>
    Sub CheckingRaisesBeforeAndAfterCheck()
        Dim g = NovaArvore()
        Dim a = g.Nodes.Add("a")
        Dim eventos As New List(Of String)
        AddHandler g.BeforeCheck, Sub(c) eventos.Add("before " & c.Checked)
        AddHandler g.AfterCheck, Sub(c) eventos.Add("after " & c.Checked)
        a.Checked = True
        ' BeforeCheck sees the old value, False, and AfterCheck sees the new one.
        Assert.Equal({"before False", "after True"}, eventos.ToArray())
    End Sub

    <Fact>
    Sub NodeCollectionCopiesItsNodes()
        Dim g = NovaArvore()
        Dim a = g.Nodes.Add("a")
        Dim filhos = {a.Nodes.Add("a1"), a.Nodes.Add("a2")}
        Assert.Equal(filhos, a.Nodes.ToArray())
        ' The collection must enumerate in insertion order, both through ToArray and through the
        ' List constructor.
        Assert.Equal(filhos, New List(Of TreeCell2)(a.Nodes).ToArray())
    End Sub

    <Fact>
    Sub CheckboxTogglesWhereItIsDrawn()
        Dim g = NovaArvore()
        g.CheckBoxes = True
        Dim folha = g.Nodes.Add("folha")
        Dim clique = Sub(x As Integer) GetType(TreeCell2).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(folha, {New DataGridViewCellMouseEventArgs(0, 0, x, 5, New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0))})
        ' Paint puts the box 6 px past the expander: from StartGraph + expander + 6.
        Dim caixa = g.Indent * folha.Tab + 2 * My.Resources.nodemais.Width + 6
        ' A click near the box's right edge toggles the check on.
        clique(caixa + My.Resources.checked.Width - 2)
        Assert.True(folha.Checked)
        ' A click 4 px left of the box misses it, so the check stays on.
        clique(caixa - 4)
        Assert.True(folha.Checked)
    End Sub

    <Fact>
    Sub ArrayGenWorksLikeAScriptArray()
        Dim l As New ArrayGen(Of String)
        l.push("b")
        l.push("c")
        l.unshift("a")
        ' Before the splice the list is a, b, c. Removing one item at 2 returns {c}, and x and y
        ' are inserted in its place.
        Assert.Equal({"c"}, l.splice(2, 1, "x", "y").ToArray())
        Assert.Equal({"a", "b", "x", "y"}, l.ToArray())
        ' A negative start counts from the end, so -2 takes the last two items.
        Assert.Equal({"x", "y"}, l.slice(-2).ToArray())
        Assert.Equal("y", l.pop())
        Assert.Equal(3, l.length())
    End Sub

    <Fact>
    Sub PopRemovesTheLastOfEqualItems()
        Dim l As New ArrayGen(Of String)
        l.AddRange({"x", "y", "x"})
        ' Both ends hold "x", and the one removed must be the last, leaving x, y.
        Assert.Equal("x", l.pop())
        Assert.Equal({"x", "y"}, l.ToArray())
    End Sub

    <Fact>
    Sub RedBlackTreeKeepsSortOrderAndBalance()
        Dim arvore As New RBTree
        Dim nos = Enumerable.Range(0, 20).Select(Function(i) New RBTree()).ToList()
        ' Each node is inserted as its predecessor's successor, so in-order traversal must follow
        ' the list order.
        arvore.rbInsertSuccessor(Nothing, nos(0))
        For i = 1 To 19
            arvore.rbInsertSuccessor(nos(i - 1), nos(i))
        Next
        arvore.rbRemoveNode(nos(5))
        ' Removing the sixth node from both the tree and the list keeps the two comparable.
        nos.RemoveAt(5)
        Dim ordem As New List(Of RBTree)
        Dim n = arvore.getFirst(arvore.root)
        While n IsNot Nothing
            ordem.Add(n)
            n = n.rbNext
        End While
        Assert.Equal(nos, ordem)
        Assert.Same(nos.Last, arvore.getLast(arvore.root))
        Assert.False(arvore.root.rbRed)
        ' Every path from the root to a leaf holds the same number of black nodes.
        Dim pretos As Func(Of RBTree, Integer) = Function(no) If(no Is Nothing, 1, Math.Max(pretos(no.rbLeft), pretos(no.rbRight)) + If(no.rbRed, 0, 1))
        Dim minimo As Func(Of RBTree, Integer) = Function(no) If(no Is Nothing, 1, Math.Min(minimo(no.rbLeft), minimo(no.rbRight)) + If(no.rbRed, 0, 1))
        ' If the longest and shortest black counts agree, every path has the same black height.
        Assert.Equal(pretos(arvore.root), minimo(arvore.root))
    End Sub

End Class
