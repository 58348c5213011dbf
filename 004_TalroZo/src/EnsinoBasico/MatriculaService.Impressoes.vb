Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' What the print services, the record book and the class analysis read of an enrolment.
    ''' </summary>
    Partial Public Class MatriculaService

        ''' <summary>
        ''' The terms (1 to 3) that the enrolment covers. A class organised in semesters answers with its main
        ''' periods (Semestres.MomentosAvaliacaoHelper); otherwise with the terms of its school year: a term counts
        ''' when it ends on or after the enrolment date and, when the enrolment has a situation date, that date
        ''' is not before the term (a term starts the day after the one before it ends).
        ''' </summary>
        Public Function Get_PeriodosQueDataMatriculaAbrange(pkMatricula As Integer) As List(Of Integer)
            Dim m As New DALENSINOBASICO.Matricula(pkMatricula)
            Dim porSemestres = Semestres.MomentosAvaliacaoHelper.Get_PeriodosQueDataMatriculaAbrangeSeUsaSemestres(m.Fk_Turma, m.DataMatricula, m.DataSituacaoDaMatricula)
            If porSemestres.Item1 Then Return porSemestres.Item2
            Dim turma As New DALENSINOBASICO.Turma(m.Fk_Turma)
            Return PeriodosAbrangidos(New AnoLectivoService().DaDatasPeriodosAnoLectivo(turma.AnoLectivo), m.DataMatricula, m.DataSituacaoDaMatricula)
        End Function

        ''' <summary>
        ''' The terms of periodos (term: start, end) that an enrolment of dataMatricula covers, given its situation
        ''' date dataSituacao (ignored when it is no date after 1900).
        ''' </summary>
        Public Shared Function PeriodosAbrangidos(periodos As Dictionary(Of Integer, Tuple(Of Date, Date)), dataMatricula As Date, dataSituacao As Date) As List(Of Integer)
            Dim res As New List(Of Integer)
            Dim fimAnterior As Date? = Nothing
            For Each p In periodos.OrderBy(Function(x) x.Value.Item1)
                Dim inicio = If(fimAnterior.HasValue, fimAnterior.Value.AddDays(1), p.Value.Item1)
                fimAnterior = p.Value.Item2
                If dataSituacao.Year > 1900 AndAlso dataSituacao < inicio Then Continue For
                If dataMatricula <= p.Value.Item2 Then res.Add(p.Key)
            Next
            Return res
        End Function

        ''' <summary>
        ''' Whether the student repeats the school year of the class: he was enrolled the year before in a class
        ''' of the same school year (Turma.Fk_Ano).
        ''' </summary>
        Public Function VerificaAlunoRepetente(pkAluno As Integer, pkTurma As Integer, anoLectivo As Integer) As Boolean
            Dim turma As New DALENSINOBASICO.Turma(pkTurma)
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).From(DALENSINOBASICO.Matricula.Schema) _
                   .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                   .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                   .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo - 1) _
                   .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(turma.Fk_Ano).ExecuteDataSet().Tables(0).Rows.Count > 0
        End Function

        ''' <summary>
        ''' Whether the enrolment is of basic education (nursery, pre-school and the three cycles).
        ''' </summary>
        Public Function IsBasico(pkMatricula As Integer) As Boolean
            Dim nivel = CType(New DALENSINOBASICO.Matricula(pkMatricula).Fk_Nivel, NivelEnsino)
            Return {NivelEnsino.Creche, NivelEnsino.Pre, NivelEnsino.PriCiclo, NivelEnsino.SegCiclo, NivelEnsino.TerCiclo}.Contains(nivel)
        End Function

        ''' <summary>
        ''' The enrolment line of the enrolment in the subject of the curricular matrix line; 0 when there is none.
        ''' </summary>
        Public Function DaIDLinhaMatriculaPelaMatrizCurricular(pkMatricula As Integer, pkMatrizCurricular As Integer) As Integer
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula).From(DALENSINOBASICO.LinhaMatricula.Schema) _
                     .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                     .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                     .And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).ExecuteDataSet().Tables(0)
            Return If(dt.Rows.Count = 0, 0, dt.Rows(0).Try(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0))
        End Function

        ''' <summary>
        ''' The class's curricular offer of the curricular matrix line; 0 when there is none.
        ''' </summary>
        Public Function DaIDOfertaCurricularPelaTurmaMatrizCurricular(pkTurma As Integer, pkMatrizCurricular As Integer) As Integer
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).From(DALENSINOBASICO.OfertaCurricular.Schema) _
                     .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                     .And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).ExecuteDataSet().Tables(0)
            Return If(dt.Rows.Count = 0, 0, dt.Rows(0).Try(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular, 0))
        End Function

        ''' <summary>
        ''' The guardian of the enrolment (D_EncarregadoEducacao), with the postal code's parts and place and the kinship's
        ''' name; an empty one when the enrolment has none.
        ''' </summary>
        Public Function DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula As Integer) As DALDTOs.DTOEncEducacao
            Dim pkEE = New DALENSINOBASICO.Matricula(pkMatricula).Fk_EncarregadoEducacao
            Dim dto = DALIDENT.DB.Select().From(DALIDENT.EncarregadoEducacao.Schema) _
                      .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(pkEE) _
                      .ExecuteSingle(Of DALDTOs.DTOEncEducacao)()
            If dto Is Nothing Then dto = New DALDTOs.DTOEncEducacao()
            dto.PK_EncarregadoEducacao = pkEE
            If dto.Fk_CodigoPostal <> 0 Then
                Dim cp As New DALMISI.T_Codigos_Postai(dto.Fk_CodigoPostal)
                dto.CP4 = If(cp.Codigo, "")
                dto.CP3 = If(cp.CP3, "")
                dto.Localidade = If(cp.Localidade, "")
            End If
            dto.Parentesco = New DALMISI.Parentesco_Misi(dto.Tipo).Parentesco
            Return dto
        End Function

    End Class
End Namespace
