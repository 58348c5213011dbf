' Reads a teacher's class assignments from the basic-education database and turns them into menu
' entries and '#'-separated lookup keys. DaListaTurmasDisciplinasProfessorAulasConjuntas runs one
' SQL query over the teacher's shift offers. It then uses two lookups from TurmaServiceNovoLayout
' to label each shift, merge joint lessons that share a group across classes, and add an
' all-shifts entry when the teacher holds every shift. DaListaIdsModuloProfessorComTurma builds
' keys of the same shape for modules. The remaining methods list the active teachers of a
' discipline or module in a class, optionally narrowed to one shift, and the last one joins both
' lists.
Option Strict Off
Imports Newtonsoft.Json
Imports InovarDal
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.InovarProfij
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic


Namespace InovarProfij


    Partial Public Class ProfessorService

#Region "CON16 Criar Testes Teste Calculo de Tempo Lecionado Aulas Conjuntas"

        ''' <summary>
        ''' Returns the teacher's shifts for the school and school year as DTOs, keyed so that a
        ''' caller can tell a single shift, an all-shifts entry and a joint-lesson group entry
        ''' apart.
        ''' </summary>
        Public Function DaListaTurmasDisciplinasProfessorAulasConjuntas(idProfessor As Integer, idEscola As Integer, anoLectivo As Integer, pkGestor As Integer) As Dictionary(Of String, DTOIdentificadoresUnidadeLectivaProfij)

            ' Keys take three forms: "turma#disciplina#ofertaTurno#0" for a plain shift,
            ' "turma#disciplina#0#0" for the all-shifts entry, and
            ' "turma#disciplina#ofertaTurno#0#count#0" for an entry that carries a group.
            Dim toRet As New Dictionary(Of String, DTOIdentificadoresUnidadeLectivaProfij)

            Dim turmaService As New EnsinoBasico.TurmaServiceNovoLayout

            Dim utilServices As New EnsinoBasico.UtilService

            Dim utilsService As New UtilsService

            ' The school-year record is loaded by its Ano column; its P1DataInicio and P3DataFim
            ' bound the period used in the date filter below.
            Dim ano = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)

            ' The left join on GrupoAulasConjunta leaves Grupo as DBNull for assignments without a
            ' group, and it repeats an assignment once per group it belongs to. CONVERT style 105
            ' parses dd-mm-yyyy text. An assignment is kept when it overlaps the year, meaning it
            ' starts on or before the P3 end and ends on or after the P1 start.
            Dim query As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno + " AS Fk_OfertaTurno", DALENSINOBASICO.GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas + " AS Pk_GrupoAulasConjuntas", DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo + " AS Grupo", DALENSINOBASICO.OfertaTurno.Columns.Numero + " AS Numero", DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina + " AS Fk_Disciplina", DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma + " AS Fk_Turma", DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS NomeExtenso", DALENSINOBASICO.Disciplina.Columns.Sigla + " AS Sigla", DALENSINOBASICO.Turma.Columns.Designacao + " AS Designacao", DALENSINOBASICO.Turma.Columns.Fk_Ano + " AS Fk_Ano", DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar").From(DALENSINOBASICO.OfertaTurno.Schema).InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).LeftOuterJoin(DALENSINOBASICO.GrupoAulasConjunta.Fk_OfertaProfessorColumn, DALENSINOBASICO.OfertaProfessor.Pk_OfertaProfessorColumn).BuildSqlStatement & " WHERE " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = @idProfessor " & _
                " AND " & DALENSINOBASICO.Turma.Columns.Fk_Escola & " = @idEscola " & _
                " AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN(32, 33, 34, 35, 36, 37, 38) " & _
                " AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo " & _
                                " AND " & DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal & " <> 0" & _
                " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Activo & " = 1" & _
                " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Inicio & " <= CONVERT(DATETIME, @P3DataFim, 105)" & _
                " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Fim & " >= CONVERT(DATETIME, @P1DataInicio, 105)"

            ' The manager filter is applied only for a positive pkGestor; the parameter is still
            ' bound below even when the SQL does not reference it.
            If pkGestor > 0 Then
                query &= " AND " & DALENSINOBASICO.Turma.Columns.Fk_Gestor & " = @pkGestor"
            End If

            ' This ordering fixes the insertion order into toRet, which matters because a grouped
            ' row can only merge into entries added before it.
            query &= " ORDER BY " & DALENSINOBASICO.Turma.Columns.Fk_Ano & ", " & DALENSINOBASICO.Turma.Columns.Designacao & ", " & DALENSINOBASICO.Disciplina.Columns.NomeExtenso


            ' Every placeholder in the built SQL is bound here by name, so a placeholder renamed
            ' in the query text must also be renamed in this list.
            Dim tableQuerie As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, query, _
                                                    SQL.Parameter("idProfessor", idProfessor),
                                                    SQL.Parameter("idEscola", idEscola),
                                                    SQL.Parameter("anoLectivo", anoLectivo),
                                                    SQL.Parameter("P3DataFim", ano.P3DataFim),
                                                    SQL.Parameter("P1DataInicio", ano.P1DataInicio),
                                                    SQL.Parameter("pkGestor", pkGestor)
                                                    )


            '' Buscar numero de turnos maximo das disciplinas/Turma
            Dim numeroTurnosDisciplinaTurma As DataTable = turmaService.DaNumeroMaximoTurnos(tableQuerie.Distinct(Of Integer)("Fk_Disciplina").ToList, tableQuerie.Distinct(Of Integer)("Fk_Turma").ToList)

            '' Criar dicionario com os turnos a que o professor está associado
            Dim DicTurnosProfessor As New Dictionary(Of String, List(Of Integer))

            'Buscar a lista de Disciplinas associadas ao Professor, ao Ano e ao Ano Lectivo selecionado
            For Each r As DataRow In tableQuerie.Rows
                ' The first pass collects the distinct shift numbers the teacher holds per class
                ' and discipline, with a missing value read as 0. For example, rows for class 10
                ' and discipline 5 with Numero 1, 2, 1 give "10#5" -> {1, 2}.
                Dim nomeChave = r.Try(Of Integer)("Fk_Turma", 0) & "#" & r.Try(Of Integer)("Fk_Disciplina", 0)

                If DicTurnosProfessor.ContainsKey(nomeChave) = True Then
                    If Not DicTurnosProfessor(nomeChave).Contains(r.Try(Of Integer)("Numero", 0)) Then DicTurnosProfessor(nomeChave).Add(r.Try(Of Integer)("Numero", 0))
                Else
                    DicTurnosProfessor(nomeChave) = New List(Of Integer) From {r.Try(Of Integer)("Numero", 0)}
                End If
            Next

            '' Criar dicionario com os turnos que tem disciplinas associadas
            Dim dicDisciplinasTemTurmas = turmaService.VerificaListaDisciplinasTeemTurno(tableQuerie.Distinct(Of Integer)("Fk_OfertaTurno").ToList)

            ' Only grows when a grouped entry is added, so it keeps each grouped key unique.
            Dim count As Integer = 0


            'Buscar a lista de Disciplinas associadas ao Professor, ao Ano e ao Ano Lectivo selecionado
            For Each r As DataRow In tableQuerie.Rows
                Dim fk_Disciplina As Integer = r("Fk_Disciplina")
                Dim fk_Turma As Integer = r("Fk_Turma")


                Dim fk_OfertaTurno As Integer = r("Fk_OfertaTurno")
                Dim fk_Ano_Turma As Integer = r("Fk_Ano")
                Dim designacao As String = r("Designacao")
                Dim numero As Integer = r("Numero")
                Dim fk_grupo_opcao As Integer = r("Fk_GrupoOpcaoDisciplinar")

                ' A row whose class, discipline and shift key is already present is skipped. This
                ' collapses the duplicate rows that the group join produces when the first row for
                ' that shift had no group.
                Dim idDisRetirar = fk_Turma & "#" & fk_Disciplina & "#" & fk_OfertaTurno & "#" & 0

                '' Retirar da lista das disciplinas a mostrar no menu caso a disciplina já se encontre associada a outro turno.
                If toRet.ContainsKey(idDisRetirar) Then
                    '' chave ID da ID OfertaProfessor
                Else
                    '' Caso nao tenha Grupo esta variavel prevalece a false

                    Dim hasGrupo = r("Grupo") IsNot DBNull.Value

                    Dim designacaoAno As String = EnsinoBasico.UtilService.DaDesignacaoAno(fk_Ano_Turma)

                    Dim adicionada As Boolean = False

                    Dim grupoGrupo = 0

                    Dim nomeDisciplina As String = r("NomeExtenso")


                    ' The LE1/LE2 suffix goes into the display name and is also written back into
                    ' the row's Sigla, so the all-shifts label built later for this row carries it
                    ' too.
                    Select Case fk_grupo_opcao
                        Case Grupo.LE1
                            nomeDisciplina = nomeDisciplina & " (LE1)"
                            r("Sigla") = r.Try(Of String)("Sigla") & " (LE1)"
                        Case Grupo.LE2
                            nomeDisciplina = nomeDisciplina & " (LE2)"
                            r("Sigla") = r.Try(Of String)("Sigla") & " (LE2)"
                    End Select

                    ' The lookup is indexed directly by the offer shift, so it must hold an entry
                    ' for every Fk_OfertaTurno that the query returned.
                    If dicDisciplinasTemTurmas(fk_OfertaTurno) Then
                        nomeDisciplina = nomeDisciplina & " (T" & numero & ")"
                    End If

                    ''se tiver grupo
                    If hasGrupo Then
                        '' Criar ID com o Newgrupo
                        grupoGrupo = r("Grupo")
                        '' Alterar o Nome para não ficar '' e conter o grupo.
                        nomeDisciplina = nomeDisciplina & " (G" & grupoGrupo & ")"

                        ' Existing entries for the same group and discipline in a different class
                        ' become joint lessons. Each one absorbs this row's text, shift and class,
                        ' and adicionada then stops this row from getting a plain or all-shifts
                        ' entry.
                        For Each keys In toRet.Where(Function(d) d.Value.Grupo = grupoGrupo AndAlso d.Value.ID_Disciplina = fk_Disciplina AndAlso d.Value.ID_Turma <> fk_Turma)
                            adicionada = True
                            toRet(keys.Key).Aula_Conjunta = True
                            toRet(keys.Key).ConstroiTexto(designacaoAno, designacao, nomeDisciplina)
                            toRet(keys.Key).AddIDOfertaTurno(fk_OfertaTurno)
                            toRet(keys.Key).AddPkTurma(fk_Turma)
                        Next

                        ' The grouped entry is added under a suffixed key whether or not a merge
                        ' happened, so later rows of the same group in other classes can find it
                        ' through the Where above.
                        Dim dto = New DTOIdentificadoresUnidadeLectivaProfij(fk_Turma, designacao, fk_Disciplina, r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso), fk_OfertaTurno, numero, fk_Ano_Turma, designacaoAno, grupoGrupo, False, fk_grupo_opcao, False)
                        dto.ConstroiTexto(designacaoAno, designacao, nomeDisciplina)
                        dto.AddIDOfertaTurno(fk_OfertaTurno)

                        dto.AddPkTurma(fk_Turma)

                        toRet.Add(idDisRetirar & "#" & count & "#" & 0, dto)
                        count += 1

                    End If


                    ' A merged row ends here, so it gets neither a plain entry nor an all-shifts
                    ' check.
                    If adicionada Then Continue For

                    ' This is reached for rows without a group and for grouped rows that found
                    ' nothing to merge with. In the second case the row has both this plain entry
                    ' and the suffixed grouped entry.
                    Dim dtoo = New DTOIdentificadoresUnidadeLectivaProfij(fk_Turma, designacao, fk_Disciplina, r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso), fk_OfertaTurno, numero, fk_Ano_Turma, designacaoAno, grupoGrupo, hasGrupo, fk_grupo_opcao, False)

                    dtoo.ConstroiTexto(designacaoAno, designacao, nomeDisciplina)
                    dtoo.AddIDOfertaTurno(fk_OfertaTurno)
                    dtoo.AddPkTurma(fk_Turma)
                    toRet.Add(idDisRetirar, dtoo)


                    ' It stays 0 unless the discipline has more than one shift in the class. Since
                    ' every key holds at least one shift number, a single-shift discipline never
                    ' gets an all-shifts entry.
                    Dim maxTurnos As Integer = 0

                    ' The table from DaNumeroMaximoTurnos is filtered in memory. It must expose
                    ' Fk_Disciplina, Fk_Turma and Turnos columns for this expression to work.
                    Dim tbTurnos() As DataRow = numeroTurnosDisciplinaTurma.Select("Fk_Disciplina = " & fk_Disciplina & " AND Fk_Turma = " & fk_Turma & " AND Turnos > 1")

                    '' Verificar se há mais que um turno
                    If tbTurnos.Count > 0 Then

                        maxTurnos = tbTurnos(0)("Turnos")

                    End If

                    ' For example, if Turnos is 2 and the teacher's list for "10#5" is {1, 2}, the
                    ' counts match and an all-shifts entry with offer shift 0 is built.
                    If DicTurnosProfessor(fk_Turma & "#" & fk_Disciplina).Count = maxTurnos Then

                        nomeDisciplina = "<Todos os Turnos (" & r.Try(Of String)("Sigla") & ")>"

                        idDisRetirar = fk_Turma & "#" & fk_Disciplina & "#" & 0 & "#" & 0

                        Dim dtooo = New DTOIdentificadoresUnidadeLectivaProfij(fk_Turma, designacao, fk_Disciplina, r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso), 0, numero, fk_Ano_Turma, designacaoAno, grupoGrupo, False, fk_grupo_opcao, False)

                        dtooo.ConstroiTexto(designacaoAno, designacao, nomeDisciplina)
                        dtooo.AddIDOfertaTurno(0)
                        dtooo.AddPkTurma(fk_Turma)
                        ' The indexer assignment replaces any earlier all-shifts entry, so
                        ' reaching this point once per shift of the same discipline leaves a
                        ' single entry.
                        toRet(idDisRetirar) = dtooo
                    End If
                End If
            Next
            Return toRet
        End Function


#End Region

#Region "Carga Horario Letivo Professor"

        '' Docente 1 - Turno 1 - Diciplina 1 - CargaSemanal 1 - PercentagemCarga 1 - N Total Horas 1 - Letivas N 1  - Dist N 1 
        Public Function DaListaIdsModuloProfessorComTurma(pkProfessor As Integer, pkTurma As Integer) As List(Of String)

            ' Collects the keys of the modules the teacher actively holds in the class, in the
            ' same "id#shift#class#0" form used for the all-shifts keys.
            Dim listaIDsDisciplinasUtilizadas = New List(Of String) '' Lista utilizada para posteriormente limpar listaDistribuicaoServico com alteraçoes de disciplinas realizadas depois de associar docentes

            Dim turmaService As New TurmasService

            '' Buscar lista de Disciplinas Associadas

            '' Sintaxe Select com Subsonic
            Dim sqlquery As DataSet = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaTurnoModulo.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy), _
                                      New Aggregate(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "IDOfertaTurno", AggregateFunction.GroupBy), _
                                      New Aggregate(DALENSINOBASICO.OfertaModuloProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy), _
                                      New Aggregate(DALENSINOBASICO.OfertaModular.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                                      New Aggregate(DALENSINOBASICO.MatrizModular.Fk_ModuloColumn, "IDModulo", AggregateFunction.GroupBy),
                                      New Aggregate(DALENSINOBASICO.OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, "Fk_GrupoOpcaoModular", AggregateFunction.GroupBy),
                                        New Aggregate(DALENSINOBASICO.OfertaModuloProfessor.ActivoColumn, AggregateFunction.GroupBy)
                                      ) _
                              .From(DALENSINOBASICO.OfertaModuloProfessor.Schema) _
                              .InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
                              .InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn) _
                              .InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn) _
                              .Where(DALENSINOBASICO.OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                              .And(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                              .And(DALENSINOBASICO.OfertaModuloProfessor.Columns.Activo).IsEqualTo(1) _
                              .ExecuteDataSet()

            ' The GroupBy aggregates make each row a distinct combination of shift, teacher, class
            ' and module. The query is limited to active assignments of this teacher in this
            ' class.
            For Each r As DataRow In sqlquery.Tables(0).Rows
                ' Each module shift adds its own key, so a module with two held shifts contributes
                ' two specific keys.
                listaIDsDisciplinasUtilizadas.Add(CInt(r("IDModulo")) & "#" & CInt(r("IDOfertaTurno")) & "#" & pkTurma & "#" & 0)

                ' Shift 0 in the key marks the all-shifts form for the module.
                Dim idModuloTodosTurnos = CInt(r("IDModulo")) & "#" & 0 & "#" & pkTurma & "#" & 0

                ' The "all shifts" key module#0#class#0 is added once, when it is not yet listed
                ' and the teacher holds every shift of the module.
                If listaIDsDisciplinasUtilizadas.Contains(idModuloTodosTurnos) OrElse turmaService.VerificaSeProfTemTodosTurnosModulos(pkProfessor, pkTurma, CInt(r("IDModulo"))) = False Then
                    ' The Contains check is evaluated first, so once the all-shifts key is listed,
                    ' later rows of the same module skip the database check.
                    Continue For
                End If
                listaIDsDisciplinasUtilizadas.Add(idModuloTodosTurnos)

            Next

            ' The list can be empty when the teacher holds no active module in the class.
            Return listaIDsDisciplinasUtilizadas
        End Function

        ''' <summary>
        ''' Lists the distinct active teachers assigned to a discipline in a class, across all its
        ''' shifts or within a single offer shift.
        ''' </summary>
        Public Function DaListaProfessoresNaDisciplinaTurnoETurma(pkDisciplina As Integer, pkOfertaTurno As Integer, pkTurma As Integer) As List(Of Integer)

            Dim query As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).From(DALENSINOBASICO.OfertaCurricular.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(1)

            ' A pkOfertaTurno of 0 or less leaves the query unrestricted by shift.
            If pkOfertaTurno > 0 Then query.And(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno)

            Dim tbQuery = query.ExecuteDataSet.Tables(0)

            ' Distinct removes teachers who appear through several shifts of the same discipline.
            Return tbQuery.Distinct(Of Integer)(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).ToList()

        End Function

        ''' <summary>
        ''' Does the same as the discipline lookup, but for a module, going through the modular
        ''' offer tables and module teacher assignments.
        ''' </summary>
        Public Function DaListaProfessoresNoModuloTurnoETurma(pkModulo As Integer, pkOfertaTurno As Integer, pkTurma As Integer) As List(Of Integer)

            Dim query As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).From(DALENSINOBASICO.OfertaModular.Schema).InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn, DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn).InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).InnerJoin(DALENSINOBASICO.OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn).Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo).And(DALENSINOBASICO.OfertaModuloProfessor.Columns.Activo).IsEqualTo(1)

            ' As above, a pkOfertaTurno of 0 or less means any shift of the module.
            If pkOfertaTurno > 0 Then query.And(DALENSINOBASICO.OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).IsEqualTo(pkOfertaTurno)

            Dim tbQuery = query.ExecuteDataSet.Tables(0)

            Return tbQuery.Distinct(Of Integer)(DALENSINOBASICO.OfertaModuloProfessor.Columns.Fk_Professor).ToList()

        End Function

        ''' <summary>
        ''' Treats pkModulo both as a discipline id and as a module id and concatenates the two
        ''' lookups. The same pkOfertaTurno is applied in both the curricular and the modular shift
        ''' tables.
        ''' </summary>
        Public Function DaListaProfessoresNaUnidadeCurricularTurnoETurma(pkModulo As Integer, pkOfertaTurno As Integer, pkTurma As Integer) As List(Of Integer)

            Dim toRet As New List(Of Integer)
            toRet.AddRange(DaListaProfessoresNaDisciplinaTurnoETurma(pkModulo, pkOfertaTurno, pkTurma))
            toRet.AddRange(DaListaProfessoresNoModuloTurnoETurma(pkModulo, pkOfertaTurno, pkTurma))

            ' The two lists are not merged, so a teacher found by both lookups appears twice.
            Return toRet

        End Function

#End Region

    End Class

End Namespace
