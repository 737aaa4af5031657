' A DataGridView cell and column that let a cell hold one value, or an array of values, picked
' from a list. The list is either the loose Items of a ListBox or the rows of a DataSource table.
' Each cell setting (ObjTipo, Items, DataSource, ValueMember, DisplayMember, MultiSelect) is
' resolved in a fixed order between the cell's own private ListBox or field, the owning
' DatagridviewSelObjColumn and, for ObjTipo and DataSource, the row's bound ItemObj keyed by the
' column's DataPropertyName. Values pass through ParseMulti, are shown as comma-joined display
' texts by GetFormattedValue, are coerced to list entries by the Value setter, and are copied into
' a SelectObjEditorControl when editing starts.
Imports System.ComponentModel
Imports NORDERO

Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridViewCell
Imports System.Drawing.Imaging
Public Class DatagridviewSelObjComboBoxCell
    Inherits CyretiaCel

    ''' <summary>
    ''' Used only as storage for this cell's own list settings, so a cell can carry a list apart
    ''' from its column.
    ''' </summary>
    Private _ListBox As New ListBox
    ''' <summary>
    ''' Stays NaoDefinido until set, which lets the ObjTipo getter fall back to the column and then
    ''' to the bound row.
    ''' </summary>
    Private _ObjTipo As ObjTipo = cyretia.Utils5.ObjTipo.NaoDefinido
    Private _imagem As Bitmap

    ''' <summary>
    ''' The order is: a value set on this cell; else the column's ObjTipo, if the column is a
    ''' DatagridviewSelObjColumn and its value is not NaoDefinido; else the bound ItemObj's ObjTipos
    ''' entry for this column's DataPropertyName; else NaoDefinido. Assigning to the property name
    ''' inside the getter sets the return value in VB; it does not call the setter.
    ''' </summary>
    Public Property ObjTipo As ObjTipo
        Get
            If _ObjTipo <> cyretia.Utils5.ObjTipo.NaoDefinido Then
                ObjTipo = _ObjTipo
            Else
                Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
                If col IsNot Nothing AndAlso col.ObjTipo <> cyretia.Utils5.ObjTipo.NaoDefinido Then
                    ObjTipo = col.ObjTipo
                Else
                    Dim t = TryCast(OwningRow.DataBoundItem, ItemObj)
                    If t IsNot Nothing AndAlso t.ObjTipos(OwningColumn.DataPropertyName) <> cyretia.Utils5.ObjTipo.NaoDefinido Then
                        ObjTipo = CType(t.ObjTipos(OwningColumn.DataPropertyName), cyretia.Utils5.ObjTipo)
                    Else
                        ObjTipo = cyretia.Utils5.ObjTipo.NaoDefinido
                    End If
                End If
            End If
        End Get
        Set(value As ObjTipo)
            _ObjTipo = value
        End Set
    End Property

    ''' <summary>
    ''' Whenever the owning column is a DatagridviewSelObjColumn, the column's items win, so items
    ''' added to the cell's own ListBox are not returned.
    ''' </summary>
    Public ReadOnly Property Items As ListBox.ObjectCollection
        Get
            Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
            If col IsNot Nothing Then
                Items = col.Items
            Else
                Items = _ListBox.Items
            End If
        End Get

    End Property
    ''' <summary>
    ''' Unlike Items, a DataSource set on the cell wins over the column's. The column's in turn wins
    ''' over the bound ItemObj's DataSources entry for this column.
    ''' </summary>
    Public Property DataSource As Object
        Get
            If _ListBox.DataSource IsNot Nothing Then
                DataSource = _ListBox.DataSource
            Else
                Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
                If col IsNot Nothing AndAlso col.DataSource IsNot Nothing Then
                    DataSource = col.DataSource
                Else
                    Dim t = TryCast(OwningRow.DataBoundItem, ItemObj)
                    If t IsNot Nothing AndAlso t.DataSources(OwningColumn.DataPropertyName) IsNot Nothing Then
                        DataSource = t.DataSources(OwningColumn.DataPropertyName)
                    Else
                        DataSource = Nothing
                    End If
                End If
            End If
        End Get
        Set(value As Object)
            _ListBox.DataSource = value

        End Set
    End Property
    ''' <summary>
    ''' An empty or Nothing ValueMember on the cell defers to the column. Outside such a column the
    ''' result is Nothing.
    ''' </summary>
    Public Property ValueMember As String
        Get
            If _ListBox.ValueMember <> Nothing And _ListBox.ValueMember <> "" Then
                ValueMember = _ListBox.ValueMember
            Else
                Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
                If col Is Nothing Then
                    ValueMember = Nothing
                Else
                    ValueMember = col.ValueMember
                End If
            End If
        End Get
        Set(value As String)
            _ListBox.ValueMember = value
        End Set
    End Property
    ''' <summary>
    ''' In VB, comparing a String with Nothing through &lt;&gt; treats Nothing as an empty string,
    ''' so an empty DisplayMember also defers to the column.
    ''' </summary>
    Public Property DisplayMember As String
        Get
            If _ListBox.DisplayMember <> Nothing Then
                DisplayMember = _ListBox.DisplayMember
            Else

                Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
                If col Is Nothing Then
                    DisplayMember = Nothing
                Else
                    DisplayMember = col.DisplayMember
                End If
            End If
        End Get
        Set(value As String)
            _ListBox.DisplayMember = value
        End Set
    End Property

    ''' <summary>
    ''' The column decides whether the cell holds one value or an array. The cell's own
    ''' SelectionMode counts only outside such a column, and MultiExtended is the only mode read as
    ''' multi-select.
    ''' </summary>
    Public Property MultiSelect As Boolean
        Get
            Dim col = TryCast(OwningColumn, DatagridviewSelObjColumn)
            If col IsNot Nothing Then
                MultiSelect = col.MultiSelect
            Else
                MultiSelect = _ListBox.SelectionMode = SelectionMode.MultiExtended
            End If
        End Get
        Set(value As Boolean)
            _ListBox.SelectionMode = If(value, SelectionMode.MultiExtended, SelectionMode.One)
        End Set
    End Property
    ''' <summary>
    ''' Hands back whatever the editing control supplied, with no conversion through either
    ''' converter.
    ''' </summary>
    Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
        Return formattedValue
    End Function
    ''' <summary>
    ''' With ObjTipo NaoDefinido the cell is painted as a plain text cell. Otherwise the left
    ''' padding grows by _larguraExtras so the text starts after the icon. With height 24 and
    ''' _larguraExtras 16, the icon top is cell top + 4 + 2 = 6.
    ''' </summary>
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        ' The padding is widened before MyBase.Paint so the text is laid out after the icon. The
        ' icon is drawn afterwards so the painted background does not cover it. The Using block
        ' disposes the bitmap once it is drawn.
        If ObjTipo <> cyretia.Utils5.ObjTipo.NaoDefinido Then
            Using bit = CType(GERAL.GetImage(ObjTipo), Bitmap)
                If bit IsNot Nothing Then cellStyle.Padding = New Padding(cellStyle.Padding.Left + _larguraExtras, cellStyle.Padding.Top, cellStyle.Padding.Right, cellStyle.Padding.Bottom)
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                If bit IsNot Nothing Then graphics.DrawImage(GERAL.GetNearestNeighbor(bit), cellBounds.Left + 2, cellBounds.Top + CInt((cellBounds.Height - _larguraExtras) / 2) + 2)
            End Using
        Else
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        End If

    End Sub


    ''' <summary>
    ''' Under MultiSelect, a single non-array value is wrapped in a one-element Object array, so
    ''' callers can enumerate it; for example, 5 becomes {5}. Nothing and existing Object() arrays
    ''' pass through unchanged, and so does every value when MultiSelect is off.
    ''' </summary>
    Private Function ParseMulti(value As Object) As Object
        If MultiSelect Then
            If value IsNot Nothing AndAlso TypeOf value IsNot Object() Then Return {value}
        End If
        Return value

    End Function
    ''' <summary>
    ''' Builds the display text in two steps. First the wanted values are collected into t. Then
    ''' either Items is walked (entries compared directly and shown with CStr) or the DataSource
    ''' rows are walked (compared on ValueMember, shown with DisplayMember). Matches are joined with
    ''' commas in list order, and values not in the list are dropped. For example, the value {3,2}
    ''' against rows (1,A),(2,B),(3,C) gives "B,C".
    ''' </summary>
    Protected Overrides Function GetFormattedValue(ByVal value As Object, _
    ByVal rowIndex As Integer, _
    ByRef cellStyle As DataGridViewCellStyle, _
    ByVal valueTypeConverter As TypeConverter, _
    ByVal formattedValueTypeConverter As TypeConverter, _
    ByVal context As DataGridViewDataErrorContexts) As _
        Object
        ' Nothing shows as an empty string, before any list lookup.
        If value Is Nothing Then Return ""
        value = ParseMulti(value)
        Try
            ' A galrivioObjectId shows its Nome. Any other value falls through to the list lookup
            ' below.
            If Not MultiSelect Then Return CType(value, galrivioObjectId).Nome
        Catch
        End Try


        Dim t As New List(Of Object)
        If MultiSelect Then
            For Each r In CType(value, IEnumerable)
                t.Add(r)
            Next
        Else
            t.Add(value)
        End If
        ' When the cell resolves no DataSource, the lookup uses the ItemObj bound to the row at
        ' rowIndex, taken from the grid's Rows rather than OwningRow.
        Dim dt As Object = DataSource
        If DataSource Is Nothing Then
            Dim row = TryCast(DataGridView.Rows(rowIndex).DataBoundItem, ItemObj)
            If row IsNot Nothing Then dt = row.DataSources(OwningColumn.DataPropertyName)
        End If
        Dim l As New List(Of String)
        If dt Is Nothing Then
            For Each c In Items
                If t.Contains(c) Then l.Add(CStr(c))
            Next
        Else
            ' dt is typed Object, so Rows and the column indexers are late-bound. The source must
            ' expose rows that can be indexed by the ValueMember and DisplayMember names.
            For Each c In dt.Rows
                If t.Contains(c(ValueMember)) Then l.Add(c(DisplayMember))
            Next
        End If

        Return String.Join(",", l.ToArray)
    End Function
    ''' <summary>
    ''' Sizes the editing panel to the cell's width, with one cell height per list entry, capped at
    ''' five entries and at the grid's height. For example, 8 items, 22-pixel rows and a 300-pixel
    ''' grid give min(5*22, 300) = 110. An empty list gives height 0.
    ''' </summary>
    Public Overrides Function PositionEditingPanel(cellBounds As Rectangle, cellClip As Rectangle, cellStyle As DataGridViewCellStyle, singleVerticalBorderAdded As Boolean, singleHorizontalBorderAdded As Boolean, isFirstDisplayedColumn As Boolean, isFirstDisplayedRow As Boolean) As Rectangle

        cellClip.Width = cellBounds.Width
        Dim nitens = If(DataSource Is Nothing, Items.Count, DataSource.rows.count)
        Dim h = Math.Min(Math.Min(nitens, 5) * cellBounds.Height, DataGridView.Bounds.Height)
        cellBounds.Height = h
        cellClip.Height = h

        Return MyBase.PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow)
    End Function
    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(SelectObjEditorControl)
        End Get
    End Property

    ''' <summary>
    ''' Copies ObjTipo, Helper and the resolved list settings into the editing control. The
    ''' formatted value is set last, once the list and MultiSelect are in place.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)


        Dim ctl As SelectObjEditorControl = TryCast(DataGridView.EditingControl, SelectObjEditorControl)
        ctl.ObjTipo = ObjTipo
        ctl.Helper = Helper


        ' With no DataSource, the control's list is cleared and refilled from Items each time,
        ' because the grid reuses one editing control across cells of the same EditType.
        If DataSource Is Nothing Then
            ctl.DataSource = Nothing
            ctl.Items.Clear()
            For Each c In Items
                ctl.Items.Add(c)
            Next
        Else
            ctl.DataSource = DataSource
            ctl.ValueMember = ValueMember
            ctl.DisplayMember = DisplayMember
        End If

        ctl.MultiSelect = MultiSelect

        ' Value here is this class's Overloads Value, so under MultiSelect a single stored value
        ' arrives already wrapped in an array.
        ctl.EditingControlFormattedValue = Value

    End Sub


    ''' <summary>
    ''' Reading wraps through ParseMulti; writing coerces the value to entries in the list. With an
    ''' empty list the value is stored as given. Nothing selects the first entry. Under MultiSelect
    ''' only values found in the list are kept, and an empty result falls back to the first entry. A
    ''' single value not in the list is replaced by the first entry. For example, with list {1,2,3}
    ''' under MultiSelect, {2,9} stores {2} and {9} stores {1}.
    ''' </summary>
    Public Overloads Property Value As Object
        Get
            Return ParseMulti(MyBase.Value)
        End Get

        Set(value As Object)
            ' The CType to DataTable means this setter handles only a DataTable DataSource, or
            ' none.
            Dim dt As DataTable = CType(DataSource, DataTable)
            value = ParseMulti(value)
            Dim a As New List(Of Object)
            If dt Is Nothing Then
                For Each r In Items
                    a.Add(r)
                Next
            Else
                For Each r In dt.Rows
                    a.Add(r(ValueMember))
                Next
            End If

            If a.Count = 0 Then
                MyBase.Value = value
            Else
                If value Is Nothing Then
                    MyBase.Value = If(MultiSelect, {a.First}, a.First)
                Else
                    If MultiSelect Then
                        Dim l As New List(Of Object)
                        For Each rr In CType(value, IEnumerable)
                            If a.Contains(rr) Then l.Add(rr)
                        Next
                        MyBase.Value = If(l.Count > 0, l.ToArray, {a.First})
                    Else
                        If a.Contains(value) Then
                            MyBase.Value = value
                        Else
                            MyBase.Value = a.First
                        End If

                    End If

                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Reverses GetFormattedValue. Under MultiSelect the text is split on commas, and each part is
    ''' matched against an item's ToString or the row's DisplayMember text. Matches come back as
    ''' items or ValueMember values, in list order. Parts are not trimmed, so "B, C" matches only B.
    ''' No match gives Nothing; otherwise the result is an array under MultiSelect, or else the
    ''' first match.
    ''' </summary>
    Public Function GetValueByDisplayName(displayedValue As String) As Object
        Dim values() As String = If(MultiSelect, displayedValue.Split(","c), {displayedValue})
        Dim l As New List(Of Object)
        If DataSource Is Nothing Then
            For Each c In Items
                If values.Contains(c.ToString) Then l.Add(c)
            Next
        Else

            For Each c In DataSource.Rows
                If values.Contains(CStr(c(DisplayMember))) Then l.Add(c(ValueMember))
            Next
        End If
        If l.Count = 0 Then
            Return Nothing
        ElseIf MultiSelect Then
            Return l.ToArray
        Else
            Return l(0)
        End If
    End Function
    ''' <summary>
    ''' The result goes through the Value setter, so a text that matches nothing becomes Nothing
    ''' there and then selects the first list entry.
    ''' </summary>
    Public Sub SetValueByDysplayName(displayedValue As String)
        Value = GetValueByDisplayName(displayedValue)
    End Sub


