''' <summary>
''' The falling-blocks game that a double-click on MyMessageBox's icon opens. The board is a grid
''' of Tetris.TetrisCell labels: IsEmpty holds the fallen blocks, and Highlighted shows the piece
''' that falls. A timer moves it down; Left and Right move it, Up rotates it and Down drops it.
''' A full row clears, and the game ends when a new piece cannot enter the board.
''' </summary>
Public Class TetrisGame
    Inherits Form

    Friend Const Linhas As Integer = 20
    Friend Const Colunas As Integer = 10
    Const Lado As Integer = 20

    ''' <summary>The seven pieces, as (column, row) squares; the second square is the pivot.</summary>
    Private Shared ReadOnly Pecas As Point()() = {
        New Point() {New Point(0, 0), New Point(1, 0), New Point(2, 0), New Point(3, 0)},
        New Point() {New Point(0, 0), New Point(1, 0), New Point(0, 1), New Point(1, 1)},
        New Point() {New Point(0, 0), New Point(1, 0), New Point(2, 0), New Point(1, 1)},
        New Point() {New Point(1, 0), New Point(1, 1), New Point(2, 0), New Point(0, 1)},
        New Point() {New Point(0, 0), New Point(1, 0), New Point(1, 1), New Point(2, 1)},
        New Point() {New Point(0, 0), New Point(1, 1), New Point(0, 1), New Point(2, 1)},
        New Point() {New Point(2, 0), New Point(1, 1), New Point(0, 1), New Point(2, 1)}}
    Private Shared ReadOnly Cores As Color() = {Color.Cyan, Color.Yellow, Color.Purple, Color.Green, Color.Red, Color.Blue, Color.Orange}

    Private ReadOnly _celulas(Linhas - 1, Colunas - 1) As Tetris.TetrisCell
    Private ReadOnly _timer As New Timer With {.Interval = 500}
    Private ReadOnly _sorte As New Random()
    Friend Peca As Point()
    Private _cor As Color
    Friend Fim As Boolean = False

    Public Sub New()
        Text = "Tetris"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        BackColor = Color.Black
        ClientSize = New Size(Colunas * Lado, Linhas * Lado)
        For r = 0 To Linhas - 1
            For c = 0 To Colunas - 1
                ' Cells keep Style None: Mono repaints a label through Refresh when its border
                ' changes, and TetrisCell.Refresh would redraw the falling piece from IsEmpty.
                Dim cel As New Tetris.TetrisCell With {.Row = r, .Column = c,
                    .Bounds = New Rectangle(c * Lado, r * Lado, Lado, Lado)}
                Controls.Add(cel)
                cel.Highlighted = False
                _celulas(r, c) = cel
            Next
        Next
        AddHandler _timer.Tick, Sub() Desce()
        NovaPeca()
    End Sub

    ''' <summary>Pieces start to fall once the board is on screen.</summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        If Not Fim Then _timer.Start()
    End Sub

    Friend Function Celula(linha As Integer, coluna As Integer) As Tetris.TetrisCell
        Return _celulas(linha, coluna)
    End Function

    Private Function Livre(p As Point) As Boolean
        Return p.X >= 0 AndAlso p.X < Colunas AndAlso p.Y >= 0 AndAlso p.Y < Linhas AndAlso _celulas(p.Y, p.X).IsEmpty
    End Function

    Private Sub Mostra(acesa As Boolean)
        For Each p In Peca
            _celulas(p.Y, p.X).HighlightColor = _cor
            _celulas(p.Y, p.X).Highlighted = acesa
        Next
    End Sub

    ''' <summary>Puts a piece at the top; when it does not fit there, the game ends.</summary>
    Friend Sub NovaPeca()
        Dim i = _sorte.Next(Pecas.Length)
        _cor = Cores(i)
        Peca = Pecas(i).Select(Function(p) New Point(p.X + 3, p.Y)).ToArray()
        If Not Peca.All(AddressOf Livre) Then
            Fim = True
            _timer.Stop()
            Return
        End If
        Mostra(True)
    End Sub

    ''' <summary>Moves the piece unless a square would leave the board or hit a block.</summary>
    Private Function Tenta(nova As Point()) As Boolean
        If Fim OrElse Not nova.All(AddressOf Livre) Then Return False
        Mostra(False)
        Peca = nova
        Mostra(True)
        Return True
    End Function

    Friend Function Move(dx As Integer, dy As Integer) As Boolean
        Return Tenta(Peca.Select(Function(p) New Point(p.X + dx, p.Y + dy)).ToArray())
    End Function

    ''' <summary>Turns the piece a quarter round its pivot square.</summary>
    Friend Function Gira() As Boolean
        Dim c = Peca(1)
        Return Tenta(Peca.Select(Function(p) New Point(c.X - (p.Y - c.Y), c.Y + (p.X - c.X))).ToArray())
    End Function

    ''' <summary>One step down; a piece that can't go on becomes part of the board.</summary>
    Friend Sub Desce()
        If Fim OrElse Move(0, 1) Then Return
        For Each p In Peca
            _celulas(p.Y, p.X).IsEmpty = False
        Next
        LimpaLinhas()
        NovaPeca()
    End Sub

    Friend Sub Solta()
        While Move(0, 1)
        End While
        Desce()
    End Sub

    ''' <summary>Each full row is removed by moving every row above it down one.</summary>
    Private Sub LimpaLinhas()
        Dim r = Linhas - 1
        While r >= 0
            Dim linha = r
            If Enumerable.Range(0, Colunas).All(Function(c) Not _celulas(linha, c).IsEmpty) Then
                For rr = r To 0 Step -1
                    For c = 0 To Colunas - 1
                        Dim cel = _celulas(rr, c)
                        cel.IsEmpty = rr = 0 OrElse _celulas(rr - 1, c).IsEmpty
                        If rr > 0 Then cel.HighlightColor = _celulas(rr - 1, c).HighlightColor
                        cel.Refresh()
                    Next
                Next
            Else
                r -= 1
            End If
        End While
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Left
                Move(-1, 0)
            Case Keys.Right
                Move(1, 0)
            Case Keys.Up
                Gira()
            Case Keys.Down
                Solta()
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        _timer.Stop()
        MyBase.OnFormClosed(e)
    End Sub

End Class
