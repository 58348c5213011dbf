' Builds per-enrolment, per-subject grade tables for one term, plus a list of enrolment
' situations. The first two methods each query grades from enrolment lines and from curriculum
' additions, merge both results into one DataTable, and copy the chosen term's columns into common
' ValorNota/DescricaoNota/Fk_Alinea-style columns. The first method reads the term grades and, for
' PIEF students who transit, may pull values from another term. The second reads the interim
' grades for one class with hand-built SQL. Both finish each row the same way: they resolve the
' alinea id to its value and description, and look up a sort order that is cached per
' grade/description/year key.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService

#Region "Set"

#Region "Disciplinas"

        ''' <summary>
        ''' Returns one row per enrolment and subject, with the requested term's grade, positivity
        ''' flag and alinea. Rows come from the enrolment lines and from curriculum additions.
        ''' Callers must pass periodo as 1, 2 or 3, because it is spliced into column names such as
        ''' Nota{periodo}P.
        ''' </summary>
        Friend Function DaListaNotasEAlineasPorMatriculasEDisciplinas(pksDisciplinas As IEnumerable(Of Integer),
                                                                      pksMatriculas As IEnumerable(Of Integer),
                                                                      periodo As Integer) As DataTable
            ' The join runs from the enrolment through its line, shift offer, curricular offer and
            ' curriculum matrix to reach the subject. The grade table is left-joined, so an
            ' enrolment line with no grade row still appears, with null grade columns. Lines whose
            ' situation equals 5 are excluded.
            Dim table = DB.Select(
                DALENSINOBASICO.Matricula.Pk_MatriculaColumn.Group("Fk_Matricula"),
                DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                DALENSINOBASICO.Matricula.AlunoPIEFColumn.Group("PIEF"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota1PColumn.Group("Nota1P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota2PColumn.Group("Nota2P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota3PColumn.Group("Nota3P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota1PDescricaoColumn.Group("NotaDescricao1P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota2PDescricaoColumn.Group("NotaDescricao2P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota3PDescricaoColumn.Group("NotaDescricao3P"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota1PPositivaColumn.Group("Nota1PPositiva"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota2PPositivaColumn.Group("Nota2PPositiva"),
                DALENSINOBASICO.LinhaMatriculaNota.Nota3PPositivaColumn.Group("Nota3PPositiva"),
                DALENSINOBASICO.LinhaMatriculaNota.Fk_Alinea1PeriodoColumn.Group("FK_Alinea1P"),
                DALENSINOBASICO.LinhaMatriculaNota.Fk_Alinea2PeriodoColumn.Group("FK_Alinea2P"),
                DALENSINOBASICO.LinhaMatriculaNota.Fk_Alinea3PeriodoColumn.Group("FK_Alinea3P"),
                DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.Group("Pk_LinhaMatricula"),
                DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn.Group("Transita"),
                DALENSINOBASICO.Matricula.Fk_NivelColumn.Group("AnoId")
                                 ) _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(pksMatriculas) _
                .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(pksDisciplinas) _
                .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
                .ExecuteDataSet().Tables(0)

            ' Curriculum additions keep the same aliases as the first query, so Merge lines them
            ' up column by column. This result has no Fk_GrupoOpcaoDisciplinar, PIEF,
            ' Pk_LinhaMatricula or Transita, so those cells stay null on addition rows after the
            ' merge.
            Dim tableAdicoes = DB.Select(
                DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn.Group("Fk_Matricula"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota1PColumn.Group("Nota1P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota2PColumn.Group("Nota2P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota3PColumn.Group("Nota3P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota1PDescricaoColumn.Group("NotaDescricao1P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota2PDescricaoColumn.Group("NotaDescricao2P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota3PDescricaoColumn.Group("NotaDescricao3P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota1PPositivaColumn.Group("Nota1PPositiva"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota2PPositivaColumn.Group("Nota2PPositiva"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Nota3PPositivaColumn.Group("Nota3PPositiva"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Fk_Alinea1PeriodoColumn.Group("FK_Alinea1P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Fk_Alinea2PeriodoColumn.Group("FK_Alinea2P"),
                DALENSINOBASICO.AdicaoCurriculoAluno.Fk_Alinea3PeriodoColumn.Group("FK_Alinea3P"),
                DALENSINOBASICO.Matricula.Fk_NivelColumn.Group("AnoId")
                                          ) _
                .From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema) _
                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                .Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas) _
                .And(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas) _
                .ExecuteDataSet().Tables(0)

            ' Neither table has a primary key, so Merge appends the addition rows after the
            ' enrolment-line rows instead of matching and overwriting them.
            table.Merge(tableAdicoes)

            ' These computed columns receive the term-specific values in the loop below, which is
            ' what callers read. The per-term source columns stay in the table as well.
            table.Columns.Add("Fk_Alinea", GetType(Integer))
            table.Columns.Add("ValorNota", GetType(String))
            table.Columns.Add("DescricaoNota", GetType(String))
            table.Columns.Add("NotaPositiva", GetType(Boolean))
            table.Columns.Add("ValorAlinea", GetType(String))
            table.Columns.Add("DescricaoAlinea", GetType(String))
            table.Columns.Add("OrdemNota", GetType(Integer))
            ' Adding the columns is accepted first, and each row is accepted again after it is
            ' edited, so the returned table reports every row as Unchanged.
            table.AcceptChanges()

            'alineas trimestrais
            Dim alineas = New List(Of Integer)() {table.Distinct("FK_Alinea1P"), table.Distinct("FK_Alinea2P"), table.Distinct("FK_Alinea3P")}

            ' The lookup covers alinea ids from all three terms, not only the requested one,
            ' because the PIEF fallback below can move another term's alinea into Fk_Alinea.
            Dim hashAlineas = UtilService.HashAvaliacaoAlineas(alineas.SelectMany(Function(x) x))

            Dim servicoExames = New ExamesService()
            Dim servicoUtil = New UtilService()

            ' Caches GetOrdemAvaliacao results by value, description and year. For example, grade
            ' "3" with an empty description and AnoId 7 gives the key "3::::7", and every later
            ' row with that key reuses the stored order.
            Dim hashOrdemNotas = New Dictionary(Of String, Integer)()

            Dim servicoAvaliacao = New AvaliacaoService()

            For Each row As DataRow In table.Rows
                ' Addition rows carry nulls here after the merge. Rewriting these cells with
                ' defaults of 0 and False gives every row concrete values.
                row("Fk_GrupoOpcaoDisciplinar") = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                row("PIEF") = row.Try(Of Boolean)("PIEF", False)

                ' Copies the requested term's columns into the common ones. With periodo = 2, for
                ' example, the row reads Nota2P, NotaDescricao2P, Nota2PPositiva and FK_Alinea2P.
                row("ValorNota") = row.Try("Nota{0}P".FormatWith(periodo))
                row("DescricaoNota") = row.Try("NotaDescricao{0}P".FormatWith(periodo))
                row("NotaPositiva") = row.Try(Of Boolean)("Nota{0}PPositiva".FormatWith(periodo), False)
                row("Fk_Alinea") = row.Try("FK_Alinea{0}P".FormatWith(periodo), 0)

                ' Only PIEF rows marked as transiting get the cross-term handling. Addition rows
                ' never qualify, since their PIEF was just forced to False and their Transita is
                ' null.
                If row.Try(Of Boolean)("PIEF", False) AndAlso row.Try(Of Boolean)("Transita", False) Then

                    ' Loads the enrolment and then its class, which costs two record fetches for
                    ' each qualifying row, just to read the class's school year.
                    Dim matriculaAluno = New DALENSINOBASICO.Matricula(row.Try("Fk_Matricula", 0))
                    Dim turmaAluno = New DALENSINOBASICO.Turma(matriculaAluno.Fk_Turma)

                    ' For older school years, or when the requested term's grade is empty or "--",
                    ' the grade fields are replaced by those of the term number that
                    ' DaUltimoPeriodoComNotas returns from the three term grades.
                    If turmaAluno.AnoLectivo < 2016 OrElse {"", "--"}.Contains(row.Try(Of String)("ValorNota", "")) Then

                        Dim ultimoPeriodo = servicoExames.DaUltimoPeriodoComNotas(True, row.Try("Nota1P"), row.Try("Nota2P"), row.Try("Nota3P"))

                        row("ValorNota") = row.Try("Nota{0}P".FormatWith(ultimoPeriodo))
                        row("DescricaoNota") = row.Try("NotaDescricao{0}P".FormatWith(ultimoPeriodo))
                        row("NotaPositiva") = row.Try(Of Boolean)("Nota{0}PPositiva".FormatWith(ultimoPeriodo), False)

                    End If

                    ' An alinea id of "0" is turned into an empty string, so the term-picking
                    ' helpers treat it like a term with no alinea.
                    Dim alinea1P = If(row.Try("FK_Alinea1P") = "0", "", row.Try("FK_Alinea1P"))
                    Dim alinea2P = If(row.Try("FK_Alinea2P") = "0", "", row.Try("FK_Alinea2P"))
                    Dim alinea3P = If(row.Try("FK_Alinea3P") = "0", "", row.Try("FK_Alinea3P"))


                    ' Fk_Alinea is replaced from the three per-term alineas only for older school
                    ' years or when the requested term had no alinea (0). Otherwise the requested
                    ' term's own alinea is kept.
                    If turmaAluno.AnoLectivo < 2016 OrElse row.Try("Fk_Alinea", 0) = 0 Then

                        row("Fk_Alinea") = servicoUtil.CInteger(servicoExames.DaUltimaNotaPeriodo(True, alinea1P, alinea2P, alinea3P))

                    End If

                    ' Reconciles grade and alinea so that only the one set in the later term
                    ' survives. For example, with grades in terms 1 and 2 and an alinea only in
                    ' term 3, the grade is blanked and the alinea kept. The reverse case zeroes
                    ' the alinea. When both share the same latest term, both stay.
                    If turmaAluno.AnoLectivo >= 2015 Then

                        Dim periodoMaiorTemNota = servicoExames.DaUltimoPeriodoComNotas(True, row.Try("Nota1P"), row.Try("Nota2P"), row.Try("Nota3P"))
                        Dim periodoMaiorTemAlinea = servicoExames.DaUltimoPeriodoComNotas(True, alinea1P, alinea2P, alinea3P)

                        If periodoMaiorTemNota < periodoMaiorTemAlinea Then

                            row("ValorNota") = ""
                            row("DescricaoNota") = ""
                            row("NotaPositiva") = False

                        End If

                        If periodoMaiorTemAlinea < periodoMaiorTemNota Then
                            row("Fk_Alinea") = 0
                        End If

                    End If

                End If

                ' Fk_Alinea always holds an integer here, because it was set from Try with a
                ' default of 0 and only overwritten with converted or zero values.
                Dim fkAlinea = CInt(row("Fk_Alinea"))
                Dim valorAlinea = ""
                Dim descricaoAlinea = ""

                ' Ids missing from the lookup, 0 included, leave the alinea value and description
                ' as empty strings.
                If hashAlineas.ContainsKey(fkAlinea) Then

                    Dim alinea = hashAlineas(fkAlinea)

                    valorAlinea = alinea.Valor
                    descricaoAlinea = alinea.Descricao

                End If

                row("ValorAlinea") = valorAlinea
                row("DescricaoAlinea") = descricaoAlinea

                Dim valorNota = row.Try("ValorNota")
                Dim descricaoNota = row.Try("DescricaoNota")
                Dim anoId = row.Try("AnoId", 0)
                ' The year is part of the key because the same grade text can yield a different
                ' order for different AnoId values.
                Dim key = String.Join("::", valorNota, descricaoNota, anoId)

                If Not hashOrdemNotas.ContainsKey(key) Then
                    hashOrdemNotas(key) = servicoAvaliacao.GetOrdemAvaliacao(valorNota, descricaoNota, anoId)
                End If

                row("OrdemNota") = hashOrdemNotas(key)

                ' Accepting each row keeps the edits above from showing up as Modified rows.
                row.AcceptChanges()

            Next

            table.AcceptChanges()

            Return table

        End Function

        Public Function DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma As Integer, pksDisciplinas As IEnumerable(Of Integer), pksMatriculas As IEnumerable(Of Integer), periodo As Integer) As DataTable
            Dim servicoUtil = New UtilService()
            ' Each entry is a qualified column followed by an alias. The aliases are what later
            ' code and the merge refer to.
            Dim stringsSelect = {
                                DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
                                DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                DALENSINOBASICO.Matricula.Fk_NivelColumn.QualifiedName & " AnoId"
                                }.ToList

            ' The addition select omits Fk_GrupoOpcaoDisciplinar. That column is added and filled
            ' after the query so the two tables share the same shape.
            Dim stringsSelectAdicao = {
                                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula & " Fk_Matricula",
                                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina & " Fk_Disciplina",
                                DALENSINOBASICO.Matricula.Fk_NivelColumn.QualifiedName & " AnoId"
                                }.ToList

            ' Picks which term's interim columns are exposed as ValorNota, DescricaoNota,
            ' PositivaNota and Fk_Alinea. Both select lists change together so the merged table
            ' has one set of names.
            Select Case periodo
                Case 1
                    stringsSelect.AddRange(
                        {DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1P & " ValorNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao & " DescricaoNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva & " PositivaNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea1Periodo & " Fk_Alinea"})
                    stringsSelectAdicao.AddRange(
                        {DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalar & " ValorNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalarDescricao & " DescricaoNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalarPositiva & " PositivaNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1PeriodoIntercalar & " Fk_Alinea"})
                Case 2
                    stringsSelect.AddRange(
                        {DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2P & " ValorNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao & " DescricaoNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva & " PositivaNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea2Periodo & " Fk_Alinea"})
                    stringsSelectAdicao.AddRange(
                        {DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalar & " ValorNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalarDescricao & " DescricaoNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalarPositiva & " PositivaNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2PeriodoIntercalar & " Fk_Alinea"})
                Case 3
                    stringsSelect.AddRange(
                        {DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3P & " ValorNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao & " DescricaoNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva & " PositivaNota",
                            DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea3Periodo & " Fk_Alinea"})
                    stringsSelectAdicao.AddRange(
                        {DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalar & " ValorNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalarDescricao & " DescricaoNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalarPositiva & " PositivaNota",
                            DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3PeriodoIntercalar & " Fk_Alinea"})
            End Select

            ' Uses nested join syntax: the interim-grade table is inner-joined to the enrolment
            ' line first, and that pair is joined to the shift offer. Because these are inner
            ' joins, enrolment lines without an interim-grade row are left out, unlike the left
            ' join in the term-grade query. The id lists are inlined through BuildIN, and only the
            ' class id is passed as a parameter.
            Dim query = "SELECT " & stringsSelect.ToCsv() &
                        " FROM " & DALENSINOBASICO.Tables.OfertaTurno &
                        " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNotasIntercalare &
                            " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatricula &
                                " ON " & DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula &
                                    " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula &
                            " ON " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno &
                                " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno &
                        " INNER JOIN " & DALENSINOBASICO.Tables.OfertaCurricular &
                            " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular &
                                " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular &
                                    " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular &
                            " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular &
                                " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular &
                         " JOIN " & DALENSINOBASICO.Tables.Matricula &
                              " ON " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName &
                                     " = " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName &
                        " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula &
                            " IN " & UtilService.BuildIN(pksMatriculas, "") &
                            " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina &
                                " IN " & UtilService.BuildIN(pksDisciplinas, "") &
                            " AND " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"

            ' Runs the query on the Basico connection, binding @pkTurma to the class id.
            Dim table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkTurma", pkTurma))

            query = "SELECT " & stringsSelectAdicao.ToCsv() &
                    " FROM " & DALENSINOBASICO.Tables.AdicaoCurriculoAluno &
                    " JOIN " & DALENSINOBASICO.Tables.Matricula &
                        " ON " & DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn.QualifiedName &
                        " = " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName &
                    " WHERE " & DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula &
                        " IN " & UtilService.BuildIN(pksMatriculas, "") &
                    " AND " & DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina &
                        " IN " & UtilService.BuildIN(pksDisciplinas, "")

            ' The additions query is filtered by enrolment and subject only, with no class
            ' condition, so it takes no parameters.
            Dim tableAdicoes As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.EmptyParam)
            'Setar como 0 para a junção dos DataTables
            tableAdicoes.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            tableAdicoes = UtilService.SetValueToCellsOn(tableAdicoes, "", "Fk_GrupoOpcaoDisciplinar # 0")

            ' After the fill, both tables have Fk_GrupoOpcaoDisciplinar, and Merge appends the
            ' addition rows to the interim-grade rows.
            table.Merge(tableAdicoes)

            table.Columns.Add("ValorAlinea", GetType(String))
            table.Columns.Add("DescricaoAlinea", GetType(String))
            table.Columns.Add("OrdemNota", GetType(Integer))
            table.AcceptChanges()


            ' Only the requested term's alinea ids are looked up, because this method never pulls
            ' values from another term.
            Dim hashAlineas = UtilService.HashAvaliacaoAlineas(table.Distinct("Fk_Alinea"))

            Dim hashOrdemNotas = New Dictionary(Of String, Integer)()

            Dim servicoAvaliacao = New AvaliacaoService()

            For Each row As DataRow In table.Rows
                ' Null alinea cells become 0 before the CInt on the next line.
                row("Fk_Alinea") = row.Try("Fk_Alinea", 0)
                Dim fkAlinea = CInt(row("Fk_Alinea"))
                Dim valorAlinea = ""
                Dim descricaoAlinea = ""

                If hashAlineas.ContainsKey(fkAlinea) Then

                    Dim alinea = hashAlineas(fkAlinea)

                    valorAlinea = alinea.Valor
                    descricaoAlinea = alinea.Descricao

                End If

                row("ValorAlinea") = valorAlinea
                row("DescricaoAlinea") = descricaoAlinea

                ' Uses the same order cache and key format as the term-grade method, so equal
                ' grade, description and year values cost one GetOrdemAvaliacao call.
                Dim valorNota = row.Try("ValorNota")
                Dim descricaoNota = row.Try("DescricaoNota")
                Dim anoId = row.Try("AnoId", 0)
                Dim key = String.Join("::", valorNota, descricaoNota, anoId)

                If Not hashOrdemNotas.ContainsKey(key) Then
                    hashOrdemNotas(key) = servicoAvaliacao.GetOrdemAvaliacao(valorNota, descricaoNota, anoId)
                End If

                row("OrdemNota") = hashOrdemNotas(key)

                row.AcceptChanges()
            Next

            table.AcceptChanges()

            Return table

        End Function

#End Region

        ''' <summary>
        ''' Returns the current situation, its date and its texts for each enrolment id that is
        ''' found. Ids with no matching enrolment produce no entry, and each enrolment produces one
        ''' entry.
        ''' </summary>
        Public Function DaListaSituacaoDaMatricula(pksMatricula As IEnumerable(Of Integer)) As List(Of SituacaoDaMatricula)

            Dim result = New List(Of SituacaoDaMatricula)

            ' The Using block disposes the DataTable once the result list has been built.
            Using tabelaDados = DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
                                        DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                                        DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula) _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(pksMatricula) _
                .ExecuteDataSet().Tables(0)

                ' Fetches the situation records for only the distinct situation ids present, so
                ' the loop resolves each one without further queries.
                Dim hashSituacoes = UtilService.HashSituacao(tabelaDados.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula))

                For Each row As DataRow In tabelaDados.Rows
                    Dim pkMatricula = row.Try(Of Integer)(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
                    Dim fkSituacao = row.Try(Of Integer)(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)
                    ' A null situation date becomes a fixed placeholder date instead of staying
                    ' empty.
                    Dim dataSituacao = row.Try(Of Date)(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New DateTime(1900, 1, 1))
                    ' An unknown situation id falls back to an empty SituacaoMatricula, so the
                    ' abbreviation and description take that object's default values, while
                    ' IdSituacao still reports the raw id.
                    Dim situacao = hashSituacoes.Try(fkSituacao, New SituacaoMatricula())

                    result.Add(New SituacaoDaMatricula() With {
                                   .IdMatricula = pkMatricula,
                                   .DataSituacao = dataSituacao,
                                   .AbreviaturaSituacao = situacao.Abreviatura,
                                   .DescricaoSituacao = situacao.Descricao,
                                   .IdSituacao = fkSituacao
                                   })

                Next

            End Using

            Return result

        End Function

#End Region

    End Class

End Namespace
