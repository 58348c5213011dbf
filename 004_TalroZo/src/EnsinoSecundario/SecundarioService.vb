Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
    ''' <summary>
    ''' Rules of the secondary courses (years 14, 15 and 16: 10º, 11º and 12º) that enrolment, qualifications and
    ''' the final marks rest on.
    ''' </summary>
    Partial Public Class SecundarioService

        Public Shared ReadOnly AnosSecundario As Integer() = {14, 15, 16}

        ''' <summary>
        ''' The weight of the exam in a subject's final mark (CFD), in percent: 25 for a student who began the 10º in
        ''' 2018/2019 or later (CFD = 0.75 CIF + 0.25 CE), 30 before that (CFD = 0.7 CIF + 0.3 CE).
        ''' </summary>
        Public Shared Function GetPonderacaoExame(idAluno As Integer) As Integer
            Return PonderacaoExame(GetPrimeiroAnoLetivoDeFrequenciaDoAno(idAluno, 14))
        End Function

        ''' <summary>
        ''' The exam weighting for a first year of 10º (0: unknown, which counts as recent).
        ''' </summary>
        Public Shared Function PonderacaoExame(anoLetivoInicio10Ano As Integer) As Integer
            If anoLetivoInicio10Ano > 0 AndAlso anoLetivoInicio10Ano < 2018 Then Return 30
            Return 25
        End Function

        ''' <summary>
        ''' The first school year in which the student was enrolled in the year idAno; 0 when never.
        ''' </summary>
        Public Shared Function GetPrimeiroAnoLetivoDeFrequenciaDoAno(idAluno As Integer, idAno As Integer) As Integer
            Return DALENSINOBASICO.DB.Select("MIN(" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & ")") _
                   .From(DALENSINOBASICO.Matricula.Schema) _
                   .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                   .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                   .And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(idAno) _
                   .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' The secondary years (14, 15, 16) in which the subject, of that type, has no load in the course.
        ''' </summary>
        Public Function DaListaAnosQueDisciplinaNaoTem(pkCurso As Integer, fkDisciplina As Integer, fkTipoDisciplina As Integer) As List(Of Integer)
            Dim q = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName) _
                    .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                    .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn)
            If fkTipoDisciplina > 0 Then
                q = q.InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn)
            End If
            q = q.Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                 .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina) _
                 .And(DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria).IsGreaterThan(0)
            If fkTipoDisciplina > 0 Then q = q.And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(fkTipoDisciplina)
            Dim anosComCarga = q.ExecuteDataSet().Tables(0).Distinct(Of Integer)(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano)
            Return AnosSecundario.Where(Function(a) Not anosComCarga.Contains(a)).ToList()
        End Function

        ''' <summary>
        ''' Whether the subject has an exam in the curriculum (C_MatrizExames) of the student's qualification (fkCurriculo),
        ''' or of the class's course when that is not known.
        ''' </summary>
        Public Function VerificaDisciplinaComExame(idDisciplina As Integer, idGrupoOpcao As Integer, idCurso As Integer, fkTipoDisciplina As Integer, fkCurriculo As Integer) As Boolean
            Dim q = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizExame.TemExameColumn.QualifiedName) _
                    .From(DALENSINOBASICO.MatrizExame.Schema) _
                    .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.MatrizExame.Fk_MatrizCurricularColumn)
            If fkTipoDisciplina > 0 Then
                q = q.InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn)
            End If
            q = q.Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(If(fkCurriculo > 0, fkCurriculo, idCurso)) _
                 .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                 .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupoOpcao)
            If fkTipoDisciplina > 0 Then q = q.And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(fkTipoDisciplina)
            Return q.ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow).Any(Function(r) r.Try(DALENSINOBASICO.MatrizExame.Columns.TemExame, False))
        End Function

        ''' <summary>
        ''' The official course a school's curriculum was made from (same internal code); the course itself when it is
        ''' official, 0 when there is none.
        ''' </summary>
        Public Function DaIdCursoOficial(pkCurso As Integer) As Integer
            Dim curso As New DALENSINOBASICO.Curso(pkCurso)
            If curso.IsNew Then Return 0
            If curso.CursoOficial Then Return curso.Pk_Curso
            If curso.Codigo_Interno <= 0 Then Return 0
            Return DALENSINOBASICO.DB.Select("TOP 1 " & DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName) _
                   .From(DALENSINOBASICO.Curso.Schema) _
                   .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno) _
                   .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                   .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Whether the student passed the last year of anos (14: 10º, 15: 11º, 16: 12º) by the marks of the subjects
        ''' the course has in those years: a year passes with at most two subjects below 10 in it; the 12º, which
        ''' ends the course, with none. Curricular complements do not count.
        ''' </summary>
        Public Function CalculaTransicaoDeAnoParaAutomatismo(lNotas As List(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores), pkCurso As Integer, anos As List(Of Integer)) As Boolean
            Return Transita(lNotas, pkCurso, anos, Function(n) False)
        End Function

        ''' <summary>
        ''' As CalculaTransicaoDeAnoParaAutomatismo, and no subject of the technical-artistic component (types 24 and 26,
        ''' the instrument and the artistic practice that the student's offer sets) may be below 10.
        ''' </summary>
        Public Function CalculaTransicaoDeAnoArtistico(lNotas As List(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores), pkCurso As Integer, anos As List(Of Integer)) As Boolean
            Return Transita(lNotas, pkCurso, anos, Function(n) n.Fk_TipoDisciplina = 24 OrElse n.Fk_TipoDisciplina = 26)
        End Function

        ''' <summary>
        ''' The year's transition of the regular courses (the rule of CalculaTransicaoDeAnoParaAutomatismo): the
        ''' class validation checks the 10º with {14} and the 11º with {14, 15}, the MISI export the course with {14, 15, 16}.
        ''' </summary>
        Public Function CalculaTransicaoDeAno(lNotas As List(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores), pkCurso As Integer, anos As List(Of Integer)) As Boolean
            Return Transita(lNotas, pkCurso, anos, Function(n) False)
        End Function

        Private Function Transita(lNotas As List(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores), pkCurso As Integer, anos As List(Of Integer),
                                  naoAdmiteNegativa As Func(Of DALDTOs.DTOHabilitacoesSecundarioNotasComCores, Boolean)) As Boolean
            If lNotas Is Nothing OrElse anos Is Nothing OrElse anos.Count = 0 Then Return False
            Dim ano = anos.Max()
            Dim negativas = 0
            For Each n In lNotas.Where(Function(x) Not x.CompCurricular)
                If DaListaAnosQueDisciplinaNaoTem(pkCurso, n.FK_Disciplina, n.Fk_TipoDisciplina).Contains(ano) Then Continue For
                If Not NotaNegativa(NotaDoAno(n, ano)) Then Continue For
                If naoAdmiteNegativa(n) Then Return False
                negativas += 1
            Next
            Return negativas <= If(ano = 16, 0, 2)
        End Function

        Public Shared Function NotaDoAno(n As DALDTOs.DTOHabilitacoesSecundarioNotasComCores, ano As Integer) As String
            Select Case ano
                Case 14 : Return n.Nota10_Ano
                Case 15 : Return n.Nota11_Ano
                Case Else : Return n.Nota12_Ano
            End Select
        End Function

        ''' <summary>
        ''' A mark below 10; an empty mark or one that is no number ("E": exempt) is not negative.
        ''' </summary>
        Public Shared Function NotaNegativa(nota As String) As Boolean
            Dim valor As Double
            If String.IsNullOrWhiteSpace(nota) OrElse Not Double.TryParse(nota.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valor) Then Return False
            Return valor < 10
        End Function

    End Class
End Namespace
