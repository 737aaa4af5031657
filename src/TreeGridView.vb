' Shows a tree of TreeCell2 nodes inside a DataGridView2, drawn in the column named by
' TreeColumnName, with the root nodes held in a TreeGridNodeCollection created at the end of the
' constructor. Row and key lookups, SelectedNode and the node walks all reach cells through
' TreeColumn, so that name must match a column whose cells are TreeCell2. doEvents turns an Evt
' value into one of six custom events, and each event stores a single handler. The SelectedNode
' setter expands ancestors before selecting and scrolling to a row.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class TreeGridView
    Inherits DataGridView2

    Private _Nodes As TreeGridNodeCollection
    Public Property Nodes() As TreeGridNodeCollection
        Get
            Return _Nodes
        End Get
        Set(ByVal value As TreeGridNodeCollection)
            _Nodes = value
        End Set
    End Property
    Private _Indent As Integer
    Public Property Indent() As Integer
        Get
            Return _Indent
        End Get
        Set(ByVal value As Integer)
            _Indent = value
        End Set
    End Property
    Private _ImageList As ImageList
    Public Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal value As ImageList)
            _ImageList = value
        End Set
    End Property
    Private _SelectedImageKey As String
    Public Property SelectedImageKey() As String
        Get
            Return _SelectedImageKey
        End Get
        Set(ByVal value As String)
            _SelectedImageKey = value
        End Set
    End Property
    Private _CheckBoxes As Boolean
    Public Property CheckBoxes() As Boolean
        Get
            Return _CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            _CheckBoxes = value
        End Set
    End Property
    Private _ImageKey As String
    Public Property ImageKey() As String
        Get
            Return _ImageKey
        End Get
        Set(ByVal value As String)
            _ImageKey = value
        End Set
    End Property
    Private _TreeColumnName As String
    Public Property TreeColumnName() As String
        Get
            Return _TreeColumnName
        End Get
        Set(ByVal value As String)
            _TreeColumnName = value
        End Set
    End Property

    ''' <summary>
    ''' Gives Nothing when the grid has no columns, and also when TreeColumnName matches no column,
    ''' since the collection's string indexer returns Nothing for an unknown name.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property TreeColumn() As DataGridViewColumn
        Get
            If Me.ColumnCount = 0 Then Return Nothing
            Return Columns(Me.TreeColumnName)
        End Get
    End Property

#Region "Eventos"
    Public Delegate Sub MyDelegate(ByVal cell As TreeCell2)

    ''' <summary>
    ''' One slot per event, each holding at most one handler rather than a combined delegate list.
    ''' </summary>
    Private MyEventHandlerAfterCheck As MyDelegate
    Private MyEventHandlerBeforeExpand As MyDelegate
    Private MyEventHandlerAfterExpand As MyDelegate
    Private MyEventHandlerAfterCollapse As MyDelegate
    Private MyEventHandlerBeforeCollapse As MyDelegate
    Private MyEventHandlerBeforeCheck As MyDelegate

    ''' <summary>
    ''' AddHandler overwrites the slot, so a second subscriber replaces the first instead of joining
    ''' it, and RemoveHandler clears the slot whatever handler is passed; the other five events
    ''' follow the same rules.
    ''' </summary>
    Public Custom Event AfterCheck As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterCheck = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterCheck = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerAfterCheck IsNot Nothing Then MyEventHandlerAfterCheck.Invoke(cell)
        End RaiseEvent
    End Event

    Public Custom Event BeforeExpand As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeExpand = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeExpand = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerBeforeExpand IsNot Nothing Then MyEventHandlerBeforeExpand.Invoke(cell)
        End RaiseEvent
    End Event

    Public Custom Event AfterExpand As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterExpand = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterExpand = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerAfterExpand IsNot Nothing Then MyEventHandlerAfterExpand.Invoke(cell)
        End RaiseEvent
    End Event

    Public Custom Event AfterCollapse As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterCollapse = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerAfterCollapse = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerAfterCollapse IsNot Nothing Then MyEventHandlerAfterCollapse.Invoke(cell)
        End RaiseEvent
    End Event

    Public Custom Event BeforeCollapse As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeCollapse = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeCollapse = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerBeforeCollapse IsNot Nothing Then MyEventHandlerBeforeCollapse.Invoke(cell)
        End RaiseEvent
    End Event

    Public Custom Event BeforeCheck As MyDelegate
        AddHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeCheck = value
        End AddHandler
        RemoveHandler(ByVal value As MyDelegate)
            MyEventHandlerBeforeCheck = Nothing
        End RemoveHandler
        RaiseEvent(ByVal cell As TreeCell2)
            If MyEventHandlerBeforeCheck IsNot Nothing Then MyEventHandlerBeforeCheck.Invoke(cell)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raises the event that e names. Unlisted values do nothing.
    ''' </summary>
    Public Sub doEvents(ByVal cell As TreeCell2, ByVal e As Evt)
        Select Case e
            Case Evt.AfterCheck
                RaiseEvent AfterCheck(cell)
            Case Evt.AfterCollapse
                RaiseEvent AfterCollapse(cell)
            Case Evt.AfterExpand
                RaiseEvent AfterExpand(cell)
            Case Evt.BeforeCollapse
                RaiseEvent BeforeCollapse(cell)
            Case Evt.BeforeExpand
                RaiseEvent BeforeExpand(cell)
            Case Evt.BeforeCheck
                RaiseEvent BeforeCheck(cell)
        End Select
    End Sub
