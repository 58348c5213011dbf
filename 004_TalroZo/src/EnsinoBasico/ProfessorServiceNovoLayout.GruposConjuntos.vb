' Manages joint-class groups for a teacher's offers and the summaries tied to them.
' GravaGrupoAulasConjuntas stores each offer's group values, then stamps a new GUID on every
' still-unmarked summary of the affected turno, class, teacher and discipline keys.
' DaAulasConjuntasIDProfessor reads a teacher's active offers for a school year and returns one
' DTO per offer, with the saved groups and display labels. DaListaEscolasProfessor lists the
' schools of those offers. DaListaSumarios picks one of three summary queries from its flags,
' attaches the present teachers and filters by visibility.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' Saves each DTO's group entries against its teacher offer, then marks the matching
        ''' summaries with GUIDs, using one batch user string for every save.
        ''' </summary>
        Public Sub GravaGrupoAulasConjuntas(aulasconjuntas As List(Of DTOGrupoAulasConjuntas), user As String, ip As String)

            Dim gacs As New GrupoAulasConjuntaCollection()

            ' Built from user and ip with 50 through UtilService.BuildBySubSonic and reused by all
            ' three BatchSave calls, so every row written here carries the same batch user.
            Dim strBatchUser As String = UtilService.BuildBySubSonic(user, ip, 50)


            'No aulaconjunta temos os varios grupos p cada turma

            For Each aulaconjunta In aulasconjuntas
                For Each grupo In aulaconjunta.Grupos
                    ' Each Grupos entry becomes one GrupoAulasConjunta built from the entry key,
                    ' holding the owning offer and the entry value as its group. An offer whose
                    ' dictionary is empty adds nothing.
                    Dim gac = New GrupoAulasConjunta(grupo.Key) With {
                        .Fk_OfertaProfessor = aulaconjunta.FK_OfertaProfessor,
                        .Grupo = grupo.Value
                    }
                    gacs.Add(gac)
                Next
            Next
            ' Runs before the lookup below because that query inner-joins GrupoAulasConjunta on
            ' the offer. An offer whose group rows were not yet stored would drop out of its
            ' result.
            gacs.BatchSave(strBatchUser)

            ' Finds the distinct turno, class, teacher and discipline keys of the saved offers by
            ' following offer to turno, then to curricular offer, then to curricular matrix.
            Using dtgruposofertas = DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                            OfertaCurricular.Columns.Fk_Turma & " Fk_Turma",
                                            OfertaProfessor.Columns.Fk_Professor & " Fk_Professor",
                                            MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina").From(OfertaProfessor.Schema).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn).
                    Where(OfertaProfessor.Columns.Pk_OfertaProfessor).
                    In(From x In gacs Select x.Fk_OfertaProfessor).ExecuteDataSet().Tables(0)

                ' Each column becomes its own distinct list, and the summary queries test each
                ' column against its list separately. A summary therefore matches when each of its
                ' four keys occurs in some offer here, not necessarily the same one. For example,
                ' offers (turno 1, class 10) and (turno 2, class 20) also let a summary with turno
                ' 1 and class 20 through.
                Dim lista_turmas = DataTables.Distinct(dtgruposofertas, "Fk_Turma")
                Dim lista_turnos = DataTables.Distinct(dtgruposofertas, "Pk_OfertaTurno")
                Dim lista_professor = DataTables.Distinct(dtgruposofertas, "Fk_Professor")
                Dim lista_disciplinas = DataTables.Distinct(dtgruposofertas, "Fk_Disciplina")

                ' Summaries of the teacher of record. Only rows whose SumarioAulasConjuntas equals
                ' the empty string are taken, so rows already holding a mark keep their value.
                Dim sums As ProfessorSumarioCollection = DB.Select().From(ProfessorSumario.Schema) _
                                .Where(ProfessorSumario.Columns.Fk_OfertaTurno).In(lista_turnos).And(ProfessorSumario.Columns.Fk_Turma).In(lista_turmas) _
                                .And(ProfessorSumario.Columns.Fk_Professor).In(lista_professor).And(ProfessorSumario.Columns.Fk_Disciplina).In(lista_disciplinas) _
                                .And(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo("").ExecuteAsCollection(Of ProfessorSumarioCollection)()

                ' The same filter applied to the replacement columns. This picks up summaries
                ' where the group's teacher, turno and discipline are the ones that were replaced.
                Dim sumsSubs As ProfessorSumarioCollection = DB.Select().From(ProfessorSumario.Schema) _
                                .Where(ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida).In(lista_turnos).And(ProfessorSumario.Columns.Fk_Turma).In(lista_turmas) _
                                .And(ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido).In(lista_professor).And(ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida).In(lista_disciplinas) _
                                .And(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo("").ExecuteAsCollection(Of ProfessorSumarioCollection)()

                ' Non-integrated summaries, matched on the summary's turno and discipline and on
                ' the teacher who will be replaced. They also need an empty mark.
                Dim sumsNi As SumariosNaoIntegradoCollection = DB.Select().From(SumariosNaoIntegrado.Schema).Where(SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario).In(lista_turnos).And(SumariosNaoIntegrado.Columns.Fk_Turma).In(lista_turmas) _
                                .And(SumariosNaoIntegrado.Columns.Fk_ProfessorAQuemVaiSubstituir).In(lista_professor).And(SumariosNaoIntegrado.Columns.Fk_DisciplinaDoSumario).In(lista_disciplinas) _
                                .And(SumariosNaoIntegrado.Columns.SumarioAulasConjuntas).IsEqualTo("").ExecuteAsCollection(Of SumariosNaoIntegradoCollection)()


                Dim sumariosSave As New ProfessorSumarioCollection
                ' Each summary is rebuilt from its primary key with only the mark set. A separate
                ' GUID is generated for every row, so no two marked rows share a value.
                For Each sumario In sums.Concat(sumsSubs)
                    Dim novoGuid = Guid.NewGuid.ToString
                    Dim sum As New ProfessorSumario(sumario.Pk_ProfessorSumario) With {
                        .SumarioAulasConjuntas = novoGuid
                    }
                    sumariosSave.Add(sum)
                Next

                Dim sumariosNaoIntegrados As New SumariosNaoIntegradoCollection

                ' Same marking for non-integrated summaries, each with its own GUID.
                For Each sumario In sumsNi
                    Dim novoGuid = Guid.NewGuid.ToString
                    Dim sum As New SumariosNaoIntegrado(sumario.Pk_SumarioNaoIntegrado) With {
                        .SumarioAulasConjuntas = novoGuid
                    }
                    sumariosNaoIntegrados.Add(sum)
                Next


                ' Written only after every GUID is assigned, with the same batch user as the group
                ' save.
                sumariosSave.BatchSave(strBatchUser)
                sumariosNaoIntegrados.BatchSave(strBatchUser)
            End Using


        End Sub

        ''' <summary>
        ''' Returns one DTO per distinct result row for the teacher's active offers in classes of
        ''' the given school year. Rows are ordered by discipline name, then turno number.
        ''' </summary>
        Public Function DaAulasConjuntasIDProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTOGrupoAulasConjuntas)
            Dim dtoAulasConjuntas As New List(Of DTOGrupoAulasConjuntas)

            'OBTER TODAS AS TURMAS QUAL O PROFESSOR DÁ AULA
            Using dtProf = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                      Disciplina.Columns.Sigla & " Sigla",
                                      OfertaTurno.Columns.Numero & " Numero",
                                      Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                      OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                      OfertaProfessor.Columns.Pk_OfertaProfessor & " Pk_OfertaProfessor",
                                      Turma.Columns.Pk_Turma & " Pk_Turma",
                                      Turma.Columns.Fk_Escola & " Fk_Escola",
                                      Turma.Columns.Designacao & " Designacao",
                                      Turma.Columns.Fk_Ano & " Fk_Ano",
                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar").From(OfertaProfessor.Schema) _
                                      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                                      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                      .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                      .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                      .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                      .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
                                      .OrderAsc(Disciplina.Columns.NomeExtenso).OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet().Tables(0)


                ' A single query loads the groups of every offer in the result. Each row picks out
                ' its own groups in memory further down.
                Dim grupos_aulasconjuntas As GrupoAulasConjuntaCollection = DB.Select().From(GrupoAulasConjunta.Schema) _
                    .Where(GrupoAulasConjunta.Columns.Fk_OfertaProfessor).In(DataTables.Distinct(dtProf, "Pk_OfertaProfessor")).ExecuteAsCollection(Of GrupoAulasConjuntaCollection)()

                ' The year, school and option-group lookups are built once from the distinct keys,
                ' so the loop runs no label queries. A key absent from a lookup leaves that label
                ' empty.
                Dim dNomesAno = UtilService.HashNomeAnoEscolar(DataTables.Distinct(dtProf, "Fk_Ano"))
                Dim dExtensos = UtilService.HashEscolaAgrupamento(DataTables.Distinct(dtProf, "Fk_Escola"))
                Dim dGrupos = UtilService.HashGrupoOpcaoDisciplinar(DataTables.Distinct(dtProf, "Fk_GrupoOpcaoDisciplinar"))

                Dim turmasv As New TurmaService()

                For Each row As DataRow In dtProf.Rows

                    Dim NomeDisciplina As String = row("NomeExtenso")
                    ' Null or missing keys read as 0 through DataRows.Try. A 0 key only yields a
                    ' label if that lookup happens to contain 0.
                    Dim stPkGrupo As Integer = DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0)

                    Dim stPkAno As Integer = DataRows.Try(row, "Fk_Ano", 0)
                    Dim stPkEscola As Integer = DataRows.Try(row, "Fk_Escola", 0)
                    Dim NomeAno As String = ""
                    Dim NomeEscola As String = ""
                    Dim Abreviatura As String = ""

                    If dNomesAno.ContainsKey(stPkAno) Then
                        NomeAno = dNomesAno.Item(stPkAno).NomeAbreviadoParaTurma
                    End If
                    If dExtensos.ContainsKey(stPkEscola) Then
                        NomeEscola = dExtensos.Item(stPkEscola).NomeEscola
                    End If
                    If dGrupos.ContainsKey(stPkGrupo) Then
                        Abreviatura = dGrupos.Item(stPkGrupo).Abreviatura
                    End If

                    ' Example: NomeExtenso "Inglês" with abbreviation "B", on a discipline with
                    ' turnos and turno number 2, gives "Inglês (B) (T2)". Without an abbreviation
                    ' or turnos it stays "Inglês".
                    If Abreviatura <> "" Then
                        NomeDisciplina = NomeDisciplina + " (" & Abreviatura & ")"
                    End If

                    ' The turno suffix depends on TurmaService.VerificaDisciplinaTemTurno for the
                    ' row's turno offer, called once per row.
                    If turmasv.VerificaDisciplinaTemTurno(DataRows.Try(row, "Pk_OfertaTurno", 0)) Then
                        NomeDisciplina = NomeDisciplina + " (T" & DataRows.Try(row, "Numero", 0) & ")"
                    End If

                    Dim pkOfertaProf As Integer = row("Pk_OfertaProfessor")

                    ' Keeps only the groups saved for this row's offer.
                    Dim gruposQueEu As IEnumerable(Of GrupoAulasConjunta) = From g In grupos_aulasconjuntas Where g.Fk_OfertaProfessor = pkOfertaProf

                    ' Groups are sorted by value, then keyed by their group row key, with the
                    ' group value as the entry. The class label joins year, designation and
                    ' school; for example, year "5", class "A" and school "Sede" give "5 (A) /
                    ' Sede".
                    Dim dtogrupo = New DTOGrupoAulasConjuntas(pkOfertaProf, gruposQueEu.OrderBy(Function(x) x.Grupo).ToDictionary(Function(k) k.Pk_GrupoAulasConjuntas, Function(v) v.Grupo), DataRows.Try(row, "Pk_Turma", 0), NomeAno & " (" & DataRows.Try(row, "Designacao") & ") / " & NomeEscola, DataRows.Try(row, "Pk_Disciplina", 0), NomeDisciplina, stPkEscola, stPkAno)
                    dtoAulasConjuntas.Add(dtogrupo)

                Next
            End Using

            Return dtoAulasConjuntas

        End Function

        ''' <summary>
        ''' Returns a school key to school name map for the schools of the teacher's active offers
        ''' in the year. A pkGestor of 0 or less skips the manager filter.
        ''' </summary>
        Public Function DaListaEscolasProfessor(pkProfessor As Integer, anoLectivo As Integer, pkGestor As Integer) As Dictionary(Of Integer, String)

            Dim query = DB.Select(Turma.Fk_EscolaColumn.QualifiedName, "Fk_Escola").From(Turma.Schema).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).And(Turma.Columns.AnoLectivo).
                IsEqualTo(anoLectivo).And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0)

            ' The result of And is discarded, so the extra condition relies on the builder adding
            ' it to query itself.
            If pkGestor > 0 Then
                query.And(Turma.Columns.Fk_Gestor).IsEqualTo(pkGestor)
            End If

            ' Distinct school keys from the teacher's classes. Names come from a second query
            ' through DALIDENT.DB, keyed by Pk_EscolaAgrupamento.
            Dim listaEscolas = DataTables.Distinct(query.ExecuteDataSet().Tables(0), "Fk_Escola")
            Return DataTables.ToDictionary(DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.NomeEscola, DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).From(DALIDENT.EscolasAgrupamento.Schema) _
                         .Where(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(listaEscolas).ExecuteDataSet().Tables(0), _
                         DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, DALIDENT.EscolasAgrupamento.Columns.NomeEscola)


        End Function

        ''' <summary>
        ''' Dada uma turma e uma disciplina (e turnos da disciplina) esta funcao vai obter a lista de sumarios para a turma/disciplina/turno que esta entre as datas inicio-termo inclusive.
        ''' ATENÇÃO: A  data inicio tem de pertencer a uma semana completa para o funcionamento da funcao.
        ''' </summary>
        Public Function DaListaSumarios(dataInicio As Date, dataTermo As Date, pksTurmas As List(Of Integer), pkDisciplina As Integer,
                                        pkProf As Integer, pksOfertaTurnos As List(Of Integer), aulaConjunta As Boolean,
                                        comtodosturnos As Boolean, disciplinaconjunta As Boolean, Optional ByVal pkProfessorQueVe As Integer = 0) As List(Of DTOSumarios)

            ' A -1 in the turno list replaces the aulaConjunta argument with the check on the
            ' first class and the discipline. This step and the branches below read pksTurmas(0),
            ' so the class list must not be empty.
            If pksOfertaTurnos.Contains(-1) Then
                aulaConjunta = New TurmaServiceNovoLayout().VerificaSeTurmaEDisciplinaSaoConjuntos(pksTurmas(0), pkDisciplina)

            End If

            Dim sums As List(Of DTOSumarios)
            ' The joint case wins and receives every class. Otherwise, a 0 in the turno list
            ' selects all turnos plus joint summaries for the first class, and any other list
            ' selects those turnos for the first class.
            If aulaConjunta Then
                sums = DaSumariosAulasConjuntas(dataInicio, dataTermo, pksTurmas, pkDisciplina, pkProf, pksOfertaTurnos, disciplinaconjunta)
            ElseIf pksOfertaTurnos.Contains(0) Then
                sums = DaSumariosTodosTurnosMaisConjuntos(dataInicio, dataTermo, pksTurmas(0), pkProf, pkDisciplina)
            Else
                sums = DaSumariosAulasNaoConjuntas(dataInicio, dataTermo, pksTurmas(0), pksOfertaTurnos, pkDisciplina, pkProf, comtodosturnos)
            End If

            'vou busacar os presentes de cada professor para dar um
            Dim colpp As New ProfessorPresenteSumarioCollection
            ' The summary keys go to GetSplittedList with 2000, and one IN query runs per returned
            ' list. All presence rows are gathered into colpp.
            For Each lp In (New UtilService).GetSplittedList(Of Integer)((From x In sums Select x.PK_ProfessorSumario), 2000)
                colpp.AddRange(DB.Select() _
                        .From(ProfessorPresenteSumario.Schema) _
                        .Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario) _
                        .In(lp).ExecuteAsCollection(Of ProfessorPresenteSumarioCollection)())
            Next

            For Each sumario In sums
                Dim idsumario = sumario.PK_ProfessorSumario
                ' Scans all of colpp for each summary, matching on the summary key.
                Dim presentes As IEnumerable(Of ProfessorPresenteSumario) = From xprof As ProfessorPresenteSumario In colpp Where xprof.Fk_ProfessorSumario = idsumario

                ' With no presence rows, the summary's own teacher is appended to whatever
                ' FKs_Professor already holds. With presence rows, the list is replaced, so rows
                ' for teachers 7 and 9 give {7, 9} whatever FK_Professor is.
                If presentes.Count() = 0 Then
                    'Nao existe info de presentes num sumario (futuro, ainda n foi aberto, nao e lvl: criar info no sumario em 1 criação de objeto)
                    sumario.FKs_Professor.Add(sumario.FK_Professor)
                Else
                    'Nesta parte estou a informar com todos os professores que deram aula nesta aula conjunta (do sumario em questao ou registado)
                    sumario.FKs_Professor = presentes.Select(Function(x) x.Fk_Professor).ToList()
                End If

            Next


            'e aqui basicamente preciso de passar a vacas algo como se nao está em aulas conjuntas, verifica se pode ou nao verificar
            Return SoSumariosVisiveisAoProfessor(sums, pkProfessorQueVe)


        End Function

    End Class
End Namespace
