''' <summary>
''' Svg returns the item's markup as a string, given a start point.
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
