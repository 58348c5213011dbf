' Builds lists of classes, school years and class subjects by querying the curriculum tables
' through SubSonic and turning the rows into DTOs. Most methods run their queries first, then load
' lookup dictionaries keyed by the ids found in the results, and only then walk the rows in query
' order, resolving names and limits from those dictionaries. The two DaListaDisciplinasNovaTurma
' overloads work out the maximum absences per subject from the education level of the year: they
' use the CEF rule when that level is flagged and a workload-based rule otherwise.
' DaListaDisciplinasTurma instead reads the values stored on a class's existing offers and adds
' the active teachers and the shift count. No state is kept between calls, and each method creates
' the helper services it needs.
Imports InovarDal
Imports System.Linq
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Extensions.Sequence
Imports MilaLia.Core.Extensions.Data
Imports System.Diagnostics.CodeAnalysis
Imports InovarDal.DALQUINTA
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class TurmaService


        ''' <summary>
        ''' Returns the classes of one school and school year that are not yet marked as migrated,
        ''' leaving out Fk_Ano values 14, 15 and 16. Results are ordered by year and then by
        ''' designation.
        ''' </summary>
        Public Function DaListaTurmasFiltroEscolaParaMigracao(ByVal pkEscolaAgrupamento As Integer, ByVal anoLectivo As Integer) As List(Of DTOTurmas)

            Dim lstTurmasDTO As New List(Of DTOTurmas)
            'Collections
            Dim collTurmas As DALENSINOBASICO.TurmaCollection

            'queries
            collTurmas = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento) _
            .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Turma.Columns.MigrouTurmaParaNovoAno).IsEqualTo(0) _
            .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).NotIn(14, 15, 16).OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao).ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)()

            ' Each lookup dictionary is built once from the keys in the whole collection, so the
            ' loop makes no query per class. Every class's Fk_Ano, Fk_Escola and Pk_Turma must
            ' therefore be present in these dictionaries.
            Dim hashAnos = UtilService.HashNomeAnoEscolar((From x As DALENSINOBASICO.Turma In collTurmas Select x.Fk_Ano))
            Dim hashEscolas = UtilService.HashEscolaAgrupamento((From x As DALENSINOBASICO.Turma In collTurmas Select x.Fk_Escola))

            Dim cursoService As New CurriculosService
            ' The value for each class id is indexed by position 0 and 1 below, and both entries
            ' go straight into the DTO.
            Dim hashCursoTurma = cursoService.DaIDNomeCursoPelasTurmas((From x As DALENSINOBASICO.Turma In collTurmas Select x.Pk_Turma))
            Dim utilServiceGlobal As New TalroZo.GLOBAL_.UtilService

            For Each turma In collTurmas

                Dim escola = hashEscolas.Item(turma.Fk_Escola)
                Dim ano = hashAnos(turma.Fk_Ano)
                Dim curso = hashCursoTurma(turma.Pk_Turma)

                ' Because of the query filters, the anoLectivo passed here equals the class's own
                ' year, and MigrouTurmaParaNovoAno is always 0.
                lstTurmasDTO.Add(New DTOTurmas(turma.Pk_Turma, turma.Fk_Ano, turma.Fk_Escola, turma.Designacao, ano.Designacao, ano.NomeAbreviadoParaTurma, escola.NomeEscola, turma.MigrouTurmaParaNovoAno, curso(0), curso(1), turma.Fk_ProfessorDirectorTurma, turma.DTDiaSemanaAtende, turma.Fk_Gestor, turma.HoraInicioDTAtende, turma.HoraTermoDTAtende, anoLectivo))

            Next

            ' When no class matches, the dictionaries are built from empty sequences and an empty
            ' list is returned.
            Return lstTurmasDTO

        End Function

        ''' <summary>
        ''' Returns every school-year name whose education level is one of the given ids, in the
        ''' order the database returns them.
        ''' </summary>
        Public Function DaListaAnosEscolares(ByVal pkNiveisEnsino As IEnumerable(Of Integer)) As List(Of DTONomeAnoEscolar)
            Dim query = DALIDENT.DB.Select.From(DALIDENT.NomeAnoEscolar.Schema) _
                      .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).In(pkNiveisEnsino)

            Return query.ExecuteTypedList(Of DTONomeAnoEscolar)()

        End Function

        ''' <summary>
        ''' Same lookup for a single education level. When tiraP6 is set, the row whose Designacao
        ''' is "P6" is also excluded.
        ''' </summary>
        Public Function DaListaAnosEscolares(ByVal pkNiveisEnsino As Integer, ByVal tiraP6 As Boolean) As List(Of DTONomeAnoEscolar)
            Dim query = DALIDENT.DB.Select.From(DALIDENT.NomeAnoEscolar.Schema) _
                      .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(pkNiveisEnsino)

            If tiraP6 Then
                query = query.And(DALIDENT.NomeAnoEscolar.Columns.Designacao).IsNotEqualTo("P6")
            End If

            Return query.ExecuteTypedList(Of DTONomeAnoEscolar)()

        End Function


        ''' <summary>
        ''' Builds the subject list for a class that has no offers yet, taken from the active
        ''' curriculum matrix of a course. For that reason every DTO gets offer id 0.
        ''' </summary>
        Public Function DaListaDisciplinasNovaTurma(pkCurso As Integer, pkAno As Integer) As List(Of DTODisciplinasTurma)

            Dim lstDisciplinas As New List(Of DTODisciplinasTurma)

            ' The aliases CargaHoraria, Semestre and ECTS fix the column names that the loop reads
            ' back by name.
            Dim query As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                              DALENSINOBASICO.Disciplina.Columns.NomeReduzido,
                                              DALENSINOBASICO.Tables.MatrizCurricular + "." + DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                                              DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                              DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                              DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular,
                                              DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria + " CargaHoraria",
                                              DALENSINOBASICO.DistribuicaoCurricular.SemestreColumn.QualifiedName + " Semestre",
                                              DALENSINOBASICO.DistribuicaoCurricular.EctsColumn.QualifiedName + " ECTS")
            ' The inner joins keep only matrix entries that have a subject and at least one
            ' distribution row. One matrix entry can produce several rows, one per distribution,
            ' and the loop reduces these to one.
            query = query.From(DALENSINOBASICO.MatrizCurricular.Schema) _
                                                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                               .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso).And(DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0)


            ' A pkAno of 0 or less skips the year filter, so distribution rows from every year
            ' come back and only the first one per matrix entry is used.
            If pkAno > 0 Then
                query = query.And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(pkAno) 'em vocacional não quero filtar pelo ano pois a disciplina pode não transitar para o futuro 
            End If

            ' The order by Ordem is also the order of the returned list. When a matrix entry has
            ' several rows, the row kept is the one the database returns first.
            query = query.OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName)

            Dim dt = query.ExecuteDataSet().Tables(0)

            ' Holds the matrix ids already added, so that each matrix entry gives exactly one DTO.
            Dim distincts As New List(Of Integer)
            Dim utilServiceGlobal As New GLOBAL_.UtilService
            Dim UtilServiceCC As New UtilService
            ' The course is loaded only for its Fk_Escola, which the non-CEF absence rule needs.
            Dim Curso As New DALENSINOBASICO.Curso(pkCurso)
            Dim servicenovolayout As New TurmaServiceNovoLayout
            Dim cursoVocServ As New Vocacional.CursoService

            'verifica qual é o nivel de ensino para determinar o numero mazimo de faltas 
            Dim hashNivel = servicenovolayout.VerificaNivelPeloAno(pkAno)

            ' hashNivel is indexed by NivelEnsino values and comes from pkAno, so the level checks
            ' inside the loop are the same for every row.
            For Each row As DataRow In dt.Rows

                ' These three columns are converted directly, so they must not be null in any
                ' returned row.
                Dim pkDisc As Integer = row(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)
                Dim fkGrupoOpcao As Integer = row(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)
                Dim pkMc As Integer = row(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)

                If distincts.Contains(pkMc) Then ' Já existe aquela combinação  disciplina - grupo de opcao disciplinar
                    Continue For
                End If

                ' The subject name is the full name followed by whatever
                ' ConstroiGrupoOpcaoDisciplinar returns for the row's option group.
                Dim nomeDisc = DataRows.Try(row, DALENSINOBASICO.Disciplina.Columns.NomeExtenso) &
                         UtilServiceCC.ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcao, False)

                ' Reads the same matrix id as pkMc, defaulting to 0 if it is missing.
                Dim pkMatriz As Integer = DataRows.Try(row, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                ' The hour load starts from the distribution row and becomes 0 when the value is
                ' missing.
                Dim cargaHoraria As Double = utilServiceGlobal.TryGetValue(Of Double)(row("CargaHoraria"), 0)


                'verifica aqui qual é o nivel de ensi o para saber como contar as faltas 
                If (hashNivel(NivelEnsino.Vocacional) OrElse hashNivel(NivelEnsino.Profissionalizante)) Then
                    ' For vocational or professional levels, the hour load is replaced by the
                    ' module load for pkAno. Each of the three tuple entries is checked in turn
                    ' and a later match overwrites an earlier one; if no entry has PK_Ano equal to
                    ' pkAno, the distribution value stays. Example: if only Item2.PK_Ano equals
                    ' pkAno, Item2.CargaHoraria is used.
                    Dim listHash = cursoVocServ.ListarCargaHorariaModuloPorAno(pkMatriz)
                    If listHash.Item1.PK_Ano = pkAno Then cargaHoraria = listHash.Item1.CargaHoraria
                    If listHash.Item2.PK_Ano = pkAno Then cargaHoraria = listHash.Item2.CargaHoraria
                    If listHash.Item3.PK_Ano = pkAno Then cargaHoraria = listHash.Item3.CargaHoraria
                End If

                ' CEF limits are worked out from the matrix entry. Every other level derives its
                ' limit from the hour load and the course's school.
                Dim maxFaltas As Integer = 0
                If hashNivel(NivelEnsino.CEF) Then
                    maxFaltas = UtilServiceCC.DaNumeroMaximoFaltas_CEF(pkMatriz) 'calcula numero maximo de faltas
                Else
                    maxFaltas = UtilServiceCC.DaNumeroMaximoFaltas(cargaHoraria, Curso.Fk_Escola)
                End If

                ' Offer id 0 and the literal "", 1, 1, False, "", False fill the DTO fields that a
                ' class without offers has no data for. Semestre and ECTS fall back to 0.
                lstDisciplinas.Add(New DTODisciplinasTurma(pkDisc, 0, pkMatriz,
                                                           row(DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular),
                                                           fkGrupoOpcao,
                                                           nomeDisc,
                                                           utilServiceGlobal.TryGetValue(Of String)(row(DALENSINOBASICO.Disciplina.Columns.NomeReduzido), ""),
                                                           utilServiceGlobal.TryGetValue(Of Integer)(row(DALENSINOBASICO.MatrizCurricular.Columns.Ordem), 0),
                                                           "", 1, 1, cargaHoraria, False, "",
                                                           maxFaltas, False, DataRows.Try(row, "Semestre", 0), DataRows.Try(Of Double)(row, "ECTS", 0)))
                ' The id is recorded only after the DTO is added, so later rows for the same
                ' matrix entry hit the check above and are skipped.
                distincts.Add(pkMc)
            Next

            Return lstDisciplinas

        End Function


        ''' <summary>
        ''' Copies the subject list from the offers of an existing class, keeping only the
        ''' distribution rows whose year equals that class's year. The DTOs carry the real offer
        ''' ids.
        ''' </summary>
        Public Function DaListaDisciplinasNovaTurma(pkTurmaBase As Integer) As List(Of DTODisciplinasTurma)

            Dim lstDisciplinas As New List(Of DTODisciplinasTurma)

            ' The WHERE and ORDER BY are appended as text to the SQL built by SubSonic, and
            ' pkTurmaBase is bound as the @pkTurmaBase parameter. DISTINCT applies to the whole
            ' column list, so rows that differ only in distribution or offer remain separate and
            ' the loop does not merge them. The Using block disposes the table after the loop.
            Using dt As DataTable = MilaLia.Core.SQL.Q(
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " PK_Disciplina",
                         DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                         DALENSINOBASICO.Disciplina.Columns.NomeReduzido & " NomeReduzido",
                         DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem",
                         DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                         DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar",
                         DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " PK_DistribuicaoCurricular",
                         DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria & " CargaHoraria",
                         DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                         DALENSINOBASICO.Curso.Fk_EscolaColumn.QualifiedName & " FK_Escola",
                         DALENSINOBASICO.DistribuicaoCurricular.SemestreColumn.QualifiedName & " Semestre",
                            DALENSINOBASICO.DistribuicaoCurricular.EctsColumn.QualifiedName & " ECTS").From(DALENSINOBASICO.Curso.Schema) _
                                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
                                            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                            .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement() &
                " WHERE " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = @pkTurmaBase " &
                " AND " & DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName &
                " ORDER BY " & DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName,
                MilaLia.Core.SQL.Parameter("pkTurmaBase", pkTurmaBase))

                Dim UtilServiceCC As New UtilService
                ' The class is loaded only to get its year for the education-level check.
                Dim t As New DALENSINOBASICO.Turma(pkTurmaBase)

                'verifica qual é o nivel de ensino para determinar o numero mazimo de faltas 
                Dim servicenovolayout As New TurmaServiceNovoLayout
                Dim hashNivel = servicenovolayout.VerificaNivelPeloAno(t.Fk_Ano)

                For Each row As DataRow In dt.Rows

                    ' Columns are read by the aliases given in the SELECT, with missing values
                    ' falling back to the defaults given here.
                    Dim nomeDisc = DataRows.Try(row, "Disciplina")
                    Dim grupoOpcao = DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0)

                    Dim nomeDisciplina As String = nomeDisc &
                            UtilServiceCC.ConstroiGrupoOpcaoDisciplinar(grupoOpcao, False)
                    Dim cargaHoraria As Double = DataRows.Try(Of Double)(row, "CargaHoraria", 0)
                    Dim pkMatriz As Integer = DataRows.Try(row, "PK_MatrizCurricular", 0)
                    Dim maxFaltas As Integer = 0
                    If hashNivel(NivelEnsino.CEF) Then
                        maxFaltas = UtilServiceCC.DaNumeroMaximoFaltas_CEF(pkMatriz) 'calcula numero maximo de faltas
                    Else
                        ' The school comes from the joined course row, defaulting to 0.
                        maxFaltas = UtilServiceCC.DaNumeroMaximoFaltas(cargaHoraria, DataRows.Try(row, "FK_Escola", 0))
                    End If

                    lstDisciplinas.Add(New DTODisciplinasTurma(DataRows.Try(row, "PK_Disciplina", 0),
                                                               DataRows.Try(row, "PK_OfertaCurricular", 0),
                                                               pkMatriz,
                                                               DataRows.Try(row, "PK_DistribuicaoCurricular", 0),
                                                               grupoOpcao,
                                                               nomeDisciplina,
                                                               DataRows.Try(row, "NomeReduzido"),
                                                               DataRows.Try(row, "Ordem", 0),
                                                               "", 1, 1, cargaHoraria, False, "",
                                                               maxFaltas, False, DataRows.Try(row, "Semestre", 0), DataRows.Try(Of Double)(row, "ECTS", 0)))
                Next
            End Using

            ' Returns an empty list when the class has no offers matching its own year.
            Return lstDisciplinas

        End Function

        ''' <summary>
        ''' Maps subject id to short name for every subject offered in any of the given classes.
        ''' DISTINCT removes the repeats caused by several classes offering the same subject. The
        ''' name is joined through the subject's key, so each id comes with a single name.
        ''' </summary>
        Public Function DaListaIdsDisciplinasVariasTurmas(lidsturmas As List(Of Integer)) As Dictionary(Of Integer, String)

            Dim q = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeReduzido) _
                .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma) _
                .In(lidsturmas)

            ' The result is a single table, and its two columns become the dictionary key and
            ' value.
            Dim t = q.ExecuteDataSet().Tables(0)

            Return t.ToDictionary(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                                   DALENSINOBASICO.Disciplina.Columns.NomeReduzido)

        End Function


        ''' <summary>
        ''' Returns the existing offers of a class with their stored absence limit and weekly hours.
        ''' Each offer also gets the names of its active teachers and its number of shifts. When
        ''' mostraImpressao is set, only subjects flagged for the pauta are included.
        ''' </summary>
        <SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId:="query")>
        Public Function DaListaDisciplinasTurma(pkTurma As Integer, mostraImpressao As Boolean) As List(Of DTODisciplinasTurma)

            Dim lstDisciplinas As New List(Of DTODisciplinasTurma)


            'ir buscar todas as ofertas da  turma com o respectivo número de professores
            Dim dtprofsNumber As DataTable
            Dim query As SqlQuery


            ' The AS aliases are the names the loop reads back from each row.
            query = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular + " AS Pk_OfertaCurricular",
                              DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                              DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                              DALENSINOBASICO.Disciplina.Columns.NomeReduzido & " AS NomeReduzido",
                             DALENSINOBASICO.MatrizCurricular.Columns.Ordem & " AS Ordem",
                             DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS Pk_MatrizCurricular",
                             DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar",
                             DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas & " MaximoFaltas",
                             DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal & " AS CargaHorariaSemanal",
                             DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " AS IDTipoDisciplina",
                             DALENSINOBASICO.MatrizCurricular.Columns.Categoria & " AS Categoria"
                              )


            ' The left outer join keeps offers with no type correspondence; their IDTipoDisciplina
            ' is null and later becomes 0.
            query = query.From(DALENSINOBASICO.OfertaCurricular.Schema) _
                                    .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                    .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                        .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma) _
                                        .IsEqualTo(pkTurma)

            If mostraImpressao Then
                query = query.And(DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
            End If

            query = query.OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)


            Dim dtOferta = query.ExecuteDataSet().Tables(0)
            ' The distinct offer ids are the IN filter for both follow-up queries, so teachers and
            ' shifts are fetched for every offer at once instead of once per offer.
            Dim lidsoferta = dtOferta.Distinct("Pk_OfertaCurricular")

            'ir buscqr todos qs ofertas professor????

            dtprofsNumber = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                                      New Aggregate(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy),
                                                      New Aggregate(DALENSINOBASICO.OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy) _
                                   ).From(DALENSINOBASICO.OfertaProfessor.Schema) _
                                    .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
                                        .Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular) _
                                        .In(lidsoferta) _
                                        .And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet().Tables(0)

            ' The teacher query groups by teacher, offer and Activo, so an active teacher appears
            ' once per offer even when teaching several of its shifts. The distinct teacher ids
            ' are then resolved together.
            Dim lidsProfs = dtprofsNumber.Distinct("FK_Professor")

            ' The loop indexes this dictionary by every teacher id found above, so each of those
            ' ids must be present.
            Dim hashprofs = UtilService.DaIdentProfs(lidsProfs)


            ' For each offer the highest shift Numero is taken as its number of shifts; for
            ' example, shifts numbered 1, 2 and 3 give 3.
            Dim dtTurnosNumber = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max),
                                                           New Aggregate(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy)) _
            .From(DALENSINOBASICO.OfertaTurno.Schema) _
            .Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).In(lidsoferta) _
               .ExecuteDataSet().Tables(0)

            Dim utilServiceGlobal As New GLOBAL_.UtilService

            For Each row As DataRow In dtOferta.Rows

                Dim lnome_profs As New List(Of String)
                ' An offer with no shift rows keeps the default of 1.
                Dim numTurnos As Integer = 1

                Dim nofta = CInt(row("Pk_OfertaCurricular"))
                ' DataTable.Select filters the grouped teacher rows in memory by this offer's id,
                ' which is an integer and so forms a plain numeric filter.
                Dim rowProfessors() As DataRow = dtprofsNumber.Select("Fk_OfertaCurricular = " & nofta)
                For Each rprof In rowProfessors 'prof
                    Dim pfk = CInt(rprof("FK_Professor"))
                    Dim nomeProf = hashprofs(pfk).Nome

                    lnome_profs.Add(nomeProf)
                Next

                Dim rows = dtTurnosNumber.Select("Fk_OfertaCurricular = " & nofta)
                If rows.Length > 0 Then
                    ' A null maximum gives 0 rather than the default 1.
                    numTurnos = DataRows.Try(rows(0), "Numero", 0)
                End If
                ' The DataRow lookup by name falls back to a case-insensitive match, so
                ' "FK_GrupoOpcaoDisciplinar" finds the "Fk_GrupoOpcaoDisciplinar" alias.
                Dim fkGrupoOpcao As Integer = DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0)
                'nome da disciplina com o respectido grupo de opcao
                Dim nomeDisciplina As String = CStr(row("NomeExtenso")) &
                    UtilService.ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcao, False)

                ' The distribution id is 0 here, the shift count fills two parameters, teacher
                ' names are joined with ", ", and Semestre and ECTS are 0.
                Dim nova = New DTODisciplinasTurma(row("PK_Disciplina"),
                                                   nofta,
                                                   row("PK_MatrizCurricular"),
                                                   0,
                                                   fkGrupoOpcao,
                                                   nomeDisciplina,
                                                   utilServiceGlobal.TryGetValue(Of String)(row("NomeReduzido"), ""),
                                                   utilServiceGlobal.TryGetValue(Of Integer)(row("Ordem"), 0),
                                                       String.Join(", ", lnome_profs),
                                                       numTurnos,
                                                       numTurnos,
                                                              utilServiceGlobal.TryGetValue(Of Double)(row("CargaHorariaSemanal"), 0),
                                                                       False, DataRows.Try(row, "Categoria"),
                                                              utilServiceGlobal.TryGetValue(Of Integer)(row("MaximoFaltas"), 0),
                                                   False, 0, 0)

                ' The type id is set after construction and is 0 when the left join found no
                ' correspondence.
                nova.IDTipo = DataRows.Try(row, "IDTipoDisciplina", 0)

                lstDisciplinas.Add(nova)
            Next

            ' The list follows Ordem, with one entry per offer row returned by the first query.
            Return lstDisciplinas

        End Function


    End Class


End Namespace
