''' <summary>
''' Svg returns the item's markup as a string, given a start point. Ids, styles, class names and
''' text are HTML-encoded in it, so they may hold an ampersand, a less-than sign or quotes.
''' </summary>
Public Interface DesenhaSvg

    Function MinP() As Ponto2D

    Function MaxP() As Ponto2D

    Function Valido() As Boolean

    Property Id As String

    Property Estilo As String

    Property ClassName As String

    Function Svg(start As Ponto2D) As String

End Interface
