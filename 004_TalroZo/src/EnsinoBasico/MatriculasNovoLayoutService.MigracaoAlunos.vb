' Computes a student's final CEF mention from grade averages and migrates students from one school
' year into the next. Each list function queries the previous year's enrolments by their
' TransitaAno flag and drops students who already have a matching enrolment in the target year.
' The matching migration sub then re-creates each chosen Matricula in its destination class. It
' saves that record before TurmaService builds its subject lines. Promoted students move up one
' level, while repeaters keep theirs.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.IGEFEDTOs
Imports TalroZo.NovoLayoutDTOS

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

#Region "Pauta Final"
    ''' <summary>
    ''' Averages the Nota3P grades per ComponenteCEF by matching each row's matrix Categoria to the
    ''' enum description. It then overrides the practical component with values from the student's
    ''' habilitacao. Checks run in a fixed order: internship admission when Ect is 0, then
    ''' Sociocultural and Cientifica, then the practical part.
    ''' </summary>
    Public Function DaMencaoCEF(pkMatricula As Integer) As String
        Using dt = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(LinhaMatriculaNota.Nota3PColumn, "Valor"), SubsonicExtensions.Group(MatrizCurricular.CategoriaColumn, "Categoria"), SubsonicExtensions.Group(MatrizCurricular.Pk_MatrizCurricularColumn, "")).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)

            Dim habilitacao = ECTService.GetHabilitacao(pkMatricula)

            Dim componentesEMedias = New Dictionary(Of ComponenteCEF, Integer)

            Dim novoLayoutTurmaService = New TurmaServiceNovoLayout

            ' Returns flags keyed by NivelEnsino for this enrolment. They choose both how the
            ' practical component is built and which pass rule applies.
            Dim niveisDaMatricula = novoLayoutTurmaService.VerificaNivelPelaMatricula(pkMatricula)

            For Each componente As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))

                Dim lista As New List(Of Double)
                ' Rows whose category matches no enum description are ignored. A component with no
                ' matching rows is left at 0.
                For Each row In dt.Select("Categoria = '" & Enums.GetDescription(componente) & "'")
                    Dim i As String = DataRows.Try(row, "Valor", "")

                    ' A non-numeric or missing grade counts as 0 rather than being skipped, so it
                    ' lowers the average. For example, 4, blank and 4 give 8/3 = 2.67, which
                    ' rounds to 3.
                    lista.Add(If(IsNumeric(i), CDbl(i), 0))

                Next

                If lista.Count = 0 Then
                    componentesEMedias(componente) = 0
                Else
                    ' Rounds away from zero, so the averages of 2 and 3 (2.5) give 3 and of 3 and
                    ' 4 (3.5) give 4. An average of 2.4 gives 2 and fails the later >= 3 tests.
                    componentesEMedias(componente) = CInt(Math.Round(lista.Average(), 0, MidpointRounding.AwayFromZero))
                End If
            Next

            'DisÁreas contidas no mesmo componente
            Dim uTiLs = New UtilService

            ' The Pratica average from the loop is always replaced here. For the CEF second cycle
            ' it is Ect alone. Otherwise UtilService combines Ect and Paf.
            If niveisDaMatricula(NivelEnsino.CEF_2Ciclo) Then
                componentesEMedias(ComponenteCEF.Pratica) = CInt(habilitacao.Ect)
            Else
                componentesEMedias(ComponenteCEF.Pratica) = uTiLs.DaMediaComponentePraticaCEF(CInt(habilitacao.Ect), CInt(habilitacao.Paf))
            End If

            ' An Ect of 0 ends the evaluation with an internship decision. Only Sociocultural,
            ' Cientifica and Tecnologica are checked, and each must be at least 3.
            If habilitacao.Ect = 0 Then

                If componentesEMedias(ComponenteCEF.Sociocultural) >= 3 AndAlso componentesEMedias(ComponenteCEF.Cientifica) >= 3 AndAlso componentesEMedias(ComponenteCEF.Tecnologica) >= 3 Then
                    Return "Admitido a Estágio"
                Else
                    Return "Não Admitido a Estágio"
                End If
            End If

            ' Checked before the practical component, so a student with Sociocultural 2 and
            ' Pratica 5 gets Não Aprovado, not Certificado Escolar.
            If componentesEMedias(ComponenteCEF.Sociocultural) < 3 OrElse componentesEMedias(ComponenteCEF.Cientifica) < 3 Then
                Return "Não Aprovado"
            End If

            If niveisDaMatricula(NivelEnsino.CEF_2Ciclo) Then
                If componentesEMedias(ComponenteCEF.Pratica) < 3 Then Return "Certificado Escolar"
            Else
                ' Outside the second cycle, Paf below 3 alone gives Certificado Escolar, even when
                ' the combined Pratica is 3 or more.
                If habilitacao.Paf < 3 OrElse componentesEMedias(ComponenteCEF.Pratica) < 3 Then Return "Certificado Escolar"
            End If

            Return "Aprovado"
        End Using
    End Function

