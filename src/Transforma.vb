''' <summary>
''' Holds the parameters that relate a local survey grid to UTM: a reference point pair
''' (RefLocal/RefUtm), a rotation angle Ang and a scale K. Starting values come from the GERAL
''' configuration section. Local2Utm and Utm2Local apply shift, rotation and scale about the
''' reference point, in reverse order with negated angle and reciprocal scale. Ang is either the
''' stored value or, when UseRot is false, derived from the second pair RotLocal/RotUtm. K is
''' recomputed on each read from RefUtm and RefEditor's zone.
''' </summary>
Public NotInheritable Class Transforma
    Const RE As Double = 6366197.724
    Const fe As Double = 0.9996
    Const g2r As Double = Math.PI / 180 'Graus para Rad

    Private _ang As Double = GERAL.GetCyretiaConfig("GERAL", "ANG", 0)
    Private _UseRot As Boolean = GERAL.GetCyretiaConfig("GERAL", "USEROT", True)

    Dim _RefLocal As New XY(GERAL.GetCyretiaConfig("GERAL", "REFLOCALX", 227159.83),
                            GERAL.GetCyretiaConfig("GERAL", "REFLOCALY", 9389866.384))
    Dim _RefUtm As New UTM(GERAL.GetCyretiaConfig("GERAL", "REFUTME", 227159.83),
                           GERAL.GetCyretiaConfig("GERAL", "REFUTMN", 9389866.384))

    Dim _RotLocal As New XY(GERAL.GetCyretiaConfig("GERAL", "ROTLOCALX", 227638.632),
                            GERAL.GetCyretiaConfig("GERAL", "ROTLOCALY", 9390230.414))
    Dim _RotUtm As New UTM(GERAL.GetCyretiaConfig("GERAL", "ROTUTME", 227637.364),
                           GERAL.GetCyretiaConfig("GERAL", "ROTUTMN", 9390232.573))

    <SRCat("Parâmetros")>
    <SrDisplayName("UseRot")>
    Public Property UseRot As Boolean
        Get
            Return _UseRot
        End Get
        Set(value As Boolean)
            _UseRot = value
            ' Turning UseRot on hides the second point pair and makes Ang editable; turning it off
            ' does the reverse. These calls are keyed by the type, not by this instance.
            GERAL.SetBrowsable(GetType(Transforma), "RotUtm", Not value)
            GERAL.SetBrowsable(GetType(Transforma), "RotLocal", Not value)
            GERAL.SetReadOnly(GetType(Transforma), "Ang", Not value)
        End Set
    End Property

    <SRCat("Referência")>
    <SrDisplayName("RefLocal")>
    Public Property RefLocal As XY
        Get
            Return _RefLocal
        End Get
        Set(value As XY)
            _RefLocal = value
        End Set
    End Property

    <SRCat("Referência")>
    <SrDisplayName("RefUtm")>
    Public Property RefUtm As UTM
        Get
            Return _RefUtm
        End Get
        Set(value As UTM)
            _RefUtm = value
        End Set
    End Property

    <SRCat("Rotação")>
    <SrDisplayName("RotLocal")>
    <System.ComponentModel.Browsable(True)>
    Public Property RotLocal As XY
        Get
            Return _RotLocal
        End Get
        Set(value As XY)
            _RotLocal = value
        End Set
    End Property

    <SRCat("Rotação")>
    <SrDisplayName("RotUtm")>
    <System.ComponentModel.Browsable(True)>
    Public Property RotUtm As UTM
        Get
            Return _RotUtm
        End Get
        Set(value As UTM)
            _RotUtm = value
        End Set
    End Property

    Public Function Local2Utm(p As Ponto2D) As Ponto2D
        ' Order matters: shift onto the UTM reference, then rotate by Ang and scale by K about
        ' RefUtm. Utm2Local reverses these steps about RefLocal.
        Dim resp = p.Desloca(RefLocal, RefUtm)
        resp = resp.Rotaciona(RefUtm, Ang)
        Return resp.Escala(RefUtm, K)
    End Function

    Public Function Utm2Local(p As Ponto2D) As Ponto2D
        Dim resp = p.Desloca(RefUtm, RefLocal)
        resp = resp.Rotaciona(RefLocal, -Ang)
        Return resp.Escala(RefLocal, 1 / K)
    End Function

    <SRCat("Parâmetros")>
    <SrDisplayName("K")>
    Public ReadOnly Property K As Double
        Get
            Dim LLref = RefEditor.Referencial.utm2geo(RefUtm.E, RefUtm.N)
            Dim latRad As Double = LLref.Lat * g2r
            Dim longRad As Double = LLref.Lng * g2r
            ' Central meridian of RefEditor.Fuso in radians, zone·6 − 183. For example, zone 25
            ' gives −33°.
            Dim longRadMedioR As Double = (RefEditor.Fuso * 6 - 183) * g2r
            ' Latitude snapped to the middle of its 8° band, keeping the sign. For example, −7.3°
            ' gives −(0·8 + 4) = −4°, and 13° gives 12°.
            Dim latRadMedioRM As Double = If(latRad < 0, -1, 1) * (Math.Truncate(Math.Abs(LLref.Lat) / 8) * 8 + 4) * g2r
            ' K = 0.9996/√(1 − (cos φ·sin Δλ)²), so it equals 0.9996 on the central meridian and
            ' grows away from it. Each read calls utm2geo again.
            Return fe / Math.Pow((1 - Math.Pow(Math.Cos(latRadMedioRM) * Math.Sin(longRadMedioR - longRad), 2)), 0.5)
        End Get
    End Property

    <SRCat("Parâmetros")>
    <SrDisplayName("Ang")>
    <System.ComponentModel.TypeConverter(GetType(Rad2DegConvert))>
    <System.ComponentModel.ReadOnly(False)>
    Public Property Ang As Double
        Set(value As Double)
            _ang = value
        End Set
        Get
            ' The derived branch below returns radians from Acos, so the stored value is also kept
            ' in radians.
            If UseRot Then
                Return _ang
            End If

            ' The angle from the local Ref→Rot vector to the UTM one. Acos gives its size and
            ' the cross product its sign. Coincident Ref and Rot points give NaN.
            Dim vetGeo = RotUtm - RefUtm
            Dim vetLoc = RotLocal - RefLocal
            Return If(vetLoc.X * vetGeo.Y < vetLoc.Y * vetGeo.X, -1, 1) * Math.Acos(vetGeo.ProdInterno(vetLoc) / (vetGeo.Norma * vetLoc.Norma))
        End Get
    End Property
End Class
