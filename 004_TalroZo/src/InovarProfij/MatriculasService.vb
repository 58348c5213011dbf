Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SituacaoDaLinhaMatricula = TalroZo.EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaLinhaMatricula

Namespace InovarProfij

    ''' <summary>
    ''' The vocational enrolments' module lines (LinhaMatriculaModulo): their situation and curricular
    ''' matrix.
    ''' </summary>
    Partial Public Class MatriculasService

        ''' <summary>
        ''' The situation of each module line of the given enrolments and modules (IdDisciplina is the
        ''' module; a line with no situation is 1, with no date 1 January 1900).
        ''' </summary>
        Private Function DaSituacoesLinhasModulos(pksMatriculas As IEnumerable(Of Integer), pksModulos As IEnumerable(Of Integer)) As List(Of SituacaoDaLinhaMatricula)
            Dim lresultado As New List(Of SituacaoDaLinhaMatricula)
            ' Both lists must have at least one id; otherwise the method returns before querying.
            If Not pksMatriculas.Any() OrElse Not pksModulos.Any() Then Return lresultado

            ' The table is disposed when the block ends. Lines that miss any joined row do not
            ' appear.
            Using dt = DB.Select(LinhaMatriculaModulo.Columns.Fk_Matricula & " AS Fk_Matricula",
                                 LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
                                 LinhaMatriculaModulo.Columns.DataSituacao & " AS DataSituacao",
                                 MatrizModular.Columns.Fk_Modulo & " AS Fk_Modulo",
                                 MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoModular",
                                 OfertaTurnoModulo.Columns.Numero & " AS Numero").From(LinhaMatriculaModulo.Schema).
                                 InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                 InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                 InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                 Where(LinhaMatriculaModulo.Columns.Fk_Matricula).In(pksMatriculas.Distinct().ToList()).
                                 And(MatrizModular.Columns.Fk_Modulo).In(pksModulos.Distinct().ToList()).ExecuteDataSet().Tables(0)

                ' Situation 1 is added because Try returns 1 for a null situation, so that default
                ' always has an entry. Ids that HashSituacao does not return are still guarded by
                ' ContainsKey below.
                Dim situacoes = EnsinoBasico.UtilService.HashSituacao(dt.AsEnumerable().Select(Function(r) r.Try("Fk_SituacaoMatricula", 1)).Concat({1}).Distinct().ToList())
                For Each r As DataRow In dt.Rows
                    Dim idSituacao As Integer = r.Try("Fk_SituacaoMatricula", 1)
                    lresultado.Add(New SituacaoDaLinhaMatricula With {
                        .IdMatricula = r.Try("Fk_Matricula", 0), .IdDisciplina = r.Try("Fk_Modulo", 0),
                        .IdGrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoModular", 0), .IdSituacao = idSituacao,
                        .DataSituacao = r.Try("DataSituacao", New Date(1900, 1, 1)), .NumeroTurno = r.Try("Numero", 0),
                        .Situacao = If(situacoes.ContainsKey(idSituacao), situacoes(idSituacao).Abreviatura, "")})
                Next
            End Using
            Return lresultado
        End Function

        ''' <summary>
        ''' The situations of the module lines of the given enrolments and modules by "enrolment#module":
        ''' the situation id, its date and its abbreviation, as text.
        ''' </summary>
        Public Function DaListaSituacoesLinhaMatriculaMoludo(pksMatriculas As IEnumerable(Of Integer), pksModulos As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String))
            Dim porChave As New Dictionary(Of String, List(Of String))
            For Each s In DaSituacoesLinhasModulos(pksMatriculas, pksModulos)
                ' The key is enrolment and module joined by "#", for example "120#7". Assigning
                ' through the indexer lets a later line with the same key replace the earlier one
                ' instead of throwing. A line with no date gives "1900-01-01".
                porChave(s.IdMatricula & "#" & s.IdDisciplina) = New List(Of String) From {s.IdSituacao.ToString(), s.DataSituacao.ToString("yyyy-MM-dd"), s.Situacao}
            Next
            Return porChave
        End Function

        ''' <summary>The curricular (modular) matrix of the enrolment's module; 0 when it has none.</summary>
        Public Function DaIDMatrizCurricularPelaMatricula(pkMatricula As Integer, pkModulo As Integer) As Integer
            ' The first row is taken when several lines match, and the query sets no order.
            Return DB.Select(MatrizModular.Columns.Pk_MatrizModular).From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo).ExecuteDataSet().Tables(0).FirstCell(0)
        End Function

        ''' <summary>
        ''' A student's grade and alinea of a term in each module given as (module, option group), as
        ''' MatriculasNovoLayoutService.DaNotasAlineasSinteseDoAlunoEDisciplinas gives them for the
        ''' subjects: from the module lines' grade rows (PK_LinhaMatriculaNota holds the module's grade
        ''' row), one entry per module in the order given; modules have no synthesis nor additions.
        ''' </summary>
        Public Function DaNotasAlineasSinteseDoAlunoEModulos(pkMatricula As Integer, modulos As IEnumerable(Of Tuple(Of Integer, Integer)), periodo As Integer, excluiNF As Boolean) As List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)
            ' The keys are materialised once: their module ids filter the query, and the list
            ' itself is passed on to fix the output order.
            Dim chaves = modulos.ToList()
            If chaves.Count = 0 Then Return New List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)
            ' The columns are aliased to the subject names, so the shared builder can read module
            ' rows the same way it reads subject rows.
            Dim campos As New List(Of String) From {
                MatrizModular.Columns.Fk_Modulo & " Fk_Disciplina",
                MatrizModular.Columns.Fk_GrupoOpcaoModular & " Fk_GrupoOpcaoDisciplinar",
                LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
                LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo & " Pk_LinhaMatriculaNota"}
            ' Only terms 1 to 3 add grade columns. For term 2 they are Nota2P, Nota2PDescricao,
            ' Nota2PPositiva and FK_Alinea2Periodo; any other term reads only the keys and the
            ' situation.
            If periodo >= 1 AndAlso periodo <= 3 Then
                Dim p = Tables.LinhaMatriculaNotasModulo & ".Nota" & periodo & "P"
                campos.AddRange({p & " Nota", p & "Descricao NotaDescricao", p & "Positiva NotaPositiva", Tables.LinhaMatriculaNotasModulo & ".FK_Alinea" & periodo & "Periodo Fk_Alinea"})
            End If
            ' The left join keeps module lines that have no grade row. Only module ids are
            ' filtered in SQL, not option groups.
            Dim q = DB.Select(campos.ToArray()).From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                LeftOuterJoin(LinhaMatriculaNotasModulo.Fk_LinhaMatriculaModuloColumn, LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizModular.Columns.Fk_Modulo).In(chaves.Select(Function(x) x.Item1).Distinct().ToList())
            ' When asked, lines with situation 5 are left out.
            If excluiNF Then q = q.And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            Dim linhas As DataTable = q.ExecuteDataSet().Tables(0)

            ' Ids of 0 or below are dropped, which includes a null alinea read as 0, so only real
            ' alineas are looked up.
            Dim idsAlineas = linhas.Rows.Cast(Of DataRow).Select(Function(r) r.Try("Fk_Alinea", 0)).Where(Function(x) x > 0).Distinct().ToList()
            Dim alineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(idsAlineas).ToDictionary(Function(x) x.Key, Function(x) Tuple.Create(x.Value.Valor, x.Value.Descricao))
            Return EnsinoBasico.MatriculasNovoLayoutService.ConstroiNotasAlineasSintese(chaves, linhas, Nothing, alineas)
        End Function

        ''' <summary>
        ''' Lessons given and absences of each enrolment in a module of the class between two dates (the
        ''' term's; none when the term has no dates, DateTime.MinValue): the module's summaries in the
        ''' class for the shift (or for no shift), and the absences by type, unjustified (1),
        ''' disciplinary (3) and justified (4). One entry per enrolment given.
        ''' </summary>
        Public Function DaAulasEFaltasDaMatriculaModulos(pksMatriculas As List(Of Integer), pkTurma As Integer, pkModulo As Integer, pkOfertaTurno As Integer,
                                                         dataInicio As DateTime, dataFim As DateTime, periodo As Integer) As List(Of DALDTOs.DTOAlunoESintese)
            ' With no start date or no enrolments, no query runs: lessons given stay 0 and the
            ' absence list stays empty. For example, a term with DateTime.MinValue as its start
            ' gives every enrolment zeros.
            Dim comDatas As Boolean = dataInicio > DateTime.MinValue AndAlso pksMatriculas.Any()
            Dim dadas As Integer = 0
            Dim faltas As New List(Of Tuple(Of Integer, Integer))
            If comDatas Then
                ' Summaries count for the class and module with no shift (0) or the given shift,
                ' on days from the start date to the end date inclusive.
                dadas = DB.Select(ProfessorSumarioModulo.Pk_ProfessorSumarioColumn.QualifiedName).From(ProfessorSumarioModulo.Schema).
                    Where(ProfessorSumarioModulo.Columns.Fk_Turma).IsEqualTo(pkTurma).
                    And(ProfessorSumarioModulo.Columns.Fk_Modulo).IsEqualTo(pkModulo).
                    And(ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo).In(0, pkOfertaTurno).
                    And(ProfessorSumarioModulo.Columns.DataSumario).IsBetweenAnd(dataInicio.Date, dataFim.Date).
                    ExecuteDataSet().Tables(0).Rows.Count
                ' One tuple per absence row is kept, and absences are counted by type in memory
                ' below.
                faltas = DB.Select(MatriculaFaltaModulo.Columns.Fk_Matricula & " Fk_Matricula", MatriculaFaltaModulo.Columns.Fk_TipoFalta & " Fk_TipoFalta").
                    From(MatriculaFaltaModulo.Schema).
                    Where(MatriculaFaltaModulo.Columns.Fk_Matricula).In(pksMatriculas).
                    And(MatriculaFaltaModulo.Columns.Fk_Modulo).IsEqualTo(pkModulo).
                    And(MatriculaFaltaModulo.Columns.DataFalta).IsBetweenAnd(dataInicio.Date, dataFim.Date).
                    ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(r.Try("Fk_Matricula", 0), r.Try("Fk_TipoFalta", 0))).ToList()
            End If
            ' Each distinct enrolment gets one entry, in first-seen order, and all of them share
            ' the same lessons-given count, which is not tied to any enrolment.
            Return pksMatriculas.Distinct().Select(Function(m)
                                                        ' Each call scans the whole absence list for this
                                                        ' enrolment and type; it is called three times per
                                                        ' enrolment.
                                                        Dim conta = Function(tipo As TipoFaltaEnum) faltas.Where(Function(f) f.Item1 = m AndAlso f.Item2 = CInt(tipo)).Count()
                                                        Return New DALDTOs.DTOAlunoESintese(m, "", 0, 0, False, 0, dadas, conta(TipoFaltaEnum.FJ), conta(TipoFaltaEnum.FI), conta(TipoFaltaEnum.FD),
                                                                                           0, 0, 0, "", "", 0, pkOfertaTurno)
                                                    End Function).ToList()
        End Function

        ''' <summary>
        ''' The planned and given lessons recorded for the module lines of the enrolments in the module
        ''' (a module line's record holds the module's totals, whatever the term).
        ''' </summary>
        Public Function DaAulasPrevistasEDadasAlunosProfij(pksMatriculas As List(Of Integer), pkModulo As Integer, periodo As Integer) As PrevistasDadasProfijCollection
            ' An empty enrolment list returns an empty collection without querying.
            If Not pksMatriculas.Any() Then Return New PrevistasDadasProfijCollection()
            ' Only the distinct line keys are taken, and they are used as the filter for the
            ' records.
            Dim linhas = DB.Select(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn.QualifiedName & " Pk_LinhaMatriculaModulo").From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).In(pksMatriculas).
                And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo).
                ExecuteDataSet().Tables(0).Distinct("Pk_LinhaMatriculaModulo")
            ' When no enrolment has a line in the module, the records query is skipped.
            If Not linhas.Any() Then Return New PrevistasDadasProfijCollection()
            Return New PrevistasDadasProfijCollection().Where(PrevistasDadasProfij.Columns.FK_LinhaMatricula, SubSonic.Comparison.In, linhas).Load()
        End Function

    End Class

End Namespace
