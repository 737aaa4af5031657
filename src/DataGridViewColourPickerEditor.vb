' Serves as the in-cell editor for colour cells, which the grid hosts through
' IDataGridViewEditingControl. The grid reads the chosen colour's name as the formatted value and
' is told the cell is dirty whenever the selection changes. The cell sets the editor's starting
' selection from the formatted value by name. Values therefore travel between grid and editor only
' as colour names.
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Represents the editing control for colour cells.
''' </summary>
Public Class DataGridViewColourPickerEditor
    Inherits ColorPicker
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Left empty, so the cell style's font and colours are not copied onto the combo box.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
    End Sub


    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView

    ''' <summary>
    ''' Both directions go through the colour's name, such as "Red". This must match how the cell
    ''' turns its formatted value back into a selection. With no colour selected the value is "".
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return If(Me.SelectedItem Is Nothing, "", Me.SelectedItem.Name)
        End Get
        Set(ByVal value As Object)
            Me.SelectedItem = Color.FromName(CStr(value))
        End Set
    End Property


    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged


    ''' <summary>
    ''' Returning True for every key stops the grid from acting on keys such as arrows while this
    ''' editor is active, so those keys reach the combo box.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        Return True
    End Function

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.Default
        End Get
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        ' Gives the same name-based value as EditingControlFormattedValue, for every error
        ' context.
        Return If(Me.SelectedItem Is Nothing, "", Me.SelectedItem.Name)
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit

    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return True
        End Get
    End Property

    Private Sub DataGridViewColourPickerEditor_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedValueChanged
        ' Marks the edit as changed and tells the grid the current cell is dirty, so the selected
        ' name is committed when editing ends.
        Me.EditingControlValueChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
    End Sub

End Class
