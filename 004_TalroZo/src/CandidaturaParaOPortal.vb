''' <summary>
''' Carries one candidatura as settable properties: identification, name, preference order, year,
''' municipio, agrupamento, escola, curso, a list of disciplinas, boolean flags, areaInfluencia text
''' fields, previous-year placement and four origin and identifier fields. The parameterless
''' constructor leaves every property at its default: Nothing for strings and the list, 0 for
''' integers, False for booleans and Date's minimum value. The full constructor copies each of its
''' 28 arguments into the matching property, with the last four var-prefixed ones going to
''' Proveniencia, CodigoInterno, IdExterno and IdMatriculaDoPortal. It keeps the caller's
''' disciplinasDesejadas list reference, so later changes to that list show through. Many adjacent
''' parameters share a type, so swapped arguments still compile.
''' </summary>
Public Class CandidaturaParaOPortal
        Public Property numeroDeIdentificacao As String
        Public Property nomeAluno As String
        Public Property ordemPreferencia As Integer
        Public Property anoLetivo As Integer
        Public Property codigoMunicipio As Integer
        Public Property codigoAgrupamento As Integer
        Public Property codigoEscola As Integer
        Public Property anoCurricular As Integer
        Public Property curso As Integer
        Public Property disciplinasDesejadas As List(Of String)
        Public Property dataNascimento As Date
        Public Property neeReduzTurma As Boolean
        Public Property neeCei As Boolean
        Public Property candidaturaCondicional As Boolean
        Public Property paisEstudantesMenores As Boolean
        Public Property temIrmaosNaEscola As Boolean
        Public Property areaInfluenciaCasaAluno As String
        Public Property areaInfluenciaTrabalhoAluno As String
        Public Property areaInfluenciaCasaEncEdu As String
        Public Property areaInfluenciaTrabalhoEncEdu As String
        Public Property codigoAgrupamentoAnoAnterior As Integer
        Public Property codigoEscolaAnoAnterior As Integer
        Public Property anoCurricularAnoAnterior As Integer
        Public Property frequentouIpssDaArea As Boolean

        Public Property Proveniencia As String
        Public Property CodigoInterno As String
        Public Property IdExterno As Integer
        Public Property IdMatriculaDoPortal As Integer

        Public Sub New()
        End Sub
        Public Sub New(numeroDeIdentificacao As String, nomeAluno As String, ordemPreferencia As Integer, anoLetivo As Integer, codigoMunicipio As Integer, codigoAgrupamento As Integer, codigoEscola As Integer, anoCurricular As Integer, curso As Integer, disciplinasDesejadas As List(Of String), dataNascimento As Date, neeReduzTurma As Boolean, neeCei As Boolean, candidaturaCondicional As Boolean, paisEstudantesMenores As Boolean, temIrmaosNaEscola As Boolean, areaInfluenciaCasaAluno As String, areaInfluenciaTrabalhoAluno As String, areaInfluenciaCasaEncEdu As String, areaInfluenciaTrabalhoEncEdu As String, codigoAgrupamentoAnoAnterior As Integer, codigoEscolaAnoAnterior As Integer, anoCurricularAnoAnterior As Integer, frequentouIpssDaArea As Boolean, varProveniencias As String, varCodigoInterno As String, varIdExterno As Integer, varIdMatriculaDoPortal As Integer)
            Me.numeroDeIdentificacao = numeroDeIdentificacao
            Me.nomeAluno = nomeAluno
            Me.ordemPreferencia = ordemPreferencia
            Me.anoLetivo = anoLetivo
            Me.codigoMunicipio = codigoMunicipio
            Me.codigoAgrupamento = codigoAgrupamento
            Me.codigoEscola = codigoEscola
            Me.anoCurricular = anoCurricular
            Me.curso = curso
            Me.disciplinasDesejadas = disciplinasDesejadas
            Me.dataNascimento = dataNascimento
            Me.neeReduzTurma = neeReduzTurma
            Me.neeCei = neeCei
            Me.candidaturaCondicional = candidaturaCondicional
            Me.paisEstudantesMenores = paisEstudantesMenores
            Me.temIrmaosNaEscola = temIrmaosNaEscola
            Me.areaInfluenciaCasaAluno = areaInfluenciaCasaAluno
            Me.areaInfluenciaTrabalhoAluno = areaInfluenciaTrabalhoAluno
            Me.areaInfluenciaCasaEncEdu = areaInfluenciaCasaEncEdu
            Me.areaInfluenciaTrabalhoEncEdu = areaInfluenciaTrabalhoEncEdu
            Me.codigoAgrupamentoAnoAnterior = codigoAgrupamentoAnoAnterior
            Me.codigoEscolaAnoAnterior = codigoEscolaAnoAnterior
            Me.anoCurricularAnoAnterior = anoCurricularAnoAnterior
            Me.frequentouIpssDaArea = frequentouIpssDaArea
            Me.Proveniencia = varProveniencias
            Me.CodigoInterno = varCodigoInterno
            Me.IdExterno = varIdExterno
            Me.IdMatriculaDoPortal = varIdMatriculaDoPortal
        End Sub
    End Class
