''' <summary>
''' Value pairing a late-bound object id with a display name and a handle string captured at
''' construction. Equality compares the ids and treats two null ids as equal.
''' </summary>
Public Structure galrivioObjectId
    Implements IComparable

    Public Shared Function Null() As galrivioObjectId
        Return New galrivioObjectId(Nothing, "<none>")
    End Function

    Public Sub New(ByVal oid As Object, ByVal nome As String)
        Me.id = oid
        Me.Nome = nome
        ' Handle is read late-bound; a Nothing id or any failure gives "0".
        Try
            Me.Handle = Me.id.Handle.ToString
        Catch
            Me.Handle = "0"
        End Try
    End Sub

#Region "id"
    Public ReadOnly id As Object
    Public ReadOnly Handle As String

    Public Function isNull() As Boolean
        ' IsNull is called late-bound, and any failure counts as null.
        Try
            Return (Me.id Is Nothing OrElse Me.id.IsNull)
        Catch
            Return True
        End Try
    End Function

    Public Overrides Function ToString() As String
        Return Me.Nome
    End Function

    Public Shared Operator =(ByVal a As galrivioObjectId, ByVal b As galrivioObjectId) As Boolean
        Try
            ' And evaluates both sides; if only a is null, a.id.Equals throws and the catch
            ' returns False.
            If a.isNull And b.isNull Then Return True
            Return a.id.Equals(b.id)
        Catch
            Return False
        End Try
    End Operator
    Public Shared Operator <>(ByVal a As galrivioObjectId, ByVal b As galrivioObjectId) As Boolean
        Try
            ' Mirrors =, so an exception yields True, e.g. a null a against a non-null b.
            If a.isNull And b.isNull Then Return False
            Return Not (a.id.Equals(b.id))
        Catch
            Return True
        End Try

    End Operator

#End Region

#Region "nome"
    Public ReadOnly Nome As String
#End Region

    ''' <summary>
    ''' Ordering is by Nome alone, so it can disagree with the = operator. A null Nome or a
    ''' non-galrivioObjectId argument throws.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Return Me.Nome.CompareTo(CType(obj, galrivioObjectId).Nome)
    End Function
End Structure