#End Region
#Region "MigrarRepetentesAnoAnterior"

    ''' <summary>
    ''' Lists students whose previous-year enrolment is marked as transiting (TransitaAno = 1) with
    ''' situação 1. They must be at the level that precedes the year of class pkTurma, and students
    ''' with any enrolment in that class's school year are left out. Labels are built from batched
    ''' lookups, and the result is sorted by ComparadorDTODadosAlunoMigracaoForaCiclos.
    ''' </summary>
    Public Function DaListaAlunosPodemTransitarDoAnoEAnoLectivoAnteriorDaTurma(pkTurma As Integer) As List(Of DTODadosAlunoMigracaoForaCiclos)
        Dim listaDtoMigAnoAnterior As New List(Of DTODadosAlunoMigracaoForaCiclos)
        Dim tur As New Turma(pkTurma)

        Dim listaNiveis As New List(Of Integer)

        Dim uTils = New GLOBAL_.UtilService

        ' Maps the target class's Fk_Ano to the Fk_Nivel values accepted from the previous year.
        ' Year 5 takes the range 3 to 4 from ForXtoY, and each other listed case takes a single
        ' level. Any other Fk_Ano leaves listaNiveis empty.
        Select Case tur.Fk_Ano

            Case 5

                listaNiveis = uTils.ForXtoY(3, 4)

            Case 9, 18
                listaNiveis.Add(8)

            Case 11
                listaNiveis.Add(10)

            Case 14
                listaNiveis.Add(13)

            Case 20
                listaNiveis.Add(9)

            Case 21
                listaNiveis.Add(11)

            Case 23
                listaNiveis.Add(12)

        End Select

        'Devia ser SELECT DISTINCT m.Fk_Aluno, m.Pk_Matricula
        Using dt = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                             Turma.Columns.Fk_Ano & " Fk_Ano",
                                             Turma.Columns.Designacao & " Designacao",
                                             Turma.Fk_EscolaColumn.QualifiedName & " Fk_Escola",
                                             Curso.Columns.DecretoLei & " DecretoLei",
                                             Curso.Columns.Nome & " Nome",
                                             Turma.Columns.Pk_Turma & " Pk_Turma",
                                             Matricula.Columns.Pk_Matricula & " Pk_Matricula").From(Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).And(Matricula.Columns.Fk_Nivel).In(listaNiveis).And(Turma.Columns.AnoLectivo).IsEqualTo(tur.AnoLectivo - 1).ExecuteDataSet().Tables(0)
            ' The row set can hold several rows per student, because the DISTINCT covers class and
            ' enrolment columns as well. The student keys are therefore de-duplicated before the
            ' lookups.
            Dim listaPksAlunosDoAnoAnterioraMigrar = dt.Distinct(Of Integer)("Fk_Aluno")

            ' Students with any enrolment in the target class's school year, whatever their level
            ' or class, count as already migrated.
            Dim listaPksAlunosJaMuedaramstParaAnoAtual = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(tur.AnoLectivo).And(Matricula.Columns.Fk_Aluno).In(listaPksAlunosDoAnoAnterioraMigrar).ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Aluno")

            ' The year, school, student and level lookups are built once from the distinct keys,
            ' so the row loop only does dictionary reads.
            Dim hashPksAnosEscola = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))
            Dim hashPksEscola = UtilService.HashEscolaAgrupamento(dt.Distinct(Of Integer)("Fk_Escola"))

            Dim hashPkAluno = UtilService.DaIdentAlunos(listaPksAlunosDoAnoAnterioraMigrar)

            Dim tsNovoLayout = New TurmaServiceNovoLayout

            Dim hashDeNiveis = tsNovoLayout.VerificaAnoTurmaPelasTurmas(dt.Distinct(Of Integer)("Pk_Turma"))

            For Each dr As DataRow In dt.Rows
                ' A student who already has an enrolment in the target year is skipped for every
                ' one of their rows.
                If listaPksAlunosJaMuedaramstParaAnoAtual.Contains(DataRows.Try(dr, "Fk_Aluno", 0)) Then Continue For

                Dim hashTurmaNiveisDr = hashDeNiveis(DataRows.Try(dr, "Pk_Turma", 0))
                Dim dadosAlunos = hashPkAluno(DataRows.Try(dr, "Fk_Aluno", 0))

                Dim decreto As String = DataRows.Try(dr, "DecretoLei")

                ' For CEF or Secundario classes the course name replaces the decree-law in the
                ' label.
                If hashTurmaNiveisDr.Item(NivelEnsino.CEF) OrElse hashTurmaNiveisDr.Item(NivelEnsino.Secundario) Then decreto = DataRows.Try(dr, "Nome")
                ' Builds a label of the form "<short year name> - <class> / <school name> /
                ' <decree or course>".
                Dim designacaoCompleta = hashPksAnosEscola(DataRows.Try(dr, "Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & DataRows.Try(dr, "Designacao") & " / " & hashPksEscola(DataRows.Try(dr, "Fk_Escola", 0)).NomeEscola & " / " & decreto

                listaDtoMigAnoAnterior.Add(New DTODadosAlunoMigracaoForaCiclos(dadosAlunos.Nome, dadosAlunos.NumeroProcesso, DataRows.Try(dr, "Pk_Matricula", 0), DataRows.Try(dr, "Pk_Turma", 0), designacaoCompleta, DataRows.Try(dr, "Fk_Ano", 0), DataRows.Try(dr, "Designacao")))
            Next

        End Using

        listaDtoMigAnoAnterior.Sort(New ComparadorDTODadosAlunoMigracaoForaCiclos)

        Return listaDtoMigAnoAnterior
    End Function


    ''' <summary>
    ''' Promotes each listed previous-year enrolment into class pkNovaTurma. It raises Fk_Nivel and
    ''' Fk_AnoNaTurma by 1 and stamps the current date. The record is saved before its
    ''' LinhaMatricula rows are created, because those calls need the saved Pk_Matricula.
    ''' </summary>
    Public Sub MigrarAlunosAnoLectivoAnterior(pksMatriculaAntiga As List(Of Integer), pkNovaTurma As Integer, manterEE As Boolean, manterEASE As Boolean, user As String, ip As String)
        Dim colecMatriculas = DALENSINOBASICO.DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).In(pksMatriculaAntiga).ExecuteAsCollection(Of MatriculaCollection)()
        Dim turmaService = New TurmaService
        Dim novoLayoutTurmaService = New TurmaServiceNovoLayout
        ' Every enrolment goes to the same class, so its level flags are read once for the whole
        ' batch.
        Dim nivelDaTurmaK = novoLayoutTurmaService.VerificaAnoTurmaPelaTurma(pkNovaTurma)
        Dim alunoService = New AlunoService
        For Each dbMat In colecMatriculas

            ' The old key and guardian are captured first, because the fields of the same record
            ' are overwritten below.
            Dim pkMatriculaAnoAnterior = dbMat.Pk_Matricula
            Dim pkEncarregadoAnoAnterior = dbMat.Fk_EncarregadoEducacao

            Dim mat As New Matricula
            mat = dbMat

            mat.Fk_Nivel += 1
            mat.Fk_AnoNaTurma += 1
            mat.DataMatricula = Now
            mat.Fk_Turma = pkNovaTurma
            mat.Fk_EncarregadoEducacao = 0
            ' Flags the altered record as new, so the save below targets a new enrolment.
            ' pkMatriculaAnoAnterior still holds the old key.
            mat.IsNew = True
            If Not manterEASE Then
                mat.EscalaoAse = ""
            End If

            ' With manterEE, the previous guardian is duplicated as a new record. Otherwise the
            ' enrolment keeps Fk_EncarregadoEducacao 0.
            If manterEE Then
                mat.Fk_EncarregadoEducacao = alunoService.Get_NewPKEncEdcCopyingOtherOne(pkEncarregadoAnoAnterior, user, ip)
            End If

            mat.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' Pre-school and first-cycle classes get lines inserted without reference to the old
            ' enrolment, with the last flag True only for pre-school. Other levels pass the
            ' previous enrolment so its disciplines can be checked.
            If nivelDaTurmaK(NivelEnsino.Pre) Then
                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(pkNovaTurma, mat.Pk_Matricula, 1, True) 'Pré-Escolar
            ElseIf nivelDaTurmaK(NivelEnsino.PriCiclo) Then
                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(pkNovaTurma, mat.Pk_Matricula, 1, False)
            Else

                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatriculaVerificaDisciplinas(pkNovaTurma, mat.Pk_Matricula, pkMatriculaAnoAnterior)
            End If


        Next

    End Sub
#End Region

#Region "MigracaoRepetentes"

    ''' <summary>
    ''' Returns the schools of the grouping under pkEscola that have at least one non-transiting
    ''' line (TransitaAno = 0) in anoLectivo. Each key maps to the school name, and schools with a
    ''' blank name are left out.
    ''' </summary>
    Public Function DaListaEscolasAgrupamentoAlunosNaoTransitam(pkEscola As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim dicEscolas As New Dictionary(Of Integer, String)

        Dim listaDeEscolasAgrupamentoK As EscolasAgrupamentoCollection
        ' The Pk_EscolaAgrupamento values of the grouping are matched against Turma.Fk_Escola in
        ' the query below.
        listaDeEscolasAgrupamentoK = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Fk_Escola, pkEscola).Load()

        Dim listaDeEscolasAgrupamentoRetorno As List(Of Integer) = (From a In listaDeEscolasAgrupamentoK
                                                                    Select a.Pk_EscolaAgrupamento).ToList

        'Segunda parte, preciso buscar as escolas do SubAgrupamento
        Using dt = DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Columns.Fk_Escola & " Fk_Escola").From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(LinhaMatricula.Columns.TransitaAno).IsEqualTo(0).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Escola).In(listaDeEscolasAgrupamentoRetorno).ExecuteDataSet().Tables(0)
            Dim listaFk_Escola = dt.Distinct(Of Integer)("Fk_Escola")

            Dim hashAlunos = UtilService.HashEscolaAgrupamento(listaFk_Escola)

            For Each kv In hashAlunos
                If Trim(kv.Value.NomeEscola) = "" Then Continue For
                dicEscolas(kv.Key) = kv.Value.NomeEscola
            Next

        End Using

        Return dicEscolas
    End Function


    ''' <summary>
    ''' Lists repeaters in school pkEscAgrp for anoLectivo: situação 1, level pkAno, and TransitaAno
    ''' either 0 or NULL. It leaves out students already enrolled at the same level in the following
    ''' year. The result is sorted by ComparadorDTODadosAlunoMigracaoRepetentes.
    ''' </summary>
    Public Function DaListaAlunosNaoTransitam(pkEscAgrp As Integer, anoLectivo As Integer, pkAno As Integer) As List(Of DTODadosAlunoMigracaoRepetentes)


        Dim listaDtoMigra As New List(Of DTODadosAlunoMigracaoRepetentes)

        ' Unlike the equality test in DaListaEscolasAgrupamentoAlunosNaoTransitam, ISNULL also
        ' treats lines with no TransitaAno value as not transiting. Values enter through
        ' parameters, and only column names are concatenated.
        Dim sqlWhere As String =
            Turma.Columns.Fk_Escola & " = @pkEscAgrp " &
            " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo" &
            " AND ISNULL(" & LinhaMatricula.Columns.TransitaAno & ", 0) = 0" &
            " AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " = 1" &
            " AND " & Matricula.Columns.Fk_Nivel & " = @pkAno "


        'Devia ser SELECT DISTINCT m.Fk_Aluno, m.Pk_Matricula
        Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                         DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                                   Matricula.Columns.Fk_Nivel & " Fk_Ano",
                                                   Matricula.Columns.Pk_Matricula & " Pk_Matricula").
                            From(Matricula.Schema).
                            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).BuildSqlStatement() & " WHERE " & sqlWhere,
                         SQL.Parameter(Of Integer)("pkEscAgrp", pkEscAgrp),
                         SQL.Parameter(Of Integer)("anoLectivo", anoLectivo),
                         SQL.Parameter(Of Integer)("pkAno", pkAno))

            ' Fk_Ano here is the enrolment's Fk_Nivel under an alias, so the year-name lookup is
            ' keyed by level.
            Dim listaPksAlunosAmigrar = dt.Distinct(Of Integer)("Fk_Aluno")
            Dim hashPkAluno = UtilService.DaIdentAlunos(listaPksAlunosAmigrar)
            Dim hashPksAnosEscola = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

            ' Unlike the promotion list, a student counts as already migrated only if their
            ' enrolment in anoLectivo + 1 is at the same level pkAno. A student enrolled at
            ' another level still appears.
            Dim listaPksAlunosJaMuedaramstParaAnoAtual = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo + 1).And(Matricula.Columns.Fk_Aluno).In(listaPksAlunosAmigrar).And(Matricula.Columns.Fk_Nivel).IsEqualTo(pkAno).ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Aluno")

            For Each dr As DataRow In dt.Rows
                If listaPksAlunosJaMuedaramstParaAnoAtual.Contains(DataRows.Try(dr, "Fk_Aluno", 0)) Then Continue For

                Dim ADados = hashPkAluno(DataRows.Try(dr, "Fk_Aluno", 0))

                listaDtoMigra.Add(New DTODadosAlunoMigracaoRepetentes(ADados.NumeroProcesso, ADados.Nome, DataRows.Try(dr, "Fk_Ano", 0), hashPksAnosEscola(DataRows.Try(dr, "Fk_Ano", 0)).NomeAbreviadoParaTurma, DataRows.Try(dr, "Pk_Matricula", 0)))
            Next
        End Using

        listaDtoMigra.Sort(New ComparadorDTODadosAlunoMigracaoRepetentes)

        Return listaDtoMigra
    End Function

    ''' <summary>
    ''' Re-enrols repeaters at their current level, since Fk_Nivel is copied unchanged. The
    ''' dictionary maps each old Pk_Matricula to its destination class. Each copy is saved before
    ''' its LinhaMatricula rows are created from the destination class's level.
    ''' </summary>
    Public Sub MigrarAlunosRepetentesAnoLectivoAnterior(pksMatriculasETurmaDestino As Dictionary(Of Integer, Integer), manterEE As Boolean, manterEASE As Boolean, user As String, ip As String)
        Dim colecMatriculas = DALENSINOBASICO.DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).In(pksMatriculasETurmaDestino.Keys).ExecuteAsCollection(Of MatriculaCollection)()
        Dim turmaService = New TurmaService
        Dim novoLayoutTurmaService = New TurmaServiceNovoLayout
        ' Level flags are fetched for all destination classes in one call. They are then indexed
        ' by class key inside the loop.
        Dim nivelDaTurmaK = novoLayoutTurmaService.VerificaAnoTurmaPelasTurmas(pksMatriculasETurmaDestino.Values.ToList)
        Dim alunoService = New AlunoService
        Dim uTils = New GLOBAL_.UtilService
        For Each dbMat In colecMatriculas
            Dim pkMatriculaAnoAnterior = dbMat.Pk_Matricula
            Dim mat As New Matricula

            Dim pkTurma = pksMatriculasETurmaDestino(dbMat.Pk_Matricula)
            ' Copies the table fields into a fresh Matricula, then overrides Aec, the date, the
            ' class and the guardian. The old enrolment object is left unchanged.
            uTils.CopySubSonicTablesData(dbMat, mat)
            mat.Aec = False
            mat.DataMatricula = Now
            mat.Fk_Turma = pkTurma
            mat.AlunoComNEE = dbMat.AlunoComNEE
            If Not manterEASE Then
                mat.EscalaoAse = ""
            End If
            If manterEE Then
                mat.Fk_EncarregadoEducacao = alunoService.Get_NewPKEncEdcCopyingOtherOne(dbMat.Fk_EncarregadoEducacao, user, ip)
            Else
                mat.Fk_EncarregadoEducacao = 0
            End If
            mat.Save(UtilService.BuildBySubSonic(user, ip, 50))
            ' Uses the same insertion rules as MigrarAlunosAnoLectivoAnterior, applied to this
            ' enrolment's own destination class.
            If nivelDaTurmaK(pkTurma)(NivelEnsino.Pre) Then
                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(pkTurma, mat.Pk_Matricula, 1, True)
            ElseIf nivelDaTurmaK(pkTurma)(NivelEnsino.PriCiclo) Then
                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(pkTurma, mat.Pk_Matricula, 1, False)
            Else
                turmaService.MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatriculaVerificaDisciplinas(pkTurma, mat.Pk_Matricula, pkMatriculaAnoAnterior)
            End If
        Next

    End Sub
#End Region

    ''' <summary>
    ''' This and the two wrappers below forward to DaPKMatriculaPelosProcessos, each with a fixed
    ''' level value: 13 here, 10 and 8 below.
    ''' </summary>
    Public Function DaPKMatricula9AnoPelosProcessos(processos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Return DaPKMatriculaPelosProcessos(13, processos)
    End Function

    Public Function DaPKMatricula6AnoPelosProcessos(processos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Return DaPKMatriculaPelosProcessos(10, processos)
    End Function

    Public Function DaPKMatricula4AnoPelosProcessos(processos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Return DaPKMatriculaPelosProcessos(8, processos)
    End Function

End Class

End Namespace
