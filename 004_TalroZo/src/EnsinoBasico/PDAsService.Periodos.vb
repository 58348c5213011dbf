Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    ''' <summary>
    ''' The lessons and absences of the classes assessed by periods (1 to 3 of the school year of
    ''' school 1; any other period is the whole year), per enrolment line, as the Semestres
    ''' PDAService counts them per moment: planned lessons = the line's stored count for the
    ''' period (PrevistasDada, or PrevistasDadasIntercalare for the interim), else the class's
    ''' timetable lessons of the subject and shift dated in the period (H_Horario, regular
    ''' application); given lessons = the numbered summaries of the class, subject and shift dated
    ''' in the period when counted by summaries (usaSumarios), else the stored count (the
    ''' summaries when there is none); absences = the line's absence rows dated in the period, by
    ''' type (TipoFaltaEnum).
    ''' </summary>
    Partial Public Class PDAsService

        ''' <summary>The regular application in H_Horario.AplicacaoOrigem (MilaLia.Core AppItem.EnsinoBasico).</summary>
        Private Const AppRegular As Integer = 2

        ''' <summary>
        ''' One student's lessons and absences in the period: one subject (and option group) of
        ''' the class, or every subject added up when pkDisciplina is 0. ateHoje stops the period
        ''' at today; limitaPelaMatricula starts it at the enrolment date and ends it at the date
        ''' the enrolment left the class (a situation other than enrolled or kept).
        ''' </summary>
        Public Function DaPDAsEFaltasAluno(anoLectivo As Integer, pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer,
                                           usaSumarios As Boolean, ateHoje As Boolean, pkGrupoOpcaoDisciplinar As Integer, pkTurma As Integer,
                                           limitaPelaMatricula As Boolean) As DTOPDAFaltasAluno
            Dim matricula As New Matricula(pkMatricula)
            If pkTurma = 0 Then pkTurma = matricula.Fk_Turma
            If anoLectivo = 0 Then anoLectivo = New Turma(pkTurma).AnoLectivo
            Dim datas = DatasPeriodo(anoLectivo, periodo, False, False)
            If datas Is Nothing Then Return Vazio(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)
            datas = Limita(datas, ateHoje, If(limitaPelaMatricula, matricula, Nothing))

            Dim linhas = Calcula(pkTurma, pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar, {periodo}, datas, usaSumarios, True, False, True)
            Return Aluno(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar, linhas)
        End Function

        ''' <summary>
        ''' The same up to the period's interim date (the enrolment's class and school year), with
        ''' the interim stored counts.
        ''' </summary>
        Public Function DaPDAsEFaltasIntercalarAluno(pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, usaSumarios As Boolean,
                                                     pkGrupoOpcaoDisciplinar As Integer) As DTOPDAFaltasAluno
            Dim matricula As New Matricula(pkMatricula)
            Dim datas = DatasPeriodo(New Turma(matricula.Fk_Turma).AnoLectivo, periodo, True, False)
            If datas Is Nothing Then Return Vazio(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)
            Dim linhas = Calcula(matricula.Fk_Turma, pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar, {periodo}, datas, usaSumarios, True, True, True)
            Return Aluno(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar, linhas)
        End Function

        ''' <summary>
        ''' Every enrolment line of the class in the period (from the year's start up to the
        ''' period's end when acumulado, the stored counts of those periods added up).
        ''' </summary>
        Public Function DaPDAsEFaltasTurma(pkTurma As Integer, periodo As Integer, acumulado As Boolean, usaSumarios As Boolean) As List(Of DTOPDAFaltasAluno)
            Dim datas = DatasPeriodo(New Turma(pkTurma).AnoLectivo, periodo, False, acumulado)
            If datas Is Nothing Then Return New List(Of DTOPDAFaltasAluno)
            Dim periodos = If(acumulado AndAlso periodo >= 1 AndAlso periodo <= 3, Enumerable.Range(1, periodo).ToArray(), {periodo})
            Return Calcula(pkTurma, 0, 0, 0, periodos, datas, usaSumarios, True, False, True).Select(Function(x) x.Pda).ToList()
        End Function

        ''' <summary>Every enrolment line of the class in the period, without absences.</summary>
        Public Function DaPDAsTurmaSemFaltas(pkTurma As Integer, periodo As Integer, usaSumarios As Boolean) As List(Of DTOPDAFaltasAluno)
            Dim datas = DatasPeriodo(New Turma(pkTurma).AnoLectivo, periodo, False, False)
            If datas Is Nothing Then Return New List(Of DTOPDAFaltasAluno)
            Return Calcula(pkTurma, 0, 0, 0, {periodo}, datas, usaSumarios, False, False, True).Select(Function(x) x.Pda).ToList()
        End Function

        ''' <summary>
        ''' The lines of the class's subject (option group) on the shift offers given, with the
        ''' lessons planned (timetable) and given (summaries) and the absences of the period worked
        ''' out again, not read from the stored counts: what TurmaServiceNovoLayout stores as the
        ''' period's counts.
        ''' </summary>
        Public Function DaListaAulasPDAeFaltas(anoLectivo As Integer, pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer),
                                               periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOAlunoESintese)
            Dim res As New List(Of DTOAlunoESintese)
            Dim datas = DatasPeriodo(anoLectivo, periodo, False, False)
            If datas Is Nothing Then Return res
            Dim ofertas = If(pksOfertaTurno, Enumerable.Empty(Of Integer)()).Where(Function(x) x <> 0).ToList()
            For Each l In Calcula(pkTurma, 0, pkDisciplina, pkGrupoOpcaoDisciplinar, {periodo}, datas, True, True, False, False)
                If ofertas.Count > 0 AndAlso Not ofertas.Contains(l.Pda.PK_OfertaTurno) Then Continue For
                res.Add(New DTOAlunoESintese(l.Pda.PK_Matricula, "", 0, 0, l.TransitaAno, l.Pda.AulasPrevistas, l.Pda.AulasDadas,
                                             l.Pda.FaltasJustificadas, l.Pda.FaltasInjustificadas, l.Pda.FaltasDisciplinares, 0,
                                             l.Situacao, 0, "", "", l.IdLinha, l.Pda.PK_OfertaTurno))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The enrolment's lines in the class between two dates (a period of the class's own
        ''' calendar), periodo naming the stored counts to read; lessons given by the summaries.
        ''' </summary>
        Friend Function DaPDAsMatriculaEntreDatas(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, inicio As Date, fim As Date) As List(Of DTOPDAFaltasAluno)
            Return Calcula(pkTurma, pkMatricula, 0, 0, {periodo}, Tuple.Create(inicio.Date, fim.Date), True, True, False, True).Select(Function(x) x.Pda).ToList()
        End Function

#Region "Contagem"

        Private Class LinhaPDA
            Public IdLinha As Integer
            Public TransitaAno As Boolean
            Public Situacao As Integer
            Public Pda As DTOPDAFaltasAluno
        End Class

        Private Shared Function Vazio(pkMatricula As Integer, pkDisciplina As Integer, pkGrupo As Integer) As DTOPDAFaltasAluno
            Return New DTOPDAFaltasAluno(pkMatricula, 0, 0, 0, 0, 0, pkDisciplina, 0, pkGrupo, False)
        End Function

        ''' <summary>The student's lines added up (all of them, or those of the subject and group).</summary>
        Private Shared Function Aluno(pkMatricula As Integer, pkDisciplina As Integer, pkGrupo As Integer, linhas As List(Of LinhaPDA)) As DTOPDAFaltasAluno
            Dim pdas = linhas.Select(Function(x) x.Pda).ToList()
            Dim res As New DTOPDAFaltasAluno(pkMatricula, pdas.Sum(Function(x) x.AulasPrevistas), pdas.Sum(Function(x) x.AulasDadas),
                                             pdas.Sum(Function(x) x.FaltasJustificadas), pdas.Sum(Function(x) x.FaltasInjustificadas),
                                             pdas.Sum(Function(x) x.FaltasDisciplinares), pkDisciplina,
                                             If(pkDisciplina <> 0 AndAlso pdas.Count = 1, pdas(0).PK_OfertaTurno, 0), pkGrupo, False)
            res.FaltasMaterial = pdas.Sum(Function(x) x.FaltasMaterial)
            res.FaltasTPC = pdas.Sum(Function(x) x.FaltasTPC)
            Return res
        End Function

        ''' <summary>
        ''' The period's first and last day of the school year (school 1), the interim end with
        ''' intercalar, from the first period's start with acumulado; Nothing when the year is not
        ''' set up.
        ''' </summary>
        Private Shared Function DatasPeriodo(anoLectivo As Integer, periodo As Integer, intercalar As Boolean, acumulado As Boolean) As Tuple(Of Date, Date)
            Dim ano = DALIDENT.DB.Select().From(DALIDENT.AnoLectivo.Schema).
                Where(DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1).
                And(DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo).
                ExecuteSingle(Of DALIDENT.AnoLectivo)()
            If ano Is Nothing Then Return Nothing
            Dim inicio, fim As Date
            Select Case periodo
                Case 1
                    inicio = ano.P1DataInicio : fim = If(intercalar, ano.P1DataFimIntercalar, ano.P1DataFim)
                Case 2
                    inicio = ano.P2DataInicio : fim = If(intercalar, ano.P2DataFimIntercalar, ano.P2DataFim)
                Case 3
                    inicio = ano.P3DataInicio : fim = If(intercalar, ano.P3DataFimIntercalar, ano.P3DataFim)
                Case Else
                    inicio = ano.P1DataInicio : fim = ano.P3DataFim
            End Select
            If acumulado Then inicio = ano.P1DataInicio
            Return Tuple.Create(inicio.Date, fim.Date)
        End Function

        ''' <summary>
        ''' The dates cut at today (ateHoje) and at the enrolment's stay in the class (from its
        ''' date; up to its situation's date once it is no longer enrolled or kept).
        ''' </summary>
        Private Shared Function Limita(datas As Tuple(Of Date, Date), ateHoje As Boolean, matricula As Matricula) As Tuple(Of Date, Date)
            Dim inicio = datas.Item1, fim = datas.Item2
            If ateHoje AndAlso Today < fim Then fim = Today
            If matricula IsNot Nothing AndAlso Not matricula.IsNew Then
                If matricula.DataMatriculaHasValue AndAlso matricula.DataMatricula.Date > inicio Then inicio = matricula.DataMatricula.Date
                If matricula.DataSituacaoDaMatriculaHasValue AndAlso
                   matricula.Fk_SituacaoDaMatricula <> SituacaoMatricula.Matriculado AndAlso matricula.Fk_SituacaoDaMatricula <> SituacaoMatricula.Permanencias AndAlso
                   matricula.DataSituacaoDaMatricula.Date < fim Then fim = matricula.DataSituacaoDaMatricula.Date
            End If
            Return Tuple.Create(inicio, fim)
        End Function

        ''' <summary>
        ''' The lines of the class (of one enrolment when pkMatricula is given; of one subject and
        ''' option group when pkDisciplina is given) with their counts between the dates.
        ''' leRegistos reads the stored counts of the periods; without it the counts are worked out.
        ''' </summary>
        Private Function Calcula(pkTurma As Integer, pkMatricula As Integer, pkDisciplina As Integer, pkGrupo As Integer, periodos As IEnumerable(Of Integer),
                                 datas As Tuple(Of Date, Date), usaSumarios As Boolean, comFaltas As Boolean, intercalar As Boolean,
                                 leRegistos As Boolean) As List(Of LinhaPDA)
            Dim res As New List(Of LinhaPDA)
            Dim inicio = datas.Item1, fim = datas.Item2

            Dim q = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula",
                              LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " Fk_OfertaTurno", LinhaMatricula.TransitaAnoColumn.QualifiedName & " TransitaAno",
                              LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_SituacaoMatricula", OfertaTurno.NumeroColumn.QualifiedName & " Numero",
                              MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina", MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma)
            If pkMatricula <> 0 Then q = q.And(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(pkMatricula)
            If pkDisciplina <> 0 Then
                q = q.And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(pkDisciplina)
                q = q.And(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn).IsEqualTo(pkGrupo)
            End If
            Dim linhas = q.ExecuteDataSet().Tables(0)
            If linhas.Rows.Count = 0 OrElse fim < inicio Then Return res

            Dim idsLinhas = linhas.Distinct(Of Integer)("Pk_LinhaMatricula").ToList()
            Dim idsOfertas = linhas.Distinct(Of Integer)("Fk_OfertaTurno").ToList()

            ' The stored counts of the periods, added up per line.
            Dim registos As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
            If leRegistos Then
                Dim lista As IEnumerable(Of Tuple(Of Integer, Integer, Integer))
                If intercalar Then
                    lista = DB.Select().From(PrevistasDadasIntercalare.Schema).
                        Where(PrevistasDadasIntercalare.Columns.Fk_LinhaMatricula).In(idsLinhas).
                        And(PrevistasDadasIntercalare.Columns.Periodo).In(periodos.ToList()).
                        ExecuteAsCollection(Of PrevistasDadasIntercalareCollection)().
                        Select(Function(x) Tuple.Create(x.Fk_LinhaMatricula, x.AulasPrevistas, x.AulasDadas)).ToList()
                Else
                    lista = DB.Select().From(PrevistasDada.Schema).
                        Where(PrevistasDada.Columns.Fk_LinhaMatricula).In(idsLinhas).
                        And(PrevistasDada.Columns.Periodo).In(periodos.ToList()).
                        ExecuteAsCollection(Of PrevistasDadaCollection)().
                        Select(Function(x) Tuple.Create(x.Fk_LinhaMatricula, x.AulasPrevistas, x.AulasDadas)).ToList()
                End If
                registos = lista.GroupBy(Function(x) x.Item1).ToDictionary(Function(g) g.Key, Function(g) Tuple.Create(g.Sum(Function(x) x.Item2), g.Sum(Function(x) x.Item3)))
            End If

            ' Numbered summaries of the class per shift offer and subject.
            Dim sumarios = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EnsinoBasico,
                "SELECT " & ProfessorSumario.Columns.Fk_OfertaTurno & " Fk_OfertaTurno, " & ProfessorSumario.Columns.Fk_Disciplina & " Fk_Disciplina, COUNT(*) NSumarios" &
                " FROM " & ProfessorSumario.Schema.TableName &
                " WHERE " & ProfessorSumario.Columns.Fk_Turma & " = @turma" &
                " AND " & ProfessorSumario.Columns.DataSumario & " BETWEEN @inicio AND @fim" &
                " AND ISNULL(" & ProfessorSumario.Columns.SemNumeracao & ", 0) = 0" &
                " GROUP BY " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & ProfessorSumario.Columns.Fk_Disciplina,
                MilaLia.Core.SQL.Parameter("turma", pkTurma), MilaLia.Core.SQL.Parameter("inicio", inicio), MilaLia.Core.SQL.Parameter("fim", fim)).
                Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) r.Try("Fk_OfertaTurno", 0) & "#" & r.Try("Fk_Disciplina", 0), Function(r) r.Try("NSumarios", 0))

            ' Timetable lessons of the class per subject, option group and shift number.
            Dim horario = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.BD_HORARIO,
                "SELECT " & DALIDENT.Horario.Columns.Fk_Disciplina & " Fk_Disciplina, ISNULL(" & DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) Fk_GrupoOpcaoDisciplinar, " &
                "ISNULL(" & DALIDENT.Horario.Columns.NumeroTurno & ", 0) NumeroTurno, COUNT(*) Aulas" &
                " FROM " & DALIDENT.Horario.Schema.TableName &
                " WHERE " & DALIDENT.Horario.Columns.Fk_Turma & " = @turma" &
                " AND " & DALIDENT.Horario.Columns.AplicacaoOrigem & " = @app" &
                " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0" &
                " AND " & DALIDENT.Horario.Columns.Dia & " BETWEEN @inicio AND @fim" &
                " GROUP BY " & DALIDENT.Horario.Columns.Fk_Disciplina & ", ISNULL(" & DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar & ", 0), ISNULL(" & DALIDENT.Horario.Columns.NumeroTurno & ", 0)",
                MilaLia.Core.SQL.Parameter("turma", pkTurma), MilaLia.Core.SQL.Parameter("app", AppRegular),
                MilaLia.Core.SQL.Parameter("inicio", inicio), MilaLia.Core.SQL.Parameter("fim", fim)).Rows.Cast(Of DataRow)().ToList()

            ' The lines' absences by type.
            Dim faltas As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
            If comFaltas Then
                Dim dtFaltas = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EnsinoBasico,
                    "SELECT " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " Fk_LinhaMatricula, " & MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta, COUNT(*) Faltas" &
                    " FROM " & MatriculaFaltum.Schema.TableName & " F" &
                    " JOIN " & LinhaMatricula.Schema.TableName & " L ON L." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = F." & MatriculaFaltum.Columns.Fk_LinhaMatricula &
                    " JOIN " & OfertaTurno.Schema.TableName & " OT ON OT." & OfertaTurno.Columns.Pk_OfertaTurno & " = L." & LinhaMatricula.Columns.Fk_OfertaTurno &
                    " JOIN " & OfertaCurricular.Schema.TableName & " OC ON OC." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = OT." & OfertaTurno.Columns.Fk_OfertaCurricular &
                    " WHERE OC." & OfertaCurricular.Columns.Fk_Turma & " = @turma" &
                    " AND F." & MatriculaFaltum.Columns.DataFalta & " BETWEEN @inicio AND @fim" &
                    " GROUP BY " & MatriculaFaltum.Columns.Fk_LinhaMatricula & ", " & MatriculaFaltum.Columns.Fk_TipoFalta,
                    MilaLia.Core.SQL.Parameter("turma", pkTurma), MilaLia.Core.SQL.Parameter("inicio", inicio), MilaLia.Core.SQL.Parameter("fim", fim))
                For Each r As DataRow In dtFaltas.Rows
                    Dim idLinha = r.Try("Fk_LinhaMatricula", 0)
                    If Not faltas.ContainsKey(idLinha) Then faltas(idLinha) = New Dictionary(Of Integer, Integer)
                    faltas(idLinha)(r.Try("Fk_TipoFalta", 0)) = r.Try("Faltas", 0)
                Next
            End If

            For Each r As DataRow In linhas.Rows
                Dim idLinha = r.Try("Pk_LinhaMatricula", 0)
                Dim idOferta = r.Try("Fk_OfertaTurno", 0)
                Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                Dim idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim numero = r.Try("Numero", 0)

                Dim nSumarios = sumarios.Try(idOferta & "#" & idDisciplina, 0)
                Dim nHorario = horario.Where(Function(h) h.Try("Fk_Disciplina", 0) = idDisciplina AndAlso h.Try("Fk_GrupoOpcaoDisciplinar", 0) = idGrupo AndAlso
                                                         (h.Try("NumeroTurno", 0) = 0 OrElse h.Try("NumeroTurno", 0) = numero)).
                                       Sum(Function(h) h.Try("Aulas", 0))
                Dim registo As Tuple(Of Integer, Integer) = Nothing
                registos.TryGetValue(idLinha, registo)

                Dim previstas = If(registo IsNot Nothing, registo.Item1, nHorario)
                Dim dadas = If(usaSumarios OrElse registo Is Nothing, nSumarios, registo.Item2)
                Dim tipos As Dictionary(Of Integer, Integer) = Nothing
                faltas.TryGetValue(idLinha, tipos)
                Dim f = Function(t As TipoFaltaEnum) If(tipos Is Nothing, 0, tipos.Try(CInt(t), 0))

                Dim pda As New DTOPDAFaltasAluno(r.Try("Fk_Matricula", 0), previstas, dadas, f(TipoFaltaEnum.FJ), f(TipoFaltaEnum.FI), f(TipoFaltaEnum.FD),
                                                 idDisciplina, idOferta, idGrupo, False)
                pda.FaltasMaterial = f(TipoFaltaEnum.FM)
                pda.FaltasTPC = f(TipoFaltaEnum.TPC)
                res.Add(New LinhaPDA With {.IdLinha = idLinha, .TransitaAno = r.Try("TransitaAno", False), .Situacao = r.Try("Fk_SituacaoMatricula", 0), .Pda = pda})
            Next
            Return res
        End Function

#End Region

    End Class
End Namespace
