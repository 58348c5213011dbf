Imports InovarDal
Imports MilaLia.Core.Extensions.Data

''' <summary>
''' The enrolment renewal questionnaires (QRenovacao) and the students' answers. Kept in the model store
''' (NewModelPersistence, as RenovacaoDeMatriculaAlunoLoger keeps the renewal requests): each questionnaire under
''' "QRenovacao#id", the ids of a school year's under "QRenovacoes#year", an answer under
''' "QRenovacaoResponse#questionnaire#student".
''' </summary>
Public Class QRenovacaoService

    Private Const Separador As String = "#"

    ' The pre-school years' ids, as the renewal print lists them.
    Private Shared ReadOnly AnosPreEscolar As Integer() = {1, 2, 3, 4, 39, 40, 41}

    Private Shared Function ChaveQuestionario(id As String) As String
        Return "QRenovacao" & Separador & id
    End Function

    Private Shared Function ChaveAno(anoLetivo As Integer) As String
        Return "QRenovacoes" & Separador & anoLetivo
    End Function

    Private Shared Function ChaveResposta(idQuestionario As String, idAluno As Integer) As String
        Return "QRenovacaoResponse" & Separador & idQuestionario & Separador & idAluno
    End Function

    ''' <summary>The questionnaire with that id; Nothing when there is none.</summary>
    Public Function GetQuestionarioById(id As String) As QRenovacao
        If String.IsNullOrEmpty(id) Then Return Nothing
        Return NewModelPersistence.DeSerializeModel(Of QRenovacao)(ChaveQuestionario(id))
    End Function

    ''' <summary>The questionnaires of the school year.</summary>
    Public Function GetQuestionarios(anoLetivo As Integer) As List(Of QRenovacao)
        Dim ids = If(NewModelPersistence.DeSerializeModel(Of List(Of String))(ChaveAno(anoLetivo)), New List(Of String))
        Return ids.Select(Function(id) GetQuestionarioById(id)).Where(Function(q) q IsNot Nothing).ToList()
    End Function

    ''' <summary>
    ''' The school year's questionnaire for the year (level) nivel: the active one, else the first; Nothing when the
    ''' year has none for it.
    ''' </summary>
    Public Function GetQuestionario(anoLetivo As Integer, nivel As Integer) As QRenovacao
        Dim doNivel = GetQuestionarios(anoLetivo).Where(Function(q) q.Nivel = nivel).OrderBy(Function(q) q.Ordem).ToList()
        Return If(doNivel.FirstOrDefault(Function(q) q.Ativo), doNivel.FirstOrDefault())
    End Function

    ''' <summary>The questionnaire for the year of the student's latest enrolment of the school year.</summary>
    Public Function GetQuestionarioParaAluno(idAluno As Integer, anoLetivo As Integer) As QRenovacao
        Dim nivel = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Fk_NivelColumn.QualifiedName) _
                    .From(DALENSINOBASICO.Matricula.Schema) _
                    .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                    .Where(DALENSINOBASICO.Matricula.Fk_AlunoColumn).IsEqualTo(idAluno) _
                    .And(DALENSINOBASICO.Turma.AnoLectivoColumn).IsEqualTo(anoLetivo) _
                    .OrderDesc(DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName) _
                    .ExecuteScalar(Of Integer)()
        Return GetQuestionario(anoLetivo, nivel)
    End Function

    ''' <summary>The student's answers to the questionnaire (a new, empty one when he gave none).</summary>
    Public Function GetResposta(idQuestionario As String, idAluno As Integer) As QRenovacaoResponse
        Dim r = NewModelPersistence.DeSerializeModel(Of QRenovacaoResponse)(ChaveResposta(idQuestionario, idAluno))
        Return If(r, New QRenovacaoResponse(idAluno, idQuestionario))
    End Function

    ''' <summary>
    ''' The pre-school year of a child of that age (on 31 December): the pre-school year whose name gives that age
    ''' ("3 anos", ...), read from the years' names table; 0 when none does.
    ''' </summary>
    Public Shared Function GetIdAnoPelaIdade(idade As Integer) As Integer
        Dim anos = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, SubSonic.Comparison.In, AnosPreEscolar).Load()
        Dim padrao As New Text.RegularExpressions.Regex("(^|\D)" & idade & "\s*anos?\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim ano = anos.FirstOrDefault(Function(a) padrao.IsMatch(If(a.Designacao, "")) OrElse padrao.IsMatch(If(a.NomeExtensoParaTurma, "")))
        Return If(ano Is Nothing, 0, ano.Pk_NomeAnoEscolar)
    End Function

End Class
