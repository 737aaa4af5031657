' A DataGridView editing control with a text box, tbValor, for a number, and a button, btGetValor,
' that passes that number to Helper.GetStation. It implements IDataGridViewEditingControl with
' plain backing fields for the grid, the row index and the changed flag. The text box text serves
' as the formatted value, and every text change marks the current cell dirty so the grid will
' commit it. Objectid and Helper must be set before the button is clicked.
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class StationEditorControl
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Starts as galrivioObjectId.Null and is passed unchanged to Helper.GetStation.
    ''' </summary>
    Public Objectid As galrivioObjectId = galrivioObjectId.Null
    Public Helper As CyreTiaHelper


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


    End Sub
    Private _EditingControlDataGridView As DataGridView
    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _EditingControlDataGridView
        End Get
        Set(ByVal AutoPropertyValue As DataGridView)
            _EditingControlDataGridView = AutoPropertyValue
        End Set
    End Property
    ''' <summary>
    ''' The text box text is the formatted value in both directions. Setting it goes through CStr,
    ''' and when the text differs this raises TextChanged, which marks the cell dirty.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return tbValor.Text
        End Get
        Set(ByVal value As Object)
            tbValor.Text = CStr(value)

        End Set
    End Property
    Private _EditingControlRowIndex As Integer
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _EditingControlRowIndex
        End Get
        Set(ByVal AutoPropertyValue As Integer)
            _EditingControlRowIndex = AutoPropertyValue
        End Set
    End Property
    Private _EditingControlValueChanged As Boolean

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _EditingControlValueChanged
        End Get
        Set(ByVal AutoPropertyValue As Boolean)
            _EditingControlValueChanged = AutoPropertyValue
        End Set
    End Property
    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursor
        End Get
    End Property
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Fixes the text box at 24 pixels high whatever the style's font is. Only the back colour is
    ''' taken from the style.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        tbValor.AutoSize = False
        tbValor.Size = New Size(tbValor.Width, 24)
        tbValor.BackColor = dataGridViewCellStyle.BackColor
    End Sub
    ''' <summary>
    ''' Claims every key, so keys such as the arrows stay in the text box instead of moving the
    ''' grid's current cell.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Return True
    End Function
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function
    ''' <summary>
    ''' Makes the button square and focuses the text box; selectAll is not used.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        btGetValor.Width = btGetValor.Height
        tbValor.Focus()
    End Sub
    ''' <summary>
    ''' Hides the form while Helper.GetStation runs. The current text is passed as a Double, or 0
    ''' when it is not numeric ("abc" gives 0). Whatever valor holds on return is written back, the
    ''' edit is committed with EndEdit, and then the form is shown again.
    ''' </summary>
    Private Sub btGetValor_Click(sender As Object, e As EventArgs) Handles btGetValor.Click
        Dim f = EditingControlDataGridView.FindForm
        f.Visible = False
        Dim valor As Double = If(IsNumeric(EditingControlFormattedValue), CDbl(EditingControlFormattedValue), 0)
        Helper.GetStation(Objectid, valor)
        EditingControlFormattedValue = valor
        EditingControlDataGridView.EndEdit()
        f.Visible = True
    End Sub

    ''' <summary>
    ''' Raises the control's own TextChanged, sets the changed flag and tells the grid that the cell
    ''' is dirty. The null check covers text changes made before the control is attached to a grid.
    ''' </summary>
    Private Sub tbValor_TextChanged(sender As Object, e As EventArgs) Handles tbValor.TextChanged
        OnTextChanged(e)
        EditingControlValueChanged = True
        If EditingControlDataGridView IsNot Nothing Then EditingControlDataGridView.NotifyCurrentCellDirty(True)
    End Sub
End Class
