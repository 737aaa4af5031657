' A label that stands for one board cell, storing its row, column and whether it is occupied, and
' shows that state by switching between the highlight colour and border and the parent's plain
' background. Refresh re-derives the highlight from IsEmpty, so callers set IsEmpty and then call
' Refresh to update the display.
Namespace Tetris
    Public Class TetrisCell
        Inherits System.Windows.Forms.Label

        Private _Row As Integer = 0
        Private _Column As Integer = 0
        Private _IsEmpty As Boolean = True
        Private _HighlightColor As Color = Color.Red
        Private _Style As BorderStyle = BorderStyle.None
        Private _Highlighted As Boolean = False

        Public Property Row() As Integer
            Get
                Return _Row
            End Get
            Set(ByVal Value As Integer)
                _Row = Value
            End Set
        End Property

        Public Property Column() As Integer
            Get
                Return _Column
            End Get
            Set(ByVal Value As Integer)
                _Column = Value
            End Set
        End Property

        Public Property IsEmpty() As Boolean
            Get
                Return _IsEmpty
            End Get
            Set(ByVal Value As Boolean)
                _IsEmpty = Value
            End Set
        End Property

        Public Property HighlightColor() As Color
            Get
                Return _HighlightColor
            End Get
            Set(ByVal Value As Color)
                _HighlightColor = Value
                ' A new colour shows at once only while the cell is highlighted; otherwise it is
                ' stored and used at the next highlight.
                If Me.Highlighted = True Then Me.BackColor = _HighlightColor
            End Set
        End Property

        Public Property Style() As BorderStyle
            Get
                Return _Style
            End Get
            Set(ByVal Value As BorderStyle)
                _Style = Value
                ' Like HighlightColor, the border changes on screen only while highlighted.
                If Me.Highlighted = True Then Me.BorderStyle = _Style
            End Set
        End Property

        Public Property Highlighted() As Boolean
            Get
                Highlighted = _Highlighted
            End Get
            Set(ByVal Value As Boolean)
                _Highlighted = Value
                If _Highlighted = True Then
                    Me.BackColor = Me.HighlightColor
                    Me.BorderStyle = Me.Style
                Else
                    ' Clearing the highlight copies the parent's background, so the cell must
                    ' already be placed in a container.
                    Me.BackColor = Me.Parent.BackColor
                    Me.BorderStyle = BorderStyle.None
                End If
            End Set
        End Property

        Public Overrides Sub Refresh()
            ' Clearing first and then re-highlighting occupied cells leaves empty cells plain and
            ' occupied cells highlighted.
            Me.Highlighted = False
            If Not Me.IsEmpty Then Me.Highlighted = True
        End Sub

    End Class

End Namespace
