''' <summary>
''' Keeps the ordered child nodes of one TreeCell2, or the top-level nodes when the owner is
''' Nothing, in two parallel lists of nodes and keys that share indices. Add inserts the new node's
''' row directly after the owner's last descendant, so each subtree stays a contiguous run of rows
''' under its parent, and sets the row's visibility from the owner's expanded state. Remove deletes
''' the rows of a node's whole subtree before dropping it from both lists, and enumeration walks the
''' live node list.
''' </summary>
Public Class TreeGridNodeCollection
    Implements ICollection(Of TreeCell2)
    Private _Col As New List(Of TreeCell2)
    Private _Keys As New List(Of String)
    Private _Treecell As TreeCell2
    Private _TreeGridview As TreeGridView

    Public Sub New(Treecell As TreeCell2)
        _Treecell = Treecell
        ' Reads the grid from the cell, which is Nothing until that cell sits in a grid; the other
        ' constructor takes the grid directly.
        _TreeGridview = Treecell.TreeGridView
    End Sub
    Public Sub New(TreeGridview_ As TreeGridView, Treecell As TreeCell2)
        _TreeGridview = TreeGridview_
        _Treecell = Treecell
    End Sub
    Default Public Property Item(key As String) As TreeCell2
        Get
            Try
                ' A missing key gives IndexOf -1, the lookup throws, and Nothing is returned; with
                ' duplicate keys the first match wins.
                Return _Col(_Keys.IndexOf(key))
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As TreeCell2)
            Dim i = _Keys.IndexOf(key)
            ' Replaces the node at that key's position and adopts the new node's key, keeping both
            ' lists aligned.
            _Keys(i) = value.Key
            _Col(i) = value
        End Set
    End Property
    Default Public Property Item(Index As Integer) As TreeCell2
        Get
            Try
                ' Out-of-range indices return Nothing instead of throwing.
                Return _Col(Index)
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As TreeCell2)
            _Keys(Index) = value.Key
            _Col(Index) = value
        End Set
    End Property

    Public Sub Add(item As TreeCell2) Implements ICollection(Of TreeCell2).Add
        If Not _TreeGridview.Columns.Contains(_TreeGridview.TreeColumn) Then
            Throw New Exception("Sem TreeColumn")
        End If
        _TreeGridview.SuspendLayout()

        Dim at As Integer
        If _Treecell Is Nothing Then
            at = _TreeGridview.RowCount
        Else
            Dim newap = _Treecell
            ' Following Last down to a leaf finds the final row of the owner's subtree: an owner
            ' at row 3 whose last child is row 4, with its own last child at row 5, puts the new
            ' row at 6. This runs before item joins _Col, since Last would otherwise be the new,
            ' unplaced node.
            While newap.Nodes.Count > 0
                newap = newap.Nodes.Last
            End While
            at = newap.RowIndex + 1
        End If

        _TreeGridview.Rows.Insert(at, 1)
        _Col.Add(item)
        _Keys.Add(item.Key)
        ' Puts the node itself into the inserted row's tree column, which is what ties the cell to
        ' this grid.
        _TreeGridview(_TreeGridview.TreeColumn.Index, at) = item
        ' Top-level rows are always shown; a child row shows only when its owner is expanded and
        ' its row visible.
        _TreeGridview.Rows(at).Visible = (_Treecell Is Nothing) OrElse (_Treecell.isExpanded And _Treecell.Visible)

        If _TreeGridview.ImageList IsNot Nothing Then _TreeGridview.Rows(at).Height = _TreeGridview.ImageList.ImageSize.Height
        _TreeGridview.ResumeLayout()
    End Sub
    Public Function Add(text As String) As TreeCell2
        Dim i = 0
        ' Picks the smallest unused non-negative number as key: with keys "0", "1" and "3" the new
        ' key is "2".
        While _Keys.Contains(i.ToString)
            i += 1
        End While
        Dim r = New TreeCell2(_TreeGridview, _Treecell, text, i.ToString)
        Add(r)
        Return r
    End Function
    Public Function Add(key As String, text As String) As TreeCell2
        Dim t = New TreeCell2(_TreeGridview, _Treecell, text, key)
        Add(t)
        Return t
    End Function
    Public Function Add(text As String, ImageIndex As Integer) As TreeCell2
        Dim r = Add(text)
        ' Set after insertion because ImageIndex reads the node's grid ImageList.
        r.ImageIndex = ImageIndex
        Return r
    End Function
    Public Function Add(key As String, text As String, Imagekey As String) As TreeCell2
        Dim r = New TreeCell2(_TreeGridview, _Treecell, text, key)
        r.ImageKey = Imagekey
        Add(r)
        Return r
    End Function
    Public Function Add(key As String, text As String, Imagekey As String, SelectedImagekey As String) As TreeCell2
        Dim r = New TreeCell2(_TreeGridview, _Treecell, text, key)
        Add(r)
        r.ImageKey = Imagekey
        r.SelectedImageKey = SelectedImagekey
        Return r
    End Function
    Public Function ContainsKey(key As String) As Boolean
        Return _Keys.Contains(key)
    End Function
    Public Function Contains(item As TreeCell2) As Boolean Implements ICollection(Of TreeCell2).Contains
        Return _Col.Contains(item)
    End Function
    Public Sub CopyTo(array() As TreeCell2, arrayIndex As Integer) Implements ICollection(Of TreeCell2).CopyTo
        _Col.CopyTo(array, arrayIndex)
    End Sub
    Public ReadOnly Property Count As Integer Implements ICollection(Of TreeCell2).Count
        Get
            Return _Col.Count
        End Get
    End Property
    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of TreeCell2).IsReadOnly
        Get
            Return False
        End Get
    End Property
    Public Sub Clear() Implements ICollection(Of TreeCell2).Clear
        ' Removing from the end keeps the remaining indices valid during the loop.
        For i = _Col.Count - 1 To 0 Step -1
            Remove(_Col(i))
        Next
    End Sub
    Public Function Remove(item As TreeCell2) As Boolean Implements ICollection(Of TreeCell2).Remove
        _TreeGridview.SuspendLayout()
        ApagaLinhaRecursivo(item)
        Dim r = _Col.Remove(item)
        _Keys.Remove(item.Key)
        _TreeGridview.ResumeLayout()
        Return r
    End Function
    Private Sub ApagaLinhaRecursivo(no As TreeCell2)
        Dim tg = TryCast(no.DataGridView, TreeGridView)
        ' Children go last-first and before their parent, and RowIndex is read at each removal, so
        ' shifts from earlier deletions do not matter; cells outside a grid remove no rows.
        For i = no.Nodes.Count - 1 To 0 Step -1
            ApagaLinhaRecursivo(no.Nodes(i))
        Next
        If tg IsNot Nothing Then
            tg.Rows.RemoveAt(no.RowIndex)
        End If
    End Sub
    Public Function GetEnumerator() As IEnumerator(Of TreeCell2) Implements IEnumerable(Of TreeCell2).GetEnumerator
        Return New TreeGridNodeCollectionEnumerator(_Col)
    End Function
    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New TreeGridNodeCollectionEnumerator(_Col)
    End Function
    Public Function IndexOf(c As TreeCell2) As Integer
        Return _Col.IndexOf(c)
    End Function

End Class
Friend Class TreeGridNodeCollectionEnumerator
    Implements IEnumerator(Of TreeCell2), IDisposable
    ''' <summary>
    ''' Starts before the first item and MoveNext advances until the last index; it reads the
    ''' collection's own list, so changes made during enumeration show through.
    ''' </summary>
    Private Cursor As Integer = -1
    Private Col As List(Of TreeCell2)

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        If Cursor < Col.Count - 1 Then
            Cursor += 1
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        Cursor = -1
    End Sub
    Public Sub New(_col As List(Of TreeCell2))
        Col = _col
    End Sub
    Private ReadOnly Property CurrentItem As TreeCell2 Implements IEnumerator(Of TreeCell2).Current
        Get
            Return Col(Cursor)
        End Get
    End Property

    Public ReadOnly Property Current As Object Implements IEnumerator.Current
        Get
            Return Col(Cursor)
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Para detectar chamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
