Namespace DALDTOs

    ''' <summary>
    ''' An interim assessment moment of a class: a term's interim ("PERI#n") or a semester's interim
    ''' period ("SEME#id"), or the base entry of either ("PERI#0", "SEME#0").
    ''' </summary>
    Public Class DTOMomentoAvalIntercalar
        Public Property _IdMomento As Integer
        Public Property _Chave As String
        Public Property _Periodo As Integer
        Public Property _IdMomentoBaseSemestre As Integer
        Public Property _Descricao As String
        Public Property _DescricaoExtensoMomento As String
        Public Property _Inicio As Date
        Public Property _Fim As Date
        Public Property _Ativo As Boolean
        Public Property _Publicar As Boolean
        Public Property _Bloquear As Boolean
        Public Property _BasePeriodo As Boolean
        Public Property _BaseSemestre As Boolean
        Public Property _Intercalar As Boolean
        ''' <summary>The interim moments under this one (Nothing for a single moment or a base entry).</summary>
        Public Property _Momentos As List(Of DTOMomentoAvalIntercalar)

        Public Sub New(idMomento As Integer, chave As String, periodo As Integer, idMomentoBaseSemestre As Integer, descricao As String,
                       inicio As Date, fim As Date, ativo As Boolean, publicar As Boolean, bloquear As Boolean,
                       basePeriodo As Boolean, baseSemestre As Boolean, intercalar As Boolean, momentos As List(Of DTOMomentoAvalIntercalar))
            _IdMomento = idMomento
            _Chave = chave
            _Periodo = periodo
            _IdMomentoBaseSemestre = idMomentoBaseSemestre
            _Descricao = descricao
            _DescricaoExtensoMomento = descricao
            _Inicio = inicio
            _Fim = fim
            _Ativo = ativo
            _Publicar = publicar
            _Bloquear = bloquear
            _BasePeriodo = basePeriodo
            _BaseSemestre = baseSemestre
            _Intercalar = intercalar
            _Momentos = momentos
        End Sub
    End Class

    ''' <summary>A teacher's interim synthesis of one enrolment line, with its absence totals.</summary>
    Public Class DTOSinteseIntercalar
        Public Property _PKSinteseIntercalar As Integer
        Public Property _FKLinhaMatricula As Integer
        Public Property _Dificuldade As String
        Public Property _Estrategia As String
        Public Property _Observacoes As String
        Public Property _RegistoFaltas As List(Of DTOSinteseIntercalarFalta)
        ''' <summary>When it was last saved (dd-mm-yyyy hh:mm:ss), empty when never.</summary>
        Public Property _UltimaGravacao As String

        Public Sub New(pkSinteseIntercalar As Integer, fkLinhaMatricula As Integer, dificuldade As String, estrategia As String, observacoes As String,
                       registoFaltas As List(Of DTOSinteseIntercalarFalta), ultimaGravacao As String)
            _PKSinteseIntercalar = pkSinteseIntercalar
            _FKLinhaMatricula = fkLinhaMatricula
            _Dificuldade = dificuldade
            _Estrategia = estrategia
            _Observacoes = observacoes
            _RegistoFaltas = registoFaltas
            _UltimaGravacao = ultimaGravacao
        End Sub
    End Class

    ''' <summary>The total of one kind of absence (Letra: I, M, D, J) of an interim synthesis, in days and hours.</summary>
    Public Class DTOSinteseIntercalarFalta
        Public Property _PKSinteseIntercalarFalta As Integer
        Public Property _FKTipoFalta As Integer
        Public Property _Letra As String
        Public Property _TotalDias As Double
        Public Property _TotalHoras As Double

        Public Sub New(pkSinteseIntercalarFalta As Integer, fkTipoFalta As Integer, letra As String, totalDias As Double, totalHoras As Double)
            _PKSinteseIntercalarFalta = pkSinteseIntercalarFalta
            _FKTipoFalta = fkTipoFalta
            _Letra = letra
            _TotalDias = totalDias
            _TotalHoras = totalHoras
        End Sub
    End Class

    ''' <summary>The class team's interim synthesis of a student: its remarks and qualitative assessment.</summary>
    Public Class DTOSinteseGlobalIntercalar
        Public Property _PKSinteseIntercalarGlobal As Integer
        Public Property _Observacoes As String
        Public Property _RegistoAvaliacao As List(Of DTOAvaliacaoQualitativaIntercalar)
        Public Property _UltimaGravacao As String

        Public Sub New(pkSinteseIntercalarGlobal As Integer, observacoes As String, registoAvaliacao As List(Of DTOAvaliacaoQualitativaIntercalar), ultimaGravacao As String)
            _PKSinteseIntercalarGlobal = pkSinteseIntercalarGlobal
            _Observacoes = observacoes
            _RegistoAvaliacao = registoAvaliacao
            _UltimaGravacao = ultimaGravacao
        End Sub
    End Class

End Namespace
