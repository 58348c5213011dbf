' Pairs a PK_OfertaTurno key with a discipline name and a NumeroSumario count. All three values
' are set together by the single constructor and exposed through plain properties.
Namespace DALDTOs
Public Class DTONumeroIniciacaoSumario

    Private _PK_OfertaTurno As Integer
    Public Property PK_OfertaTurno() As Integer
        Get
            Return _PK_OfertaTurno
        End Get
        Set(ByVal value As Integer)
            _PK_OfertaTurno = value
        End Set
    End Property

    Private _NomeDisciplina As String
    Public Property NomeDisciplina() As String
        Get
            Return _NomeDisciplina
        End Get
        Set(ByVal value As String)
            _NomeDisciplina = value
        End Set
    End Property

    Private _NumeroSumario As Integer
    Public Property NumeroSumario() As Integer
        Get
            Return _NumeroSumario
        End Get
        Set(ByVal value As Integer)
            _NumeroSumario = value
        End Set
    End Property


    ''' <summary>
    ''' There is no parameterless constructor, so callers must supply all three values. The
    ''' parameter names differ from the properties, so the backing fields are assigned directly.
    ''' </summary>
    Public Sub New(ByVal pkOfertaTurno As Integer, ByVal disciplina As String, ByVal numeroSumario As Integer)
        _PK_OfertaTurno = pkOfertaTurno
        _NomeDisciplina = disciplina
        _NumeroSumario = numeroSumario
    End Sub

End Class
End Namespace
