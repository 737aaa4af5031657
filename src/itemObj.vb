' List entry pairing an object id with a name and description, displayed by its name, with two
' untyped hashtables for per-item data.
Imports System.Runtime.CompilerServices

Public Class ItemObj
    Public DataSources As New Hashtable
    Public ObjTipos As New Hashtable
    Public Property ObjectId As galrivioObjectId
    Public Overridable Property Descricao As String
    Public Overridable Property Nome As String

    Public Overrides Function tostring() As String
        Return Nome
    End Function
End Class
