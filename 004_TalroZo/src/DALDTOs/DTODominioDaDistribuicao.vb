' Carries one Dominio row tied to a curricular distribution: its key, designation, school-year
' value and the distribution's foreign key. Each property is a plain get/set over a private field,
' with no validation, and the constructor writes the fields directly rather than through the
' properties.
Namespace DALDTOs

''' <summary>
''' DTO para carregar um Dominio relativo a uma distriubição de competências
''' </summary>
''' <remarks></remarks>
Public Class DTODominioDaDistribuicao

    Dim _PK_Dominio As Integer
    Dim _Designacao As String
    ''' <summary>
    ''' Stored as a plain Integer; no range check is applied.
    ''' </summary>
    Dim _AnoLectivo As Integer
    ''' <summary>
    ''' Links this row back to its distribution; the constructor takes it as the last argument.
    ''' </summary>
    Dim _FK_DistribuicaoCurricular As Integer

    Public Property PK_Dominio() As Integer
        Get
            Return _PK_Dominio
        End Get
        Set(value As Integer)
            _PK_Dominio = value
        End Set
    End Property

    Public Property Designacao() As String
        Get
            Return _Designacao
        End Get
        Set(value As String)
            _Designacao = value
        End Set
    End Property

    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
        Set(value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Public Property FK_DistribuicaoCurricular() As Integer
        Get
            Return _FK_DistribuicaoCurricular
        End Get
        Set(value As Integer)
            _FK_DistribuicaoCurricular = value
        End Set
    End Property

    Public Sub New(pkDominio As Integer, designacao As String, anoLectivo As Integer, fkDistribuicaoCurricular As Integer)
        _PK_Dominio = pkDominio
        _Designacao = designacao
        _AnoLectivo = anoLectivo
        _FK_DistribuicaoCurricular = fkDistribuicaoCurricular
    End Sub

End Class
End Namespace
