' Builds the data tables for printed pupil reports: per-discipline rows of a pupil's biographic
' record, and two pupil lists for a discipline. The biographic method first collects the pupil's
' curriculum disciplines and enrolments. It packs each enrolment into a '#'-delimited string keyed
' by class. Then, for each discipline, it unpacks those strings, asks MatriculasNovoLayoutService
' for grades and absences and MatriculaService for the periods an enrolment spans. It appends one
' fixed-width row to the caller's table, removing it again when no period holds a grade. The two
' map methods each fill a three-column table and return it ordered by Nome.
Imports System.Web
Imports InovarDal.DALIDENT
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports System.Web.Mail
Imports i9.CMS
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALMISI
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports TalroZo.EnsinoBasico.ProvasEquivFreq

Namespace EnsinoBasico
Partial Public Class ImpressoesService

#Region "Listagens_Registo_Biografico"

#Region "EB_015_Disciplinas_Profij"


    ''' <summary>
    ''' Appends to dt one row per curriculum discipline of pkAluno in the school years lAnos, and
    ''' returns dt. dt must already have one column for the discipline name plus thirteen per
    ''' enrolment slot for seven slots, including PrimeiroPeriodo1..7, SegundoPeriodo1..7 and
    ''' TerceiroPeriodo1..7. legenda gathers "code » description" entries and can receive the same
    ''' entry more than once. acores is not read.
    ''' </summary>
    Function PreencheTabelasImpressaoRegistoBiografico_EB015DisciplinasProfij(dt As DataTable, pkAluno As Integer, lAnos As List(Of Integer), ByRef legenda As List(Of String), acores As Boolean) As DataTable
        Dim versao15anos As Boolean = False

        Try
            ' The VersaoProfij instance is used only as a probe: if constructing it throws, the
            ' flag stays False and dt is returned with nothing appended.
            Dim versaoProfij = New VersaoProfij(1)
            versao15anos = True
        Catch ex As Exception
            versao15anos = False
        End Try
        If versao15anos Then
            Dim ServiceLayoutNovo As New MatriculasNovoLayoutService
            Dim ServiceMatricula As New MatriculaService
            Dim ServiceUtil As New UtilService

            'cria dicionario com a informacao das matriculas pelo Pk_Turma
            Dim InfoMatriculas As New Dictionary(Of Integer, String)

            'Devido ao desdobramento temos de ver as disciplinas do curriculo por anoEscolar de cada turma
            'CURRICULO DO ALUNO 

            Dim dtCurriculo As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                      DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina", Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                                                OfertaCurricular.Columns.Pk_OfertaCurricular, Matricula.Columns.Pk_Matricula, MatrizCurricular.Columns.Ordem,
                                                                Turma.Columns.Fk_Ano & " Fk_Ano", Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula
                                                              ).From(Disciplina.Schema).
                                                              InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                                                              InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                                              InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                                              InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                                              InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                                              BuildSqlStatement() & " WHERE " & Matricula.Columns.Fk_Aluno & " = @pkAluno AND " & Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") & " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 ORDER BY " & MatrizCurricular.Columns.Ordem,
                                                      SQL.Parameter("pkAluno", pkAluno))

            'ADICOES AS DISCIPLINAS DO CURRICULO

            dtCurriculo.Merge(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                      DB.Select(Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina", Disciplina.Columns.NomeExtenso & " NomeExtenso").From(Disciplina.Schema).
                                                              InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                                                              InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).
                                                              InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                                                              BuildSqlStatement() & " WHERE " & Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") & " AND " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno",
                                                      SQL.Parameter("pkAluno", pkAluno)))

            ' A discipline found in both the curriculum and the additions keeps a single entry,
            ' named by the last row read. A missing Pk_Disciplina becomes key 0. Output rows
            ' follow this dictionary's enumeration order.
            Dim dicoDisciplinas As New Dictionary(Of Integer, String)
            For Each row As DataRow In dtCurriculo.Rows
                dicoDisciplinas(row.Try("Pk_Disciplina", 0)) = row.Try("NomeExtenso")
            Next


            ' Yields one row per class and enrolment of the pupil in lAnos, ordered by school
            ' year. Grouping on every selected column collapses the duplicates that the join with
            ' enrolment lines produces.
            Using tmatricula As DataTable = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Turma.DesignacaoColumn, "Designacao", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacaoDaMatricula", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao", SubSonic.AggregateFunction.GroupBy),
                                                      New SubSonic.Aggregate(LinhaMatricula.Fk_MatriculaColumn, SubSonic.AggregateFunction.GroupBy)
                                                      ).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(Turma.Columns.Fk_Ano).In(lAnos).OrderAsc(Turma.Columns.AnoLectivo).ExecuteDataSet.Tables(0)

                ' The lookup inside the loop relies on every Fk_Ano of tmatricula being present in
                ' this result.
                Dim dicoNomes = ServiceUtil.DaListaNomeAnoEscolar(tmatricula.Distinct("Fk_Ano"))

                For Each row As DataRow In tmatricula.Rows
                    ' A starting year N becomes the label "N/N+1".
                    Dim anoLectivo As String = row("AnoLectivo") & "/" & (row.Try("AnoLectivo", 0) + 1)
                    Dim DesignTurma As String = row("Designacao")
                    Dim dicoInfo = dicoNomes(row("Fk_Ano"))
                    Dim nomeAno As String = dicoInfo.NomeAbreviadoParaTurma
                    Dim pkMatricula As Integer = row("Pk_Matricula")

                    Dim NumeroOrdem As String = row.Try("NumeroOrdemTurma", "0")

                    ' Packs nine '#'-separated fields that are read back by index below. 0 is the
                    ' school-year label, 1 the short year name, 2 the class designation, 3 the
                    ' order number, 4 Pk_Matricula, 5 NaoSujeitoAvaliacao, 6 Fk_Ano, 7 the
                    ' situation (1 when null) and 8 the situation date (a fixed default when
                    ' null). A second enrolment in the same class replaces the first, and the
                    ' indices hold only while no field contains '#'.
                    InfoMatriculas(row.Try("Pk_Turma", 0)) = anoLectivo & "#" & nomeAno & "#" & DesignTurma & "#" & NumeroOrdem & "#" & pkMatricula & "#" & ServiceUtil.TryGetValue(Of Boolean)(row("NaoSujeitoAvaliacao"), False) & "#" & row.Try("Fk_Ano", 0) & "#" & ServiceUtil.TryGetValue(Of Integer)(row("Fk_SituacaoDaMatricula"), 1) & "#" & row.Try("DataSituacaoDaMatricula", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                Next
            End Using

            Dim listaMatriculas As List(Of String) = InfoMatriculas.Values.ToList
            ' Loads situation details for every code in field 7, so the mention step can look up
            ' codes 2, 3 and 4.
            Dim hashSituacao As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = UtilService.HashSituacao(listaMatriculas.Select(Function(x) CInt(Split(x, "#")(7))).ToList)

            ' Each discipline produces one output row: the name, then thirteen values for each
            ' enrolment slot.
            For Each pkDisciplina As Integer In dicoDisciplinas.Keys
                'ANOS
                Dim listaResult As New List(Of String)
                listaResult.Add(dicoDisciplinas(pkDisciplina))

                ' conta counts the filled slots so the padding loop can complete the row.
                Dim conta As Integer = 0
                For Each info In InfoMatriculas
                    Dim splitado() = Split(info.Value, "#")
                    ' fk_turma actually holds field 4, the Pk_Matricula, while info.Key is the
                    ' Pk_Turma. Both are passed on in that order.
                    Dim fk_turma As Integer = splitado(4)
                    Dim NaoSujeitoAvaliacao As Boolean = splitado(5)

                    conta = conta + 1

                    listaResult.Add(splitado(0))
                    listaResult.Add(splitado(1))
                    listaResult.Add(splitado(2))
                    listaResult.Add(splitado(3))

                    ' These defaults are reset for each enrolment, so a slot with no data rows, or
                    ' one not subject to assessment, shows '--' for every grade. val3PGeral is
                    ' never changed.
                    Dim val3PGeral As String = "--"
                    Dim Val4P As String = "--"
                    Dim FT As Integer = 0
                    Dim FI As Integer = 0
                    ' Takes the starting year from the label, e.g. "N/N+1" gives N.
                    Dim pkAno As Integer = splitado(0).Split("/")(0)
                    Dim val1p As String = "--"
                    Dim val2p As String = "--"
                    Dim val3p As String = "--"

                    ' When several rows come back, the last row's absences and grades are the ones
                    ' kept.
                    For Each row As DataRow In ServiceLayoutNovo.DaFaltasENotasAlunoEB015eEB012(fk_turma, info.Key, pkDisciplina, pkAno).Rows
                        FI = row("FI")
                        FT = row("FT")

                        ' Absences are still recorded for enrolments not subject to assessment;
                        ' only their grades are skipped.
                        If NaoSujeitoAvaliacao Then
                            Continue For
                        End If


                        ' Grades are read only for periods the enrolment's dates cover. A period
                        ' outside that range keeps '--' even if the row carries a grade.
                        Dim dicoDatas As List(Of Integer) = ServiceMatricula.Get_PeriodosQueDataMatriculaAbrange(fk_turma)
                        If dicoDatas.Contains(1) Then
                            val1p = row("Notas1P")
                            ' A non-numeric grade other than '--' is a coded mention, so its code
                            ' and description go into the legend.
                            If Not IsNumeric(val1p) AndAlso val1p <> "--" Then
                                'legendas
                                legenda.Add(val1p & " » " & row.Try("Descricao1P", ""))
                            End If
                        End If
                        If dicoDatas.Contains(2) Then
                            val2p = row("Notas2P")
                            If Not IsNumeric(val2p) AndAlso val2p <> "--" Then
                                'legendas
                                legenda.Add(val2p & " » " & row.Try("Descricao2P", ""))
                            End If
                        End If
                        If dicoDatas.Contains(3) Then
                            val3p = row("Notas3P")
                            If Not IsNumeric(val3p) AndAlso val3p <> "--" Then
                                'legendas
                                legenda.Add(val3p & " » " & row.Try("Descricao3P", ""))
                            End If
                        End If

                        ' The fourth-period value repeats the third-period grade.
                        Val4P = val3p
                    Next

                    listaResult.Add(val1p)
                    listaResult.Add(val2p)
                    listaResult.Add(val3p)

                    'Add Val 4P
                    listaResult.Add(val3PGeral)
                    listaResult.Add(Val4P)
                    ' Zero absences print as '--', so a real zero cannot be told apart from
                    ' missing data.
                    listaResult.Add(If(FT = 0, "--", CStr(FT)))
                    listaResult.Add(If(FI = 0, "--", CStr(FI)))

                    'MENCAO
                    Dim SituacaoDaMatricula As Integer = splitado(7)
                    ' Situations 2, 3 and 4 print the situation abbreviation followed by its date
                    ' in brackets. Any other situation uses the mention stored for the enrolment,
                    ' and an empty result becomes '--'.
                    Dim hashCodesOk As Integer() = {2, 3, 4}
                    Dim MencaoEscrita As String = "--"
                    If hashCodesOk.Contains(SituacaoDaMatricula) Then
                        MencaoEscrita = hashSituacao(SituacaoDaMatricula).Abreviatura & " (" & splitado(8) & ")"
                    Else
                        MencaoEscrita = ServiceLayoutNovo.ListarMencaoByIdMatricula(fk_turma, info.Key)
                    End If
                    If MencaoEscrita = "" Then MencaoEscrita = "--"

                    listaResult.Add(MencaoEscrita)
                    'Pk Matricula
                    listaResult.Add(fk_turma)
                Next

                ' Pads the row out to seven slots of thirteen values: twelve '--' and a final '0'
                ' in the key column. With seven or more enrolments this loop does not run. For
                ' example, with two enrolments, five slots are padded.
                For index As Integer = conta + 1 To 7
                    'Linhas em branco se for menos de 8
                    For i As Integer = 1 To 9
                        listaResult.Add("--")
                    Next
                    listaResult.Add("--")
                    listaResult.Add("--")
                    listaResult.Add("--")
                    listaResult.Add("0")

                Next
                ' Values are matched to dt's columns by position, so the order appended above must
                ' follow dt's column layout.
                dt.Rows.Add(listaResult.ToArray)

                'se a linha so tiver "--" apagar
                Dim NovaRow As DataRow = dt.Rows(dt.Rows.Count - 1)
                ' Only the three period-grade columns of the seven slots are checked. Absences,
                ' the fourth-period value and the mention do not keep a row alive.
                Dim listaCtr As New List(Of String)
                For i As Integer = 1 To 7
                    listaCtr.Add(DataRows.Try(NovaRow, "PrimeiroPeriodo" & i))
                    listaCtr.Add(DataRows.Try(NovaRow, "SegundoPeriodo" & i))
                    listaCtr.Add(DataRows.Try(NovaRow, "TerceiroPeriodo" & i))
                Next
                If listaCtr.Where(Function(x) x = "--").Count = listaCtr.Count Then
                    'Todas vazias apagar
                    dt.Rows.Remove(NovaRow)
                End If
            Next
            ' Marks the appended rows as unchanged before handing the table back.
            dt.AcceptChanges()
            Return dt

        Else
            ' The probe failed, so dt comes back exactly as it was passed in.
            Return dt
        End If

    End Function

#End Region

#End Region


    ''' <summary>
    ''' Lists pupils enrolled through a turn offer in pkDisciplina for year pkAno and school year
    ''' anoLectivo. Situations 2, 3 and 5 are excluded on both the enrolment and its line. A
    ''' pkEscolaAgrupamento of 0 or less means no school filter.
    ''' </summary>
    Function ImprimirMapa134(pkDisciplina As Integer, pkAno As Integer, anoLectivo As Integer, Optional pkEscolaAgrupamento As Integer = 0) As DataTable

        Dim dt As New DataTable

        dt.Columns.Add("Numero", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.AcceptChanges()

        Dim q As SubSonic.SqlQuery
        ' DISTINCT covers both pupil and class designation, so a pupil in two classes for the
        ' discipline appears twice.
        q = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno", Turma.Columns.Designacao & " Designacao").From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(Turma.Columns.Fk_Ano).IsEqualTo(pkAno).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(2, 3, 5).And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(2, 3, 5)
        If pkEscolaAgrupamento > 0 Then q.And(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento)
        Using dtTmp As DataTable = q.ExecuteDataSet.Tables(0)
            ' Identity data for all pupils is fetched in one call and then looked up per row, so
            ' each Fk_Aluno is expected to be present in the result.
            Dim dico = UtilService.DaIdentAlunos(dtTmp.Distinct("Fk_Aluno"))

            Dim idEnt As IdentAluno

            For Each row As DataRow In dtTmp.Rows
                idEnt = dico.Item(row.Try("Fk_Aluno", 0))
                dt.Rows.Add(idEnt.NumeroProcesso, idEnt.Nome, row.Try("Designacao"))
            Next
        End Using

        dt.AcceptChanges()

        ' Rows are returned ordered by Nome.
        Return dt.Sort("Nome").ToTable
    End Function


    ''' <summary>
    ''' Lists the pupils that ProvasEquivFreqService returns as registered for the discipline,
    ''' teaching level, school year and phase.
    ''' </summary>
    Function ImprimirMapa134b(FK_Disciplina As Integer, CodigoDisciplina As Integer, FK_NivelEnsino As Integer, Fase As Integer, anoLectivo As Integer) As DataTable

        Dim dt As New DataTable

        dt.Columns.Add("CampoExtra1", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.AcceptChanges()

        ' CodigoDisciplina and Fase only narrow this service call and are not shown in the output.
        Dim lista As List(Of DTOAlunoInscrito) = ProvasEquivFreqService.DaListaAlunosInscritosPorDisciplina(FK_NivelEnsino, anoLectivo, FK_Disciplina, CodigoDisciplina, Fase).ToList

        ' The process number goes into CampoExtra1, while Turma is left without a value because
        ' only two values are supplied per row.
        lista.ForEach(Sub(x)
                          dt.Rows.Add(
                              x.NumeroProcesso,
                              x.Nome
                          )
                      End Sub)
        dt.AcceptChanges()

        ' Rows are returned ordered by Nome.
        Return dt.Sort("Nome").ToTable

    End Function
End Class


End Namespace
