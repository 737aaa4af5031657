' Makes a tool strip text box fill the width its strip leaves over and share that width evenly
' with other such boxes.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ToolStripSpringTextBox
    Inherits ToolStripTextBox

    ''' <summary>
    ''' Takes the owner's display width, minus the visible overflow button and every non-overflowed
    ''' item with margins, minus each spring box's own margin, then divides among spring boxes,
    ''' never going below DefaultSize. Example: 500 left for two boxes gives 250 each.
    ''' </summary>
    Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size

        If IsOnOverflow OrElse Owner.Orientation = Orientation.Vertical Then
            Return DefaultSize
        End If

        Dim springWidth As Integer = Owner.DisplayRectangle.Width

        If Owner.OverflowButton.Visible Then
            springWidth = springWidth - Owner.OverflowButton.Width - Owner.OverflowButton.Margin.Horizontal
        End If

        Dim springBoxCount As Integer = 0

        For Each item As ToolStripItem In Owner.Items
            If Not item.IsOnOverflow Then
                If TypeOf item Is ToolStripSpringTextBox Then
                    springBoxCount += 1
                    springWidth -= item.Margin.Horizontal
                Else
                    springWidth = springWidth - item.Width - item.Margin.Horizontal
                End If
            End If
        Next

        If springBoxCount > 1 Then
            springWidth = CInt(springWidth / springBoxCount)
        End If

        If springWidth < DefaultSize.Width Then
            springWidth = DefaultSize.Width
        End If

        Dim preferredSize As Size = MyBase.GetPreferredSize(constrainingSize)
        preferredSize.Width = springWidth
        Return preferredSize

    End Function

End Class
