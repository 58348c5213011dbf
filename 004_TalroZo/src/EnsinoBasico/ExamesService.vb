Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' The final exams of basic education (provas finais): the exam's level from its percentage in each call
    ''' (M_RegistoExames), and the final mark, which weighs the internal mark of the third term (CI) 70% and the exam
    ''' (CE) 30%. Marks and levels go as text, as the pautas print them; -1 means no mark.
    ''' </summary>
    Public Class ExamesService

        ''' <summary>The marks the pautas print as an empty cell: -1, no mark.</summary>
        Public Shared ReadOnly EMPTY As String() = {"-1"}

        ''' <summary>
        ''' The level (1 to 5) of an exam percentage: below 20 gives 1, below 50 gives 2, below 70 gives 3, below 90
        ''' gives 4, else 5.
        ''' </summary>
        Public Shared Function NivelDaPercentagem(percentagem As Double) As Integer
            If percentagem < 20 Then Return 1
            If percentagem < 50 Then Return 2
            If percentagem < 70 Then Return 3
            If percentagem < 90 Then Return 4
            Return 5
        End Function

        ''' <summary>
        ''' The exam's level: of the better of the two calls; -1 when neither call has a percentage.
        ''' </summary>
        Public Shared Function GetScoreByCallsAndDiscipline(notaExame1Fase As String, notaExame2Fase As String, nivelEnsino As Integer, anoLectivo As Integer, idDisciplina As Integer, externo As Boolean) As Integer
            Dim melhor = {Percentagem(notaExame1Fase), Percentagem(notaExame2Fase)}.Max()
            If melhor < 0 Then Return -1
            Return NivelDaPercentagem(melhor)
        End Function

        ''' <summary>
        ''' A copy of the exams' table with the column colunaNivel added: the level of each row's exam
        ''' (GetScoreByCallsAndDiscipline of its two calls, -1 when it has none).
        ''' </summary>
        Public Function GetScoreToDT(exames As DataTable, colunaFase1 As String, colunaFase2 As String, colunaNivel As String, nivelEnsino As Integer, anoLectivo As Integer,
                                     colunaDisciplina As String, colunaExterno As String) As DataTable
            Dim res As DataTable = exames.Copy()
            res.Columns.Add(colunaNivel, GetType(Integer))
            For Each row As DataRow In res.Rows
                row(colunaNivel) = GetScoreByCallsAndDiscipline(row.Try(Of String)(colunaFase1, ""), row.Try(Of String)(colunaFase2, ""), nivelEnsino, anoLectivo,
                                                                row.Try(colunaDisciplina, 0), row.Try(colunaExterno, False))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The final mark of the subject. A student exempt from exams (CEI, alternative curriculum, PIEF, or with special
        ''' needs and not admitted to exams) keeps the third-term mark; an external student takes the exam's level; the
        ''' others round 0.7 CI + 0.3 CE, or keep CI when they have no exam. -1 when there is no mark to give.
        ''' </summary>
        Public Shared Function GetFinalScoreParaEncerramento(nota3P As String, notaExame1Fase As String, notaExame2Fase As String, acores As Boolean, nivelEnsino As Integer,
                                                             externo As Boolean, anoLectivo As Integer, cei As Boolean, pief As Boolean, nee As Boolean,
                                                             curriculoAlternativo As Boolean, admitidoExameCasosEspeciais As Boolean, idDisciplina As Integer, idAluno As Integer) As String
            Dim ci As Integer
            Dim temCI = Integer.TryParse(If(nota3P, "").Trim(), ci)
            If cei OrElse curriculoAlternativo OrElse pief OrElse (nee AndAlso Not admitidoExameCasosEspeciais) Then
                Return If(temCI, ci.ToString(), "-1")
            End If
            Dim ce = GetScoreByCallsAndDiscipline(notaExame1Fase, notaExame2Fase, nivelEnsino, anoLectivo, idDisciplina, externo)
            If externo Then Return ce.ToString()
            If Not temCI Then Return "-1"
            If ce < 0 Then Return ci.ToString()
            Return CInt(Math.Round((7 * ci + 3 * ce) / 10.0, MidpointRounding.AwayFromZero)).ToString()
        End Function

        ''' <summary>
        ''' GetFinalScoreParaEncerramento with the third-term mark and the student's situation read from the enrolment.
        ''' </summary>
        Public Shared Function GetFinalScoreByMatricula(notaExame1Fase As String, notaExame2Fase As String, acores As Boolean, nivelEnsino As Integer, externo As Boolean,
                                                        anoLectivo As Integer, pkMatricula As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer) As String
            Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)
            Dim nota3P = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatriculaNota.Nota3PColumn.QualifiedName) _
                         .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                         .InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                         .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina) _
                         .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(fkGrupoOpcaoDisciplinar) _
                         .ExecuteScalar(Of String)()
            Return GetFinalScoreParaEncerramento(nota3P, notaExame1Fase, notaExame2Fase, acores, nivelEnsino, externo, anoLectivo, matricula.Cei, matricula.AlunoPIEF,
                                                 matricula.AlunoComNEE, matricula.CurriculoAlternativo, matricula.AdmitidoExameCasosEspeciais, fkDisciplina, matricula.Fk_Aluno)
        End Function

        ''' <summary>
        ''' GetFinalScoreByMatricula for the enrolment line: its enrolment, the school year of the enrolment's class, and
        ''' the subject and option group of the line's curricular offer.
        ''' </summary>
        Public Shared Function GetFinalScoreByLinhaMatricula(notaExame1Fase As String, notaExame2Fase As String, acores As Boolean, nivelEnsino As Integer, externo As Boolean,
                                                             pkLinhaMatricula As Integer) As String
            Dim linha As New DALENSINOBASICO.LinhaMatricula(pkLinhaMatricula)
            Dim matriz = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                                   DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar") _
                         .From(DALENSINOBASICO.OfertaTurno.Schema) _
                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .Where(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(linha.Fk_OfertaTurno) _
                         .ExecuteDataSet().Tables(0)
            If matriz.Rows.Count = 0 Then Return "-1"
            Dim matricula As New DALENSINOBASICO.Matricula(linha.Fk_Matricula)
            Dim anoLectivo = New DALENSINOBASICO.Turma(matricula.Fk_Turma).AnoLectivo
            Return GetFinalScoreByMatricula(notaExame1Fase, notaExame2Fase, acores, nivelEnsino, externo, anoLectivo, linha.Fk_Matricula,
                                            matriz.Rows(0).Try("Fk_Disciplina", 0), matriz.Rows(0).Try("Fk_GrupoOpcaoDisciplinar", 0))
        End Function

        ''' <summary>
        ''' The student's exam record in the subject and school year (M_RegistoExames) in the form its callers pass on to
        ''' GetScoreByCallsAndDiscipline and GetFinalScoreBy*: the first call's mark, the second call's mark (as recorded,
        ''' "" when none) and whether the student sat it as an external one. Empty marks and False with no record.
        ''' </summary>
        ''' <remarks>The fourth argument (1 from most callers, the school from EB079) does not narrow the read: there is one record per student, subject and year.</remarks>
        Public Shared Function GetScores(pkAluno As Integer, pkDisciplina As Integer, anoLectivo As Integer, fase As Integer) As Tuple(Of String, String, Boolean)
            Dim registo = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RegistoExame.Schema) _
                          .Where(DALENSINOBASICO.RegistoExame.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                          .And(DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                          .And(DALENSINOBASICO.RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                          .ExecuteSingle(Of DALENSINOBASICO.RegistoExame)()
            If registo Is Nothing Then Return Tuple.Create("", "", False)
            Dim nota1 = If(registo.NotaExame1FaseHasValue, registo.NotaExame1Fase.ToString(), "")
            Dim nota2 = If(registo.NotaExame2FaseHasValue, registo.NotaExame2Fase.ToString(), "")
            Return Tuple.Create(nota1, nota2, registo.AlunoExterno)
        End Function

        ''' <summary>
        ''' The last term (3, 2 or 1) that has a mark ("" and "--" are none). Without PIEF the year's mark is always the
        ''' third term's; with PIEF, and no mark at all, it is also the third.
        ''' </summary>
        Public Shared Function DaUltimoPeriodoComNotas(pief As Boolean, nota1P As String, nota2P As String, nota3P As String) As Integer
            If Not pief Then Return 3
            Dim notas = {nota1P, nota2P, nota3P}
            For periodo = 3 To 1 Step -1
                If TemNota(notas(periodo - 1)) Then Return periodo
            Next
            Return 3
        End Function

        ''' <summary>
        ''' The mark of DaUltimoPeriodoComNotas.
        ''' </summary>
        Public Shared Function DaUltimaNotaPeriodo(pief As Boolean, nota1P As String, nota2P As String, nota3P As String) As String
            Return {nota1P, nota2P, nota3P}(DaUltimoPeriodoComNotas(pief, nota1P, nota2P, nota3P) - 1)
        End Function

        Private Shared Function TemNota(nota As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(nota) AndAlso nota.Trim() <> "--"
        End Function

        Private Shared Function Percentagem(nota As String) As Double
            Dim v As Double
            If String.IsNullOrWhiteSpace(nota) OrElse Not Double.TryParse(nota.Trim().TrimEnd("%"c).Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return -1
            Return v
        End Function

    End Class
End Namespace
