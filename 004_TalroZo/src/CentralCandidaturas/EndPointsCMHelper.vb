' Collects relative paths of a remote candidaturas service as string constants, grouped into
' candidaturas, comparador, reclamacao and areasinfluencia. Entries named WithParams, and also
' GetLogImportacao, hold numbered placeholders that callers fill with String.Format. The other
' entries are used as they stand.
Namespace CentralCandidaturas
''' <summary>
''' Has only Const members, so each path is read as EndPointsCMHelper.Name without creating an
''' instance.
''' </summary>
Public Class EndPointsCMHelper

    ''Candidaturas - Tem Que Ter WithParms
    Public Const Candidaturas_GetForAnoLetivo_WithParams As String = "api/candidaturas/GetForAnoLetivo/{0}/{1}/{2}"
    '//api/candidaturas/GetForAnoLetivo/{anoLetivo}/{codigoAgrupamento}/{codigoAgrupamentoAnterior}
    Public Const Candidaturas_GetById As String = "/api/candidaturas/GetByID"
    ''' <summary>
    ''' Ends with a slash, so text appended to it becomes the next path segment.
    ''' </summary>
    Public Const Candidaturas_GetAlunosParaFora As String = "api/candidaturas/GetAlunosParaFora/"
    Public Const Candidaturas_EdicaoCandidaturas As String = "/api/candidaturas/EdicaoCandidaturas"
    Public Const Candidaturas_EnvioDeCandidaturas As String = "/api/candidaturas/EnvioDeCandidaturas"
    Public Const Candidaturas_ValidaCandidatura As String = "/api/candidaturas/ValidaCandidatura"
    Public Const Candidaturas_MarcaColucacaoNaLinha As String = "/api/candidaturas/MarcaColucacaoNaLinha"
    Public Const Candidaturas_AtualizaDadosCandidatura As String = "/api/candidaturas/AtualizaDadosCandidatura"
    Public Const Candidaturas_CorrigeDadosCandidaturaGalmelioAlunos As String = "/api/candidaturas/CorrigeDadosCandidaturaGalmelioAlunos"

    Public Const Candidaturas_RecebeLog As String = "/api/candidaturas/RecebeLog"
    Public Const Candidaturas_AtualizaDadosDaLinhaDaCandidatura As String = "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura"
    Public Const Candidaturas_ApagaCandidaturaDaEscola As String = "/api/candidaturas/ApagaCandidaturaDaEscola"
    Public Const Candidaturas_NovaCandidatura As String = "/api/candidaturas/NovaCandidatura"

    ''' <summary>
    ''' Has two placeholders despite lacking the WithParams suffix: String.Format with 3 and 8
    ''' yields /api/candidaturas/GetLogImportacao/3/8, and supplying fewer than two values throws
    ''' FormatException.
    ''' </summary>
    Public Const Candidaturas_GetLogImportacao As String = "/api/candidaturas/GetLogImportacao/{0}/{1}"
    Public Const Candidaturas_SendFiles As String = "/api/candidaturas/SendFiles"
    ''' <summary>
    ''' One placeholder: String.Format with 42 yields /api/candidaturas/VerificarColocados/42.
    ''' </summary>
    Public Const Candidaturas_VerificarColocados_WithParams As String = "/api/candidaturas/VerificarColocados/{0}"

    'Comparador - Tem que ter WithParams
    Public Const Comparador_DaOfertas_WithParams As String = "api/Comparador/DaOfertas/{0}/{1}/{2}"
    ''' <summary>
    ''' Takes five values in order {0} to {4}: with 1, 2, 3, 4, 5 the result is
    ''' api/Comparador/DaCandidaturas/1/2/3/4/5.
    ''' </summary>
    Public Const Comparador_DaCandidaturas_WithParams As String = "api/Comparador/DaCandidaturas/{0}/{1}/{2}/{3}/{4}"
    ''' <summary>
    ''' Base path ending in a slash, so comparador routes are built by appending a segment.
    ''' </summary>
    Public Const Comparador As String = "/api/comparador/"

    'Reclamacao - //reclamacao/{ano}/{codigoAgrupamento}
    Public Const Reclamacao_Get As String = "/api/reclamacao/Get"
    Public Const Reclamacao_AceitaReclamacao As String = "/api/reclamacao/AceitaReclamacao"
    Public Const Reclamacao_NaoAceitaReclamacao As String = "/api/reclamacao/NaoAceitaReclamacao"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoResidenciaAluno As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaAluno"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoResidenciaEE As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaEE"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoTrabalhoEE As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoTrabalhoEE"


    ''Area de Influencia
    Public Const AreaInfluencia_SetAreaInfluenciaResidenciaEE As String = "/api/areasinfluencia/SetAreaInfluenciaResidenciaEE"
    Public Const AreaInfluencia_SetAreaInfluenciaTrabalhoEE As String = "/api/areasinfluencia/SetAreaInfluenciaTrabalhoEE"
    Public Const AreaInfluencia_SetAreaInfluenciaResidenciaAluno As String = "/api/areasinfluencia/SetAreaInfluenciaResidenciaAluno"
    ''' <summary>
    ''' The three SetReclamacao paths mirror the three SetAreaInfluencia paths above, covering
    ''' residencia EE, trabalho EE and residencia aluno in the same order.
    ''' </summary>
    Public Const AreaInfluencia_SetReclamacaoResidenciaEE As String = "/api/areasinfluencia/SetReclamacaoResidenciaEE"
    Public Const AreaInfluencia_SetReclamacaoTrabalhoEE As String = "/api/areasinfluencia/SetReclamacaoTrabalhoEE"
    Public Const AreaInfluencia_SetReclamacaoResidenciaAluno As String = "/api/areasinfluencia/SetReclamacaoResidenciaAluno"


End Class
End Namespace
