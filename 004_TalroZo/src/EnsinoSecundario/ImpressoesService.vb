' Builds a single-row DataTable summarising one student's absences and per-period grades in one
' subject for the biographical record. Grades come first from a query over enrolment lines and
' their grade rows. When that query finds nothing, the stored per-period figures in
' AdicaoCurriculoAluno are used instead, and their absence totals replace the count of individual
' absence records. Both paths reduce absences to rows of Faltas and Fk_TipoFalta, where type 1
' feeds FI and type 4 feeds FJ. A blank grade that carries an alinea code is filled from the
' lookup built by EnsinoBasico.UtilService.HashAvaliacaoAlineas.
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports ServiceStack.Text
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports System.Data.SqlClient

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

#Region "Registo Biográfico"

    ''' <summary>
    ''' The returned table has one row whose values are written positionally, so its column order
    ''' and the order of listaStg below must stay in step.
    ''' </summary>
    Public Function DaFaltasENotasAlunoRegistoBiograficoSec(pkMatricula As Integer, pkTurma As Integer, discComp As String, anoLectivo As Integer) As DataTable
        Dim utilServ As New GLOBAL_.UtilService
        Dim tabFaltasEAvaliacoes = New DataTable

        ' discComp must hold "subject#type" or "subject#type1_type2". For example, "12#3_5" gives
        ' pkDisc 12 and types "3" and "5". Input without a '#' or with a non-numeric first part
        ' throws here or on the next lines.
        Dim discc = discComp.Split("#"c)
        Dim pkDisc = CInt(discc(0))
        Dim tipoDisc As New List(Of String)

        If discc(1).Contains("_") Then
            tipoDisc = discc(1).Split("_"c).ToList()
        Else
            tipoDisc.Add(discc(1))
        End If

        ' There are fourteen columns: FT, FI, FJ, then PK_Alinea, Notas and Descricao for each of
        ' the three periods, then ID_LMN and Pk_LinhaMatricula.
        tabFaltasEAvaliacoes.Columns.Add("FT", GetType(Integer))
        tabFaltasEAvaliacoes.Columns.Add("FI", GetType(Integer))
        tabFaltasEAvaliacoes.Columns.Add("FJ", GetType(Integer))

        For i = 1 To 3
            tabFaltasEAvaliacoes.Columns.Add("PK_Alinea" & i & "P", GetType(Integer))
            tabFaltasEAvaliacoes.Columns.Add("Notas" & i & "P", GetType(String))
            tabFaltasEAvaliacoes.Columns.Add("Descricao" & i & "P", GetType(String))
        Next

        tabFaltasEAvaliacoes.Columns.Add("ID_LMN", GetType(Integer))
        tabFaltasEAvaliacoes.Columns.Add(LinhaMatricula.Columns.Pk_LinhaMatricula, GetType(Integer))
        tabFaltasEAvaliacoes.AcceptChanges()

        ' The left join to LinhaMatriculaNota keeps enrolment lines that have no grade row yet.
        ' The left join to the type correspondence keeps curricular matrices that have no subject
        ' type.
        Dim strSQLAlunos = DB.Select("DISTINCT " + LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, LinhaMatriculaNota.Columns.Nota1P + " Avaliacao1Periodo", LinhaMatriculaNota.Columns.Nota1PDescricao + " Avaliacao1PeriodoDescricao", LinhaMatriculaNota.Columns.Fk_Alinea1Periodo + " FK_Alinea1Periodo", LinhaMatriculaNota.Columns.Nota2P + " Avaliacao2Periodo", LinhaMatriculaNota.Columns.Nota2PDescricao + " Avaliacao2PeriodoDescricao", LinhaMatriculaNota.Columns.Fk_Alinea2Periodo + " FK_Alinea2Periodo", LinhaMatriculaNota.Columns.Nota3P + " Avaliacao3Periodo", LinhaMatriculaNota.Columns.Nota3PDescricao + " Avaliacao3PeriodoDescricao", LinhaMatriculaNota.Columns.Fk_Alinea3Periodo + " FK_Alinea3Periodo", MatrizCurricular.Columns.Fk_Disciplina, Matricula.Columns.Pk_Matricula, OfertaCurricular.Fk_TurmaColumn.QualifiedName, LinhaMatricula.Columns.TransitaAno + " TransitaAno", Matricula.Columns.Fk_Aluno + " Fk_Aluno", CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)

        Dim parametros As New List(Of SqlParameter) From {
            MilaLia.Core.SQL.Parameter("pkTurma", pkTurma),
            MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisc),
            MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo)
        }
        ' Each subject type gets its own named parameter, so two types produce "IN (@tipoDisc0,
        ' @tipoDisc1)".
        Dim tipoDiscNomes As New List(Of String)
        For idx = 0 To tipoDisc.Count - 1
            tipoDiscNomes.Add("@tipoDisc" & idx)
            parametros.Add(MilaLia.Core.SQL.Parameter("tipoDisc" & idx, tipoDisc(idx)))
        Next

        ' The IS NULL branch lets rows through when the matrix has no type correspondence,
        ' matching the left outer join above.
        Dim strSQLWhere = " WHERE " + Matricula.Columns.Pk_Matricula + " = " + pkMatricula.ToString + " AND " + Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Fk_Turma + " = " + pkTurma.ToString + " AND " + MatrizCurricular.Columns.Fk_Disciplina + " = " + pkDisc.ToString + " AND " + Turma.Columns.AnoLectivo + " = " + anoLectivo.ToString + " AND (" + CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina + " IN (" + String.Join(", ", tipoDiscNomes) + ") OR " + CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina + " IS NULL)"

        Dim query = strSQLAlunos.BuildSqlStatement() + strSQLWhere


        Dim notas = MilaLia.Core.SQL.Q(BASICO, query, MilaLia.Core.SQL.Parameter("pkMatricula", pkMatricula), parametros.ToArray())


        ' For anoLectivo N, the absence window runs from 1 September of N to 31 August of N+1.
        Dim inicio1PeriodoLetivo = New DateTime(anoLectivo, 9, 1)
        Dim fim3PeriodoLetivo = New DateTime(anoLectivo + 1, 8, 31)
        Dim faltasD = New DataTable

        ' No enrolment-line row matched, so the subject is looked up as a curriculum addition for
        ' this enrolment. Its stored per-period absence counts are used in place of individual
        ' absence records.
        If notas.Rows.Count = 0 Then
            strSQLAlunos = DB.Select(AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo + " AS FI1P",
                                        AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo + " AS FI2P",
                                        AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo + " AS FI3P",
                                        AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo + " AS FJ1P",
                                        AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo + " AS FJ2P",
                                        AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo + " AS FJ3P",
                                        AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo + " AS FK_Alinea1Periodo",
                                        AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo + " AS FK_Alinea2Periodo",
                                        AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo + " AS FK_Alinea3Periodo",
                                        AdicaoCurriculoAluno.Columns.Nota1P + " AS Avaliacao1Periodo",
                                        AdicaoCurriculoAluno.Columns.Nota2P + " AS Avaliacao2Periodo",
                                        AdicaoCurriculoAluno.Columns.Nota3P + " AS Avaliacao3Periodo",
                                        AdicaoCurriculoAluno.Columns.Nota1PDescricao + " AS Avaliacao1PeriodoDescricao",
                                        AdicaoCurriculoAluno.Columns.Nota2PDescricao + " AS Avaliacao2PeriodoDescricao",
                                        AdicaoCurriculoAluno.Columns.Nota3PDescricao + " AS Avaliacao3PeriodoDescricao",
                                        Matricula.Fk_AlunoColumn.QualifiedName + " Fk_Aluno", "0 " + LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, "0 " + LinhaMatricula.Columns.Pk_LinhaMatricula).From(
                               AdicaoCurriculoAluno.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).Where(
                               AdicaoCurriculoAluno.Columns.Fk_Disciplina).IsEqualTo(pkDisc).And(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula)

            ' The fallback select returns 0 for Pk_LinhaMatriculaNota and Pk_LinhaMatricula, so
            ' those outputs read 0 on this path.
            notas = strSQLAlunos.ExecuteDataSet.Tables(0)

            ' The fallback query has no TransitaAno column, so it is added here and filled per row
            ' from MatriculaService.
            notas.Columns.Add(LinhaMatricula.Columns.TransitaAno, GetType(Boolean))


            ' faltasD is given the same two columns as the aggregate query in the other branch, so
            ' the summing code below handles both paths alike.
            faltasD.Columns.Add("Faltas", GetType(Integer))
            faltasD.Columns.Add("Fk_TipoFalta", GetType(Integer))

            Dim transita = New MatriculaService().VerificaAlunoTransitouPelaMatricula(pkMatricula)

            For Each nota As DataRow In notas.Rows

                Dim fi = 0
                Dim fj = 0

                ' TryGetValue falls back to 0 for a missing or null count. For example, FI values
                ' of 2, null and 1 across the periods sum to fi = 3.
                For i = 1 To 3
                    fi += utilServ.TryGetValue(nota("FI" & i & "P"), 0)
                    fj += utilServ.TryGetValue(nota("FJ" & i & "P"), 0)
                Next

                ' Unjustified totals are recorded as type 1 and justified totals as type 4, the
                ' same codes the other branch filters on.
                faltasD.Rows.Add(fi, 1)
                faltasD.Rows.Add(fj, 4)
                nota("TransitaAno") = transita
                nota.AcceptChanges()
            Next
        Else
            ' This counts individual absence records per type for the enrolment and subject,
            ' restricted to types 1 and 4 within the school-year window. The result has at most
            ' one row per type.
            query = "SELECT COUNT(" + MatriculaFaltum.Columns.Fk_TipoFalta + ") AS Faltas, " + MatriculaFaltum.Columns.Fk_TipoFalta + " AS Fk_TipoFalta FROM " + Tables.MatriculaFaltum + " JOIN " + Tables.LinhaMatricula + " ON " + MatriculaFaltum.Columns.Fk_LinhaMatricula + " = " + LinhaMatricula.Columns.Pk_LinhaMatricula + " JOIN " + Tables.OfertaTurno + " ON " + LinhaMatricula.Columns.Fk_OfertaTurno + " = " + OfertaTurno.Columns.Pk_OfertaTurno + " JOIN " + Tables.OfertaCurricular + " ON " + OfertaTurno.Columns.Fk_OfertaCurricular + " = " + OfertaCurricular.Columns.Pk_OfertaCurricular + " JOIN " + Tables.MatrizCurricular + " ON " + OfertaCurricular.Columns.Fk_MatrizCurricular + " = " + MatrizCurricular.Columns.Pk_MatrizCurricular + " WHERE " + LinhaMatricula.Columns.Fk_Matricula + " = @pkMatricula AND " + MatrizCurricular.Columns.Fk_Disciplina + " = @pkDisciplina AND " + utilServ.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "inicio1P", "fim3P") + " AND " + MatriculaFaltum.Columns.Fk_TipoFalta + " IN (1, 4) GROUP BY " + MatriculaFaltum.Columns.Fk_TipoFalta

            faltasD = MilaLia.Core.SQL.Q(BASICO, query, MilaLia.Core.SQL.Parameter("pkMatricula", pkMatricula),
                             MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisc),
                             MilaLia.Core.SQL.Parameter("inicio1P", inicio1PeriodoLetivo.Date),
                             MilaLia.Core.SQL.Parameter("fim3P", fim3PeriodoLetivo.Date)
            )
        End If

        faltasD.AcceptChanges()
        notas.AcceptChanges()

        Dim listaInt = New List(Of Integer)

        For i = 1 To 3
            ' Alinea codes are gathered from every row and every period, so the lookup can resolve
            ' any code read from the first row below.
            listaInt.AddRange(notas.Distinct("FK_Alinea" & i & "Periodo"))
        Next
        Dim hash = EnsinoBasico.UtilService.HashAvaliacaoAlineas(listaInt)
        Dim listaStg = New List(Of String)
        ' Each type's rows are summed rather than taken singly, because the fallback path adds one
        ' pair of rows per result row. Try defaults a null count to 0.
        Dim flrRows = faltasD.Select("Fk_TipoFalta = 1")
        Dim flr = flrRows.Sum(Function(x) x.Try("Faltas", 0))
        Dim flsRows = faltasD.Select("Fk_TipoFalta = 4")
        Dim fls = flsRows.Sum(Function(x) x.Try("Faltas", 0))

        ' FT is the total of both types, FI takes type 1 and FJ takes type 4, following the column
        ' order set up at the start.
        listaStg.Add((fls + flr).ToString)
        listaStg.Add((flr).ToString)
        listaStg.Add((fls).ToString)

        ' This is reached when the fallback also found nothing. It writes zero codes and "--"
        ' placeholders for the three periods. Only twelve values are supplied, so ID_LMN and
        ' Pk_LinhaMatricula stay at their column defaults.
        If notas.Rows.Count = 0 Then
            listaStg.Add(CStr(0))
            listaStg.Add("--")
            listaStg.Add("--")
            listaStg.Add(CStr(0))
            listaStg.Add("--")
            listaStg.Add("--")
            listaStg.Add(CStr(0))
            listaStg.Add("--")
            listaStg.Add("--")
        Else
            ' Only the first result row supplies grades and identifiers. Any further rows only
            ' contribute alinea codes to the lookup.
            Dim nota As DataRow = notas.Rows(0)

            For c = 1 To 3
                Dim valor As String = nota.Try("Avaliacao" & c & "Periodo")
                Dim descricao As String = nota.Try("Avaliacao" & c & "PeriodoDescricao")
                Dim codigo As Integer = nota.Try("FK_Alinea" & c & "Periodo", 0)

                ' A grade with no value but a positive alinea code takes its value and description
                ' from the alinea lookup. A code of 0 leaves the blank grade as it is.
                If valor.Trim = "" AndAlso codigo > 0 Then
                    Dim alinea = hash(codigo)
                    valor = alinea.Valor
                    ' Mid takes the third and fourth characters of the following year, so a
                    ' four-digit year Y is shown as "(Y/yy)", where yy are the last two digits of
                    ' Y+1.
                    descricao = alinea.Descricao + "({0}/{1})".FormatWith(alinea.AnoLectivoAlinea, Mid((alinea.AnoLectivoAlinea + 1).ToString, 3, 2))
                End If

                listaStg.Add(CStr(codigo))
                listaStg.Add(valor)
                listaStg.Add(descricao)
            Next

            ' These two values fill ID_LMN and Pk_LinhaMatricula, defaulting to 0 when the column
            ' is null.
            listaStg.Add(CStr(nota.Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)))
            listaStg.Add(CStr(nota.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)))
        End If

        ' The string values are placed into the typed columns in order, so the integer columns
        ' receive strings such as "3" and "0". The "--" placeholders only ever land in the string
        ' columns.
        tabFaltasEAvaliacoes.Rows.Add(listaStg.ToArray)

        tabFaltasEAvaliacoes.AcceptChanges()

        Return tabFaltasEAvaliacoes
    End Function

#End Region

End Class
End Namespace
