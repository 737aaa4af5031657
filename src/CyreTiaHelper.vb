''' <summary>
''' Declares the abstract operations a host must supply: prompting the user for a distance, point,
''' angle, alignment station or objects, and naming, describing and formatting stations of objects.
''' Results come back through ByRef arguments, a Boolean or a DialogResult, and every behavior
''' belongs to subclasses.
''' </summary>
Public MustInherit Class CyreTiaHelper

    Public MustOverride Sub GetDistance(ByRef valor As Double)
    Public MustOverride Function PickPoint(ByRef valor As Ponto2D) As Boolean
    Public MustOverride Sub PickAngle(ByRef valor As Double)
    Public MustOverride Sub GetStation(ByVal AlignId As galrivioObjectId, ByRef sta As Double)
    Public MustOverride Function PickObject(ByVal objtipo As ObjTipo, ByVal multi As Boolean, ByRef valor As Object) As DialogResult
    Public MustOverride Function GetNameOfObject(ByVal oid As Object) As String
    Public MustOverride Function GetDescrOfObject(ByVal oid As Object) As String
    Public MustOverride Function ConvertStationWithEquation(ByVal oid As galrivioObjectId, ByVal sta As Double, ByVal precisao As Integer, ByVal formato As StationFormat, ByVal caracDecimal As CaractereSeparador, ByVal carcEstaca As CarctereEstaca) As String
End Class
