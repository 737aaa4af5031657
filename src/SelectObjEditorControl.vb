''' <summary>
''' Hosts a list box and a picker button as the in-cell editor of a DataGridView, and exchanges the
''' cell value through EditingControlFormattedValue. In single-select mode the value is the selected
''' item, or its ValueMember column when a DataSource is bound. In multi-select mode it is an array
''' of such values. The setter rebuilds the selection with _processa cleared, so the
''' SelectedValueChanged handler stays quiet, and then marks the cell dirty once.
''' PrepareEditingControlForEdit reapplies the stored _valor each time editing starts. The button
''' hands the value to Helper.PickObject and then ends the edit.
''' </summary>
Public Class SelectObjEditorControl
    Inherits UserControl
    Implements IDataGridViewEditingControl

#Region "propriedades"
    ''' <summary>
    ''' False only while the formatted-value setter is changing the selection, so each SetSelected
    ''' call does not re-notify the grid.
    ''' </summary>
    Private _processa As Boolean = True
    ''' <summary>
    ''' Last value given to the formatted-value setter; PrepareEditingControlForEdit selects it
    ''' again.
    ''' </summary>
    Dim _valor As Object

    ''' <summary>
    ''' ObjTipo and Helper are passed to PickObject by the button, so Helper must be assigned before
    ''' the button is clicked.
    ''' </summary>
    Public ObjTipo As ObjTipo = ObjTipo.NaoDefinido
    Public Helper As CyreTiaHelper
#End Region

    Public ReadOnly Property Items As ListBox.ObjectCollection
        Get
            Return Listbox1.Items
        End Get
    End Property

    Public Property MultiSelect As Boolean
        Get
            ' Only MultiExtended counts as multi; a list box set to MultiSimple elsewhere reads as
            ' False here.
            Return Listbox1.SelectionMode = SelectionMode.MultiExtended
        End Get
        Set(value As Boolean)
            Listbox1.SelectionMode = If(value, SelectionMode.MultiExtended, SelectionMode.One)
        End Set
    End Property

    Public Property DataSource As Object
        Get
            Return Listbox1.DataSource
        End Get
        Set(value As Object)
            Listbox1.DataSource = value
        End Set
    End Property

    Public Property ValueMember As String
        Get
            Return Listbox1.ValueMember

        End Get
        Set(value As String)
            Listbox1.ValueMember = value
        End Set
    End Property

    Public Property DisplayMember As String
        Get
            Return Listbox1.DisplayMember
        End Get
        Set(value As String)
            Listbox1.DisplayMember = value
        End Set
    End Property

#Region "implementação do IDataGridViewEditingControl"

    ''' <summary>
    ''' Assigned by the grid; both the setter and the selection handler call NotifyCurrentCellDirty
    ''' on it, so it must be set before either runs.
    ''' </summary>
    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' An empty multi-selection returns an empty array, not Nothing.
            If MultiSelect Then
                Dim tmp As New List(Of Object)
                For Each Item In Listbox1.SelectedItems
                    ' With a DataSource each item is indexed late-bound by the ValueMember column
                    ' name, e.g. a DataRowView.
                    tmp.Add(If(DataSource Is Nothing, Item, Item(ValueMember)))
                Next
                Return tmp.ToArray
            End If
            Return If(Listbox1.SelectedItem Is Nothing,
                                Nothing,
                                If(DataSource Is Nothing, Listbox1.SelectedItem, Listbox1.SelectedItem(ValueMember)))
        End Get
        Set(value As Object)
            _processa = False
            _valor = value
            ' Clearing first means values not found in the list leave nothing selected.
            Listbox1.ClearSelected()
            If value IsNot Nothing Then
                If Me.MultiSelect Then
                    Dim values As New List(Of Object)
                    ' In multi-select mode value must be enumerable.
                    For Each i In CType(value, IEnumerable)
                        values.Add(i)
                    Next
                    'seleciona o item caso contido em values
                    For n = 0 To Listbox1.Items.Count - 1
                        ' Contains compares with Equals, so a boxed Integer 5 does not match a
                        ' Long 5 column value.
                        Dim itemSelect = values.Contains(If(DataSource Is Nothing, Listbox1.Items(n), Listbox1.Items(n)(ValueMember)))
                        Listbox1.SetSelected(n, itemSelect)
                    Next
                Else
                    If DataSource Is Nothing Then
                        Listbox1.SelectedItem = value
                    Else
                        ' Stays Nothing when no row matches, which clears the single selection.
                        Dim dr As DataRowView = Nothing
                        'value é o ValueMember de um DataSource
                        For Each itm As DataRowView In Listbox1.Items
                            ' The loop does not stop at the first match, so the last matching row
                            ' is selected.
                            If itm(ValueMember) = value Then dr = itm
                        Next
                        Listbox1.SelectedItem = dr
                    End If
                End If
            End If
            ' The cell is marked changed even when value is Nothing.
            EditingControlValueChanged = True
            EditingControlDataGridView.NotifyCurrentCellDirty(True)

            _processa = True
        End Set
    End Property
    Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Listbox1.Font = dataGridViewCellStyle.Font
        Listbox1.BackColor = dataGridViewCellStyle.BackColor
    End Sub
    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
    ''' <summary>
    ''' Returning True for every key keeps arrow keys inside the list box instead of moving the
    ''' grid's current cell.
    ''' </summary>
    Public Function EditingControlWantsInputKey(keyData As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        'certificar que retorna true p teclas direcionais em lookupcoumn
        Return True
    End Function
    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property
    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function
    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        Listbox1.Focus()
        ' Reapplies _valor because focusing and re-binding can lose the selection made when the
        ' cell value was first set.
        EditingControlFormattedValue = _valor

    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return True
        End Get
    End Property


    Private Sub btGetValor_Click(sender As Object, e As EventArgs) Handles btGetValor.Click
        'entrada:apresent. de tela p definr valor na célula
        Helper.PickObject(ObjTipo, MultiSelect, EditingControlFormattedValue)
        ' Commits whatever the control holds after the picker returns.
        EditingControlDataGridView.EndEdit()
    End Sub

    Private Sub Listbox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles Listbox1.DrawItem
        'https://msdn.microsoft.com/en-us/library/system.windows.forms.listbox%28v=vs.110%29.aspx
        'desenhando item conforme DisplayMember
        e.DrawBackground()
        ' Index is -1 for an empty list, so nothing is drawn. The text is always black, whatever
        ' the cell style.
        If e.Index >= 0 Then e.Graphics.DrawString(If(Listbox1.DataSource Is Nothing,
                                    Listbox1.Items(e.Index).ToString,
                                    Listbox1.Items(e.Index)(DisplayMember)),
                                e.Font, Brushes.Black, e.Bounds.Location)
        e.DrawFocusRectangle()
    End Sub


    Private Sub Listbox1_SelectedvalueChanged(sender As Object, e As EventArgs) Handles Listbox1.SelectedValueChanged
        'https://msdn.microsoft.com/en-us/library/system.windows.forms.idatagridvieweditingcontrol.editingcontrolvaluechanged(v=vs.110).aspx
        '"Setting the EditingControlValueChanged property to true commits the new value to the current cell before exiting edit mode and applying the new and return to display mode."
        If _processa Then
            EditingControlValueChanged = True
            EditingControlDataGridView.NotifyCurrentCellDirty(True)
        End If
    End Sub

#End Region

End Class
