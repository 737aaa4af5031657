''' <summary>
''' Defines a grid column whose cell template is DataGridViewColourPickerCell. It also defines
''' ColorPicker, an owner-drawn drop-down list of known colours that the colour editor builds on,
''' where each item is drawn as a swatch followed by the colour's name.
''' </summary>
Public Class DataGridViewColourPickerColumn : Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New DataGridViewColourPickerCell)
    End Sub
End Class

Public Class ColorPicker
    Inherits System.Windows.Forms.ComboBox
    Public Sub New()
        Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' Items are Color values for KnownColor 1 through 173, in enumeration order.
        For i As Byte = 1 To 173 '173 predefined colors
            Me.Items.Add(System.Drawing.Color.FromKnownColor(CType(i, KnownColor)))
        Next
    End Sub
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()

        ' An index of -1 means there is no item, so only the background is drawn.
        If e.Index < 0 Then
            MyBase.OnDrawItem(e)
            Exit Sub
        End If

        Dim cur As Color = Me.Items(e.Index)

        Dim r As New Rectangle(e.Bounds.X, e.Bounds.Y, Me.ItemHeight - 2, Me.ItemHeight - 2)
        ' Paint the rectangle with the selected colour.
        Using pincel As New SolidBrush(cur)
            e.Graphics.FillRectangle(pincel, r)
        End Using

        ' Draw a border around it.
        e.Graphics.DrawRectangle(Pens.Black, r)
        Using pincel As New SolidBrush(Me.ForeColor)
            ' The text starts just right of the swatch, at ItemHeight + 4 from the control's left
            ' edge.
            e.Graphics.DrawString(cur.Name, e.Font, pincel, New Rectangle(Me.ItemHeight + 4, e.Bounds.Top, e.Bounds.Width - Me.ItemHeight, Me.ItemHeight))
        End Using

        MyBase.OnDrawItem(e)
    End Sub
End Class
