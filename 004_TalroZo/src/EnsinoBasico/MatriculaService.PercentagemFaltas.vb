Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' For every enrolment of the class: the highest share, in whole percent (rounded down), that its absences
        ''' counted for the limits (unjustified and disciplinary, as in the absence sums) reach in a subject of that
        ''' subject offer's MaximoFaltas, over all the class's subjects or only pkMatrizCurricular when above 0. 50 is
        ''' half the maximum, 100 or more the maximum reached; an enrolment without absences, or a subject with no
        ''' maximum set, gives 0.
        ''' </summary>
        Public Function Get_PercentagemFaltas(pkTurma As Integer, pkMatrizCurricular As Integer) As Dictionary(Of Integer, Integer)
            Return PercentagensFaltas(pkTurma, pkMatrizCurricular, False, Nothing)
        End Function

        ''' <summary>
        ''' Get_PercentagemFaltas over several classes, in one dictionary keyed by enrolment.
        ''' </summary>
        Public Function Get_PercentagemFaltas(pksTurma As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            For Each pkTurma In pksTurma.Distinct()
                For Each kv In Get_PercentagemFaltas(pkTurma, 0)
                    res(kv.Key) = kv.Value
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' Get_PercentagemFaltas over all the class's subjects, each subject's count adding the absences the student
        ''' brought from the class left on a class change (faltasMT, by subject, option group and subject type); with
        ''' vocacionalContagemPorHoras the class's absences count their hours (lesson start to end) instead of one each.
        ''' </summary>
        Public Function Get_PercentagemFaltasMaxima(pkTurma As Integer, vocacionalContagemPorHoras As Boolean, faltasMT As FaltasMTInicialController.FaltasMTAluno) As Dictionary(Of Integer, Integer)
            Return PercentagensFaltas(pkTurma, 0, vocacionalContagemPorHoras, faltasMT)
        End Function

        Private Function PercentagensFaltas(pkTurma As Integer, pkMatrizCurricular As Integer, contagemPorHoras As Boolean, faltasMT As FaltasMTInicialController.FaltasMTAluno) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            Dim alunoDaMatricula As New Dictionary(Of Integer, Integer)
            Dim dtMatriculas = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno).From(Matricula.Schema) _
                               .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dtMatriculas.Rows
                res(r.Try(Matricula.Columns.Pk_Matricula, 0)) = 0
                alunoDaMatricula(r.Try(Matricula.Columns.Pk_Matricula, 0)) = r.Try(Matricula.Columns.Fk_Aluno, 0)
            Next
            If res.Count = 0 Then Return res

            ' The class's subject offers, with their maximum and what keys the carried-over absences.
            Dim qOfertas = DB.Select(OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " Pk_OfertaCurricular",
                                     OfertaCurricular.MaximoFaltasColumn.QualifiedName & " MaximoFaltas",
                                     MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " IdDisciplina",
                                     MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " IdGrupo",
                                     CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " IdTipo") _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma)
            If pkMatrizCurricular > 0 Then qOfertas.And(OfertaCurricular.Fk_MatrizCurricularColumn).IsEqualTo(pkMatrizCurricular)
            Dim ofertas = qOfertas.ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()

            ' The class's absences counted for the limits, one row each.
            Dim dtFaltas = DB.Select(LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula",
                                     OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " Pk_OfertaCurricular",
                                     MatriculaFaltum.HoraInicioColumn.QualifiedName & " HoraInicio",
                                     MatriculaFaltum.HoraTermoColumn.QualifiedName & " HoraTermo") _
                .From(MatriculaFaltum.Schema) _
                .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .Where(LinhaMatricula.Fk_MatriculaColumn).In(res.Keys.ToList()) _
                .And(MatriculaFaltum.Fk_TipoFaltaColumn).In(CInt(TipoFaltaEnum.FI), CInt(TipoFaltaEnum.FD)) _
                .ExecuteDataSet().Tables(0)
            Dim faltas As New Dictionary(Of String, Double)
            For Each r As DataRow In dtFaltas.Rows
                Dim chave = r.Try("Fk_Matricula", 0) & "_" & r.Try("Pk_OfertaCurricular", 0)
                Dim valor As Double = If(contagemPorHoras, UtilService.CalculaDiferencaEntreHoras(r.Try("HoraInicio", ""), r.Try("HoraTermo", "")).TotalHours, 1)
                faltas(chave) = faltas.Try(chave, 0) + valor
            Next

            For Each pkMatricula In res.Keys.ToList()
                For Each oferta In ofertas
                    Dim total = faltas.Try(pkMatricula & "_" & oferta.Try("Pk_OfertaCurricular", 0), 0.0)
                    If faltasMT IsNot Nothing Then total += faltasMT.GetTotalFaltas(alunoDaMatricula(pkMatricula), oferta.Try("IdDisciplina", 0), oferta.Try("IdGrupo", 0), oferta.Try("IdTipo", 0))
                    Dim percentagem = PercentagemDoMaximoFaltas(total, oferta.Try("MaximoFaltas", ""))
                    If percentagem > res(pkMatricula) Then res(pkMatricula) = percentagem
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' numFaltas as a whole percentage (rounded down) of the maximum, which the offer keeps as text; no maximum
        ''' (empty, not a number, 0 or less) gives 0.
        ''' </summary>
        Public Shared Function PercentagemDoMaximoFaltas(numFaltas As Double, maximoFaltas As String) As Integer
            Dim maximo As Double
            If Not Double.TryParse(If(maximoFaltas, "").Trim(), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, maximo) OrElse maximo <= 0 Then Return 0
            Return CInt(Math.Floor(numFaltas * 100 / maximo))
        End Function

    End Class
End Namespace