End Class
''' <summary>
''' Holds list settings shared by every cell of the column in a private ListBox. Cells consult these
''' ahead of, or instead of, their own settings, depending on the property.
''' </summary>
Public Class DatagridviewSelObjColumn
    Inherits CyretiaCol


    Private _ListBox As New ListBox

    Public Property DataSource As Object
        Get
            Return _ListBox.DataSource
        End Get
        Set(value As Object)
            _ListBox.DataSource = value
        End Set
    End Property
    Public Property ValueMember As String
        Get
            Return _ListBox.ValueMember
        End Get
        Set(value As String)
            _ListBox.ValueMember = value
        End Set
    End Property
    Public Property DisplayMember As String
        Get
            Return _ListBox.DisplayMember
        End Get
        Set(value As String)
            _ListBox.DisplayMember = value
        End Set
    End Property

    Public Function Items() As ListBox.ObjectCollection
        Return _ListBox.Items
    End Function
    Public Property MultiSelect As Boolean
        Get
            Return _ListBox.SelectionMode = SelectionMode.MultiExtended
        End Get
        Set(value As Boolean)
            _ListBox.SelectionMode = If(value, SelectionMode.MultiExtended, SelectionMode.One)
        End Set
    End Property
    ''' <summary>
    ''' Left at NaoDefinido, the cell's ObjTipo getter falls through to the bound row's ObjTipos.
    ''' </summary>
    Public ObjTipo As ObjTipo = cyretia.Utils5.ObjTipo.NaoDefinido
    Public Sub New()
        ' Cells the grid adds to this column are cloned from this template.
        CellTemplate = New DatagridviewSelObjComboBoxCell
    End Sub
End Class