#End Region
    Public Sub New()
        MyBase.New()
        Indent = 20
        CheckBoxes = False
        ' Rows cannot be added or deleted from the grid's own UI, leaving row changes to code.
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.DoubleBuffered = True
        Me.BackgroundColor = System.Windows.Forms.Control.DefaultBackColor

        ' Double buffering is set both through the DoubleBuffered property and through SetStyle;
        ' with UserPaint and AllPaintingInWmPaint the control paints itself and skips separate
        ' background erasing, which cuts flicker.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' Grid lines take the system window colour, the usual default cell background, so they
        ' blend into unstyled cells.
        Me.GridColor = System.Drawing.SystemColors.Window

        Nodes = New TreeGridNodeCollection(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The implicit conversion to TreeCell2 throws InvalidCastException if the tree column's cell
    ''' is another type, and a Nothing TreeColumn throws before that.
    ''' </summary>
    Public Function TCelAt(ByVal rowIndex As Integer) As TreeCell2
        Return Me(TreeColumn.Index, rowIndex)
    End Function

    ''' <summary>
    ''' Linear scan from the first row: the first tree cell whose Key equals Key is returned, and
    ''' Nothing comes back when no row matches.
    ''' </summary>
    Public Function TCelAt(ByVal Key As String) As TreeCell2
        For Each lin As DataGridViewRow In Rows
            If CType(Me(TreeColumn.Index, lin.Index), TreeCell2).Key = Key Then Return CType(Me(TreeColumn.Index, lin.Index), TreeCell2)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Handling DataError at all stops DataGridView from showing its default error dialog; the
    ''' empty body drops the error.
    ''' </summary>
    Private Sub Me_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles Me.DataError

    End Sub
    Public Sub ExpandAll()
        ' One SuspendLayout/ResumeLayout pair covers the whole walk over root nodes, whose own
        ' _No_Suspend methods are called inside it.
        Me.SuspendLayout()
        For Each tc As TreeCell2 In Nodes
            tc.ExpandAll_No_Suspend()
        Next
        Me.ResumeLayout()
    End Sub
    Public Sub Collapse(ByVal ignorechild As Boolean)
        ' ignorechild is passed unchanged to each root node.
        Me.SuspendLayout()
        For Each tc As TreeCell2 In Nodes
            tc.Collapse_No_Suspend(ignorechild)
        Next
        Me.ResumeLayout()
    End Sub

    Public Property SelectedNode() As TreeCell2
        Get

            ' Any failure, such as no current cell, a missing tree column or a cell that is not
            ' TreeCell2, gives Nothing instead of an exception.
            Try
                Return Me(TreeColumn.Index, CurrentCell.RowIndex)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As TreeCell2)
            ' Every row is deselected in turn; only the row whose index equals value.RowIndex is
            ' selected again, and a Nothing value just clears the selection.
            For Each lin As DataGridViewRow In Rows
                lin.Selected = False
                If Not value Is Nothing AndAlso lin.Index = value.RowIndex Then
                    ' Expands the ancestors of this row's tree cell, nearest parent first, up to
                    ' the root, before the row is made current.
                    Dim p As TreeCell2 = TCelAt(lin.Index).Parent
                    Do While Not p Is Nothing
                        p.Expand()
                        p = p.Parent
                    Loop
                    ' Setting CurrentCell or FirstDisplayedScrollingRowIndex throws
                    ' InvalidOperationException when the grid cannot show that row, for example
                    ' when the row is not visible.
                    Try
                        CurrentCell = value
                        FirstDisplayedScrollingRowIndex = value.RowIndex
                        lin.Selected = True
                    Catch
                        ' On failure the same three steps are retried when the containing form
                        ' raises Load, with value and lin captured by the lambda; without a form
                        ' the selection is dropped.
                        Dim f As Form = Me.FindForm
                        If Not f Is Nothing Then
                            AddHandler f.Load, Sub()
                                                   CurrentCell = value
                                                   FirstDisplayedScrollingRowIndex = value.RowIndex
                                                   lin.Selected = True
                                               End Sub
                        End If
                    End Try
                End If
            Next
        End Set
    End Property
End Class
