' The editing control the grid hosts for distance cells: a text box holds the value, and a button
' fetches a distance through Helper. The cell sets Helper and the starting text before editing
' begins. Typing marks the grid cell dirty. The button writes the resulting number back as text
' and ends the edit, and the grid reads the value back as the text box string.
Imports System.Windows.Forms

Public Class DistEditorControl
    Implements IDataGridViewEditingControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Assigned by DatagridViewDistCell when editing starts, and called by the button handler.
    ''' </summary>
    Public Helper As CyreTiaHelper

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView

    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return tbValor.Text
        End Get
        Set(value As Object)
            ' Also receives non-string values, such as the Double from the button handler, which
            ' CType turns into text.
            tbValor.Text = CType(value, String)
        End Set
    End Property

    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex

    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged

    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursor
        End Get
    End Property

    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        tbValor.Font = dataGridViewCellStyle.Font
        tbValor.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    Public Function EditingControlWantsInputKey(keyData As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' False for every key, which leaves all key handling to the grid.
        Return False
    End Function

    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function

    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' Makes the button square each time editing starts.
        btGetValor.Width = btGetValor.Height
        tbValor.Focus()
    End Sub

    Private Sub btGetValor_Click(sender As Object, e As EventArgs) Handles btGetValor.Click
        ' An empty or unreadable text picks from 0.
        Dim valor As Double = If(IsNumeric(EditingControlFormattedValue), CDbl(EditingControlFormattedValue), 0)
        Helper.GetDistance(valor)
        ' The number after the GetDistance call becomes the cell text, and EndEdit then commits
        ' it.
        EditingControlFormattedValue = valor
        EditingControlDataGridView.EndEdit()
    End Sub

    Private Sub tbValor_TextChanged(sender As Object, e As EventArgs) Handles tbValor.TextChanged
        ' Forwards typing as this control's own TextChanged event.
        Me.OnTextChanged(e)
        EditingControlValueChanged = True
        ' Tells the grid the cell has uncommitted changes, so it collects the formatted value when
        ' editing ends.
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
    End Sub
End Class
