' Lists the classes of a school year that can be moved to the next year, and moves one class with
' its transitioning students into the next year. ListarTurmasNaoMigradas and ListarTurmasBase read
' Turma rows and turn them into origin and base DTOs, adding year names, school names, disciplines
' and course. MigrarTurma either targets a class the caller picks or finds or creates one through
' CriarTurma. It then sets the disciplines, enrols each student through
' MatricularAlunosTransitadosNaTurma, and flags the origin class as migrated. The shared field st
' supplies transition counts, student lists and discipline lists to several methods.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports TalroZo.DALDTOs
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario.MigracaoTurmaSecundario
Public Class Service
	Implements I

    ''' <summary>
    ''' Holds only 14, so the In filter in ListarTurmasNaoMigradas keeps only rows whose Fk_Ano is
    ''' 14.
    ''' </summary>
    Private ReadOnly PKAnos() As Integer = {14}

    ''' <summary>
    ''' Created once per Service and shared by the listing, enrolment and 10º-list methods.
    ''' </summary>
    Private st As New TurmaService

    ''' <summary>
    ''' Only classes of the given year with MigrouTurmaParaNovoAno = 0 are read, so a class flagged
    ''' by MarcarTurmaComoMigradaParaNovoAnoLectivo drops out of later calls. A class whose
    ''' transition count is 0 is not returned.
    ''' </summary>
    Private Function ListarTurmasNaoMigradas(anoLectivo As Integer) As System.Collections.Generic.List(Of DTO.TurmaOrigem) Implements I.ListarTurmasNaoMigradas
        Dim ltrmOrigem As New List(Of DTO.TurmaOrigem)
        Dim cService As New TalroZo.EnsinoBasico.CurriculosService
        Dim curService As New EnsinoBasico.GestaoTurmas10anoService
        Dim tService As New EnsinoBasico.TurmaService

        ' Rows are sorted by Fk_Ano and then Designacao, and the returned list keeps that order
        ' because the loop adds items in row order.
        Dim clTurmas = DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            And(Turma.Columns.MigrouTurmaParaNovoAno).IsEqualTo(0).
            And(Turma.Columns.Fk_Ano).In(PKAnos).
            OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).
            ExecuteAsCollection(Of TurmaCollection)()
        ' The split on Fk_Ano decides which counting method a class goes to: above 13 goes to st,
        ' exactly 13 goes to tService. Distinct by Pk_Turma stops a class from being passed twice.
        Dim lTurmas10Ano = clTurmas.Where(Function(x) x.Fk_Ano > 13).Distinct(Function(x) x.Pk_Turma).ToList
        Dim lTurmas11ano = clTurmas.Where(Function(x) x.Fk_Ano = 13).Distinct(Function(x) x.Pk_Turma).ToList

        'já tem ms métodos q usam esta logica então vamos tentar reutilizar^
        Dim hTransitantes = st.DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(lTurmas10Ano)
        Dim hTransitantes11ano = tService.ListarContagemAlunosTransitados(lTurmas11ano)

        ' The year and school lookups are built once for all rows, not queried once per class in
        ' the loop.
        Dim hAnos = UtilService.HashNomeAnoEscolar(clTurmas.Select(Function(x) x.Fk_Ano))
        Dim hEscolas = UtilService.HashEscolaAgrupamento(clTurmas.Select(Function(x) x.Fk_Escola))

        Dim dcDisciplinas = tService.ListarDisciplinasDaTurma(lTurmas11ano)

        For Each rTurma In clTurmas
            ' The count is read from the dictionary that matches the list the class was put in, so
            ' a class with Fk_Ano 13 uses hTransitantes11ano and every other class uses
            ' hTransitantes.
            Dim num = If(rTurma.Fk_Ano = 13, hTransitantes11ano(rTurma.Pk_Turma), hTransitantes(rTurma.Pk_Turma))
            'Se não tiver num logo ignorar, para já não deve haver casos destes
            If num = 0 Then
                Continue For
            End If
            ' Try falls back to a new empty instance, so a year or school missing from the lookup
            ' still gives a TurmaOrigem.
            Dim rAno = hAnos.Try(rTurma.Fk_Ano, New DALIDENT.NomeAnoEscolar())
            Dim rEscola = hEscolas.Try(rTurma.Fk_Escola, New DALIDENT.EscolasAgrupamento())

            '//Sempre q for 10ano vamos buscar as disciplinas bases mesmo com o 9ano a tentar
            '//este metodo so devolve aquelas que realmente estao no 9ano, neste caso queremos mesmo assim
            Dim lDisciplinas = If(rTurma.Fk_Ano = 13, New List(Of DTODisciplinasTurmaSecundario), st.DaListaDisciplinasTurmaSecundario(rTurma.Pk_Turma, rTurma.Fk_Ano))
            ' These placeholders stay in place when Fk_Ano is 13 or less, so such classes carry
            ' PK_Curso 0 and an empty course name. For Fk_Ano 14 the name becomes the short code,
            ' then " - ", then the course name.
            Dim curso = New DTOCursoTurma(0, "", "", 0, 0, 0, 0, 0)
            Dim idcurso As Integer = 0
            Dim nomecurso As String = ""
            If rTurma.Fk_Ano > 13 Then
                curso = cService.DaCursoDaTurma(rTurma.Pk_Turma)
                idcurso = curso.CodigoInterno
                nomecurso = curService.GetCodigoCurto(idcurso) + " - " + curso.Nome
            End If

            ltrmOrigem.Add(New DTO.TurmaOrigem(rTurma.Pk_Turma, rTurma.Fk_Ano, rTurma.Fk_Escola, rAno.NomeAbreviadoParaTurma,
                rTurma.Designacao, num, lDisciplinas, rTurma.AnoLectivo, rEscola.NomeEscola, curso.PK_Curso, nomecurso))
        Next
        Return ltrmOrigem
    End Function

    ''' <summary>
    ''' Unlike ListarTurmasNaoMigradas, this reads every class of the year with no migration or year
    ''' filter. It loads disciplines and the course for each class one at a time.
    ''' </summary>
    Private Function ListarTurmasBase(anoLectivo As Integer) As List(Of DTO.TurmaBase) Implements I.ListarTurmasBase
        Dim ltrmDestino As New List(Of DTO.TurmaBase)
        Dim cService As New TalroZo.EnsinoBasico.CurriculosService
        Dim rows = DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).
            ExecuteAsCollection(Of TurmaCollection)()
        Dim pk = From r In rows Select r.Pk_Turma
        Dim hAnos = UtilService.HashNomeAnoEscolar(From r In rows Select r.Fk_Ano)
        Dim hEscolas = UtilService.HashEscolaAgrupamento(From r In rows Select r.Fk_Escola)

        For Each rTurma In rows
            Dim rAno = hAnos.Try(rTurma.Fk_Ano, New DALIDENT.NomeAnoEscolar())
            Dim rEscola = hEscolas.Try(rTurma.Fk_Escola, New DALIDENT.EscolasAgrupamento())
            Dim lDisciplinas = st.DaListaDisciplinasTurmaSecundario(rTurma.Pk_Turma, rTurma.Fk_Ano)
            Dim curso = cService.DaCursoDaTurma(rTurma.Pk_Turma)

            ' The TurmaBase is created with only the year and its short name, and AtribuirTurma
            ' then attaches the class, school, disciplines and course.
            Dim turmaBase = New DTO.TurmaBase(rTurma.Fk_Ano, rAno.NomeAbreviadoParaTurma)
            turmaBase.AtribuirTurma(rTurma.Pk_Turma, rTurma.Designacao, rEscola.Pk_EscolaAgrupamento, rEscola.NomeEscola, lDisciplinas, curso.PK_Curso)
            ltrmDestino.Add(turmaBase)
        Next
        Return ltrmDestino
    End Function

    ''' <summary>
    ''' The destination class already exists here, so its disciplines come from the caller and no
    ''' class is created. Students are enrolled before the origin class is flagged as migrated.
    ''' </summary>
    Private Sub MigrarTurma(pkTurmaOrigem As Integer, pkEscolaAgrupamentoDestino As Integer, pkTurmaBaseDestino As Integer, manterEncEdc As Boolean, manterEscalaoASE As Boolean, ldisciplinas As List(Of DTODisciplinasTurmaSecundario), idcurso As Integer, user As String, ip As String) Implements I.MigrarTurma
        'como a turma base já existe temos que passar as disciplinas da turma por parametro
        MatricularAlunosTransitadosNaTurma(pkTurmaOrigem, pkTurmaBaseDestino, manterEncEdc, manterEscalaoASE, ldisciplinas, idcurso, user, ip)
        MarcarTurmaComoMigradaParaNovoAnoLectivo(pkTurmaOrigem)
    End Sub

    ''' <summary>
    ''' The destination is the class at the origin's Fk_Ano + 1 and AnoLectivo + 1 named by turma.
    ''' CriarTurma reuses it if it exists and creates it if not.
    ''' </summary>
    Private Sub MigrarTurma(pkTurmaOrigem As Integer, pkCursoBase As Integer, turma As String, manterEncEdc As Boolean, manterEscalaoASE As Boolean, ldisciplinas As List(Of DTODisciplinasTurmaSecundario), idcurso As Integer, user As String, ip As String) Implements I.MigrarTurma

        Dim tService As New EnsinoBasico.TurmaService

        Dim turmaDestino = CriarTurma(pkTurmaOrigem, turma)

        ' Only destination years 14 and 16 save the discipline list. Every other destination year
        ' copies the origin's curricular matrix instead.
        If turmaDestino.Fk_Ano.IsIn(14, 16) Then

            'se for o 12 ano vamos buscas as disciplinas dos anos anteriores
            If turmaDestino.Fk_Ano = 16 Then
                ' Reassigning ldisciplinas also changes what MatricularAlunosTransitadosNaTurma
                ' receives below, so for year 16 students are enrolled against this list rather
                ' than the caller's.
                ldisciplinas = DaListaDisciplinasTurmaPorAnoCurso(pkCursoBase, turmaDestino.Fk_Ano, turmaDestino.Fk_Escola)
            End If

            Dim ldisciplinasNormal = New List(Of DTODisciplinasTurma)

            For Each d In ldisciplinas

                ' The fields DTODisciplinasTurma has beyond the secondary DTO are filled with "",
                ' 0, False, 0 and 0.
                Dim dis = New DTODisciplinasTurma(d.PK_Disciplina, d.FK_OfertaCurricular, d.FK_MatrizCurricular, d.FK_DistribuicaoCurricular, d.FK_GrupoOpcaoDisciplinar, d.Disciplina,
                                                         d.Abreviatura, d.Ordem, d.Professor, d.Turno, d.TurnoInicial, d.CargaHorariaSemanal, d.Aulas_Apoio, "", 0, False, 0, 0)

                ldisciplinasNormal.Add(dis)
            Next

            tService.GravaDisciplinasTurma(turmaDestino.Pk_Turma, ldisciplinasNormal, "Gestão Turmas Secundario", turmaDestino.Fk_Escola, False, "")
        Else
            tService.CopiarMatrizCurricularDumaTurma(pkTurmaOrigem, turmaDestino.Pk_Turma)
        End If

        MatricularAlunosTransitadosNaTurma(pkTurmaOrigem, turmaDestino.Pk_Turma, manterEncEdc, manterEscalaoASE, ldisciplinas, idcurso, user, ip)
        MarcarTurmaComoMigradaParaNovoAnoLectivo(pkTurmaOrigem)

    End Sub

    ''' <summary>
    ''' Returns the id of the class with the same school, year and designation in AnoLectivo + 1 if
    ''' one exists. Otherwise it clones the base class into that year and prepares it, keeping
    ''' Fk_Ano and Designacao.
    ''' </summary>
    Private Function CriarTurma(pkTurmaBase As Integer) As Integer
        Dim tService As New EnsinoBasico.TurmaService
        Dim ipPrograma As String = "DC48C229-BFD9-4438-9006-611941096A98"
        Dim trmBase As New Turma(pkTurmaBase)
        Dim idTurma = tService.ListarIDTurma(trmBase.Fk_Escola, trmBase.Fk_Ano, trmBase.Designacao, trmBase.AnoLectivo + 1)
        If idTurma > 0 Then Return idTurma

        Dim util = New GLOBAL_.UtilService
        Dim trmNova As New Turma
        ' Every column is copied first, and the per-year values are then cleared: staff roles, the
        ' attendance slot, observations and the migration flag. Clearing the flag lets the new
        ' class be migrated in a later year.
        util.CopySubSonicTablesData(trmBase, trmNova)
        trmNova.AnoLectivo = trmBase.AnoLectivo + 1
        trmNova.Fk_Gestor = 0
        trmNova.Fk_ProfessorDirectorTurma = 0
        trmNova.Fk_TempoLectivoTurmaDTTempoAtende = 0
        trmNova.DTDiaSemanaAtende = 0
        trmNova.DTDiaSemanaAtende = 0
        trmNova.HoraInicioDTAtende = ""
        trmNova.HoraTermoDTAtende = ""
        trmNova.Observacao1Periodo = ""
        trmNova.Observacao2Periodo = ""
        trmNova.Observacao3Periodo = ""
        trmNova.MigrouTurmaParaNovoAno = False
        trmNova.Fk_ProfessorSubDirectorTurma = 0
        trmNova.Fk_ProfessorSecretario = 0
        ' The calls that follow use trmNova.Pk_Turma, so they run after Save.
        trmNova.Save(ipPrograma)

        Dim dateTemp As New DadosExtraTurmaService
        dateTemp.Clone(pkTurmaBase, trmNova.Pk_Turma, "A5146137-0D08-43CF-AD9B-31DEE567D621", "")
        Dim serTemp As New EnsinoBasico.TurmaServiceNovoLayout
        serTemp.CriaTemposLectivosNovaTurma(trmNova.Pk_Turma, ipPrograma)
        serTemp.CriaConfigTurmaAvaliacaoDefault(trmNova.Pk_Turma, trmNova.AnoLectivo, ipPrograma, "")
        ' Runs after Clone, so these four settings are written for the new class after the
        ' origin's extra data has been copied.
        CorrigeConfiguracoesTurmaMigrada(trmNova.Pk_Turma, ipPrograma)

        Return trmNova.Pk_Turma
    End Function

    ''' <summary>
    ''' Example: an origin with Fk_Ano 14 and designation turmaDestino leads to a search for Fk_Ano
    ''' 15 in AnoLectivo + 1. If a match is found it is loaded and returned, otherwise a clone with
    ''' those values is saved.
    ''' </summary>
    Private Function CriarTurma(pkTurmaOrigem As Integer, turmaDestino As String) As Turma
        Dim tService As New EnsinoBasico.TurmaService
        Dim ipPrograma As String = "B7F64723-4AEA-41EB-BAD1-9F2A685CDE40"
        Dim trmOrigem As New Turma(pkTurmaOrigem)
        Dim idTurma = tService.ListarIDTurma(trmOrigem.Fk_Escola, trmOrigem.Fk_Ano + 1, turmaDestino, trmOrigem.AnoLectivo + 1)
        Dim trmNova As New Turma(idTurma)
        If idTurma > 0 Then Return trmNova

        Dim util = New GLOBAL_.UtilService
        ' Same copy-then-reset steps as the other overload, but Designacao and Fk_Ano are also
        ' replaced.
        util.CopySubSonicTablesData(trmOrigem, trmNova)
        trmNova.Designacao = turmaDestino
        trmNova.Fk_Ano = trmOrigem.Fk_Ano + 1
        trmNova.AnoLectivo = trmOrigem.AnoLectivo + 1
        trmNova.Fk_Gestor = 0
        trmNova.Fk_ProfessorDirectorTurma = 0
        trmNova.Fk_TempoLectivoTurmaDTTempoAtende = 0
        trmNova.DTDiaSemanaAtende = 0
        trmNova.HoraInicioDTAtende = ""
        trmNova.HoraTermoDTAtende = ""
        trmNova.Observacao1Periodo = ""
        trmNova.Observacao2Periodo = ""
        trmNova.Observacao3Periodo = ""
        trmNova.MigrouTurmaParaNovoAno = False
        trmNova.Fk_ProfessorSubDirectorTurma = 0
        trmNova.Fk_ProfessorSecretario = 0
        trmNova.Save(ipPrograma)

        Dim dateTemp As New DadosExtraTurmaService
        dateTemp.Clone(pkTurmaOrigem, trmNova.Pk_Turma, "F4568D16-1DE5-4AA0-AB06-1DFE1619ADB1", "")
        Dim serTemp As New EnsinoBasico.TurmaServiceNovoLayout
        serTemp.CriaTemposLectivosNovaTurma(trmNova.Pk_Turma, ipPrograma)
        serTemp.CriaConfigTurmaAvaliacaoDefault(trmNova.Pk_Turma, trmNova.AnoLectivo, ipPrograma, "")

        CorrigeConfiguracoesTurmaMigrada(trmNova.Pk_Turma, ipPrograma)

        Return trmNova
    End Function

    ''' <summary>
    ''' Stores a new instance of each of the four configuration types for the class, under the given
    ''' user string.
    ''' </summary>
    Private Sub CorrigeConfiguracoesTurmaMigrada(pkTurma As Integer, user As String)
        Dim dateTemp As New DadosExtraTurmaService
        dateTemp.Set(pkTurma, New ConfigTurmaPrevistas, user, "")
        dateTemp.Set(pkTurma, New ConfigTurmaSMS, user, "")
        dateTemp.Set(pkTurma, New ConfigTurmaAluno, user, "")
        dateTemp.Set(pkTurma, New ConfigTurmaPlano, user, "")
    End Sub

    ''' <summary>
    ''' Reloads the row so only the flag changes. Setting it to True is what removes the class from
    ''' ListarTurmasNaoMigradas.
    ''' </summary>
    Private Sub MarcarTurmaComoMigradaParaNovoAnoLectivo(pkTurma As Integer)
        Dim trmOrigem As New Turma(pkTurma)
        trmOrigem.MigrouTurmaParaNovoAno = True
        trmOrigem.Save("E1C1AB99-4037-46D8-BA8B-C67CC35E60E1")
    End Sub

    ''' <summary>
    ''' For each transitioning student, keeps the ldisciplinas entries that the student's plan marks
    ''' with a non-zero situation for the destination year. It optionally carries over grades, saves
    ''' the enrolment in the destination class and, when artistic teaching is on, copies artistic
    ''' fields.
    ''' </summary>
    Private Sub MatricularAlunosTransitadosNaTurma(pkTurmaOrigem As Integer, pkTurmaDestino As Integer,
                                                   mantemEncEdc As Boolean, mantemEscalaoASE As Boolean,
                                                   ldisciplinas As List(Of DTODisciplinasTurmaSecundario), idcurso As Integer,
                                                   user As String, ip As String)

        Dim aService As New EnsinoBasico.AlunoService
        Dim gService As New EnsinoBasico.MatriculaService
        Dim nService As New MatriculaServiceNew
        Dim rService As New Consulta.RenovaMatriculaService
        Dim uService As New GLOBAL_.UtilService
        Dim encService As New EncerramentoService

        Dim trmOrigem As New Turma(pkTurmaOrigem)
        Dim trmDestino As New Turma(pkTurmaDestino)
        ' In each tuple, Item1 is used as the origin enrolment key (for grades and artistic data)
        ' and Item2 as the student key.
        Dim cAlunos = st.DaMatriculasTransitantesPelaHabilitacaoDaTurma(pkTurmaOrigem)
        Dim pksMatriculas = cAlunos.Select(Function(x) x.Item2).ToList
        ' The origin class is closed before any destination enrolment is saved.
        encService.EncerraTurma(pkTurmaOrigem, "Gestão Turmas Secundario", "")

        'esta solução baseia-se nos dados serem bem inseridos, mas ha aqui algumas contradições
        'maior parte delas assumidas de propósito, alguns clientes cometeram erros de inserção de horários e assim parecem ser de disciplinas q nao estao na habilitação mas é erro deles e entao tem direito a ser enviados para o novo plane de matricola
        Dim hPlanosDasMatriculas = MilaLia.Core.Extensions.Data.DataTables.ToDictionary(Of Integer, Integer)(DALIDENT.DB.
            Select("DISTINCT " & DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).
                From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(pksMatriculas).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet().Tables(0))

        Dim disciplinaMatricola As New List(Of DTODisciplinasParaMatricular)
        ' When artistic teaching is off, hGraus is empty and no grade query runs. When it is on,
        ' grades are loaded per origin enrolment and the destination course's code decides
        ' cursoArtisticoMigrarComGrau.
        Dim artistico = SubSistema.TemArtistico()

        'ver se está a sair uma turma artistica com grau
        Dim cursoArtisticoMigrarComGrau = artistico AndAlso MigracaoTurma.Service.CursoArtisticoComGrau(EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(pkTurmaDestino))

        'busca tabela com as disciplinas com Graus da turma anterior e traduz para o curso novo
        Dim hGraus = If(artistico = False, New Dictionary(Of Integer, Dictionary(Of Integer, Integer))(),
                        DaGrausMatriculas(cAlunos.Select(Function(x) x.Item1).ToList))

        ' Each student goes through the same steps: read the plan for the destination, filter and
        ' grade the disciplines, save the enrolment, then copy artistic data.
        For Each g In cAlunos
            Dim fkMatOrigem = g.Item1
            Dim fkAluno = g.Item2
            ' One list is reused for every student and handed to GuardaMatricula, so it must be
            ' cleared before each student's disciplines are added.
            disciplinaMatricola.Clear()
            ' Falls back to an empty map. DaGrausMatriculas keeps only grades above 0, so when the
            ' course does not migrate by grade the flag below is True exactly when this map has
            ' any entry.
            Dim dicDeGrau = hGraus.Try(fkMatOrigem, New Dictionary(Of Integer, Integer))
            'true se a turma for exclusivamente anual pq assim sabemos se desde o inicio é anual assim não tiramos grau a nada no final, ou seja mal seja efetuado o move podemos imformar as disciplinas que sairam e entraram
            Dim grausExistemNasDisciplinasDaTurmaOrigem As Boolean = If(cursoArtisticoMigrarComGrau = False, dicDeGrau.Values.Any(Function(x) x > 0), True)

            'se cursoArtisticomigrarComGrau é True quer dizer q o tem Grau, logo nao é só anuais, pq nós só migramos por grau, logo ao gravar matricula, vamos calcular grau quando chamar CopiaDadosEnsiboArtistico
            Dim dados = nService.DaInformacaoMatricula(fkAluno, pkTurmaDestino, trmDestino.Designacao, trmDestino.Fk_Ano, trmDestino.AnoLectivo, hPlanosDasMatriculas.Try(fkAluno, idcurso), False, False)
            ' A student with no plan data gets no enrolment and the loop moves on.
            If dados Is Nothing Then Continue For
            ' A plan line matches a discipline only when discipline, option group and discipline
            ' type all agree.
            For Each d In ldisciplinas
                Dim mat = dados.FirstOrDefault(Function(X) X.Fk_Disciplina = d.PK_Disciplina AndAlso X.Fk_GrupoOpcaoDisciplinar = d.FK_GrupoOpcaoDisciplinar AndAlso X.Fk_TipoDisciplina = d.Fk_TipoDisciplina)
                ' A target Fk_Ano of 14 checks ID_Sit10Ano, 16 checks ID_Sit12Ano, and every other
                ' target year checks ID_Sit11Ano. A situation of 0 drops the discipline.
                If mat Is Nothing OrElse If(trmDestino.Fk_Ano = 14, mat.ID_Sit10Ano, If(trmDestino.Fk_Ano = 16, mat.ID_Sit12Ano, mat.ID_Sit11Ano)) = 0 Then Continue For

                ' The DTO carries the situation and class of all three years plus the course,
                ' copied from the plan line.
                Dim dm = New DTODisciplinasParaMatricular(mat.Fk_Disciplina, mat.Fk_GrupoOpcaoDisciplinar, mat.Fk_TipoDisciplina, mat.ID_Sit10Ano,
                                                          mat.ID_Turma10Ano, mat.ID_Sit11Ano, mat.ID_Turma11Ano, mat.ID_Sit12Ano, mat.ID_Turma12Ano, mat.Fk_Curso)

                'se a turma for exclusivamente anual, enviamos valores, se não sinalizamos o ensino artistico para tirar o grau e assumir o grau da matricula migrada, para dar seguimento ao calculo que é feitona copia de dados
                'só passamos grau se as disciplinas tiverem grau, esta condição é feita, caso só exista uma disciplina com grau as restantes não têm
                If grausExistemNasDisciplinasDaTurmaOrigem Then
                    ' A discipline with no grade for this enrolment gets 0. Only the call for the
                    ' destination year receives True, so for destination Fk_Ano 15 only Grau11Ano
                    ' is computed with that flag set.
                    Dim grauDisciplina = dicDeGrau.Try(mat.Fk_Disciplina, 0)
                    dm.Grau10Ano = MigracaoTurma.Service.DaGrauMigrado(grauDisciplina, trmDestino.Fk_Ano = 14, 14)
                    dm.Grau11Ano = MigracaoTurma.Service.DaGrauMigrado(grauDisciplina, trmDestino.Fk_Ano = 15, 15)
                    dm.Grau12Ano = MigracaoTurma.Service.DaGrauMigrado(grauDisciplina, trmDestino.Fk_Ano = 16, 16)
                End If

                disciplinaMatricola.Add(dm)
            Next
            ' A student left with no disciplines is not enrolled at all.
            If disciplinaMatricola.Count = 0 Then Continue For

            Dim reg = New DALIDENT.IdentAluno(fkAluno)


            ' A student record that cannot be loaded, or that has key 0, is skipped.
            If reg Is Nothing OrElse reg.Pk_IdentAluno = 0 Then Continue For
            ' Only id, year, school, designation and school year are filled; the other constructor
            ' arguments are blanks or zeros.
            Dim trmNova = New DTOTurmas(trmDestino.Pk_Turma, trmDestino.Fk_Ano, trmDestino.Fk_Escola, trmDestino.Designacao, "", "", "", False, 0, "", 0, 0, 0, "", "", trmDestino.AnoLectivo)

            '//grava a matricula do aluno corrente para a turma actual, apaga se existir ou cria
            nService.GuardaMatricula(disciplinaMatricola, trmNova, reg, trmDestino.AnoLectivo, user, ip, False, mantemEncEdc)
            ' Runs after GuardaMatricula because CopiaDadosEnsinoArtistico looks up the enrolment
            ' that call has just saved.
            If artistico Then
                CopiaDadosEnsinoArtistico(fkMatOrigem, fkAluno, trmOrigem.Fk_Ano, trmDestino, user, ip)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the student's enrolment in the destination class whose Fk_SituacaoDaMatricula is not
    ''' 7, and fills only its empty fields from the origin enrolment. If there is no such enrolment,
    ''' nothing happens.
    ''' </summary>
    Private Sub CopiaDadosEnsinoArtistico(fkMatriculaOrigem As Integer, fkAluno As Integer, fkAnoTurmaOrigem As Integer, turmaDestino As Turma, user As String, ip As String)
        Dim mOrigem As New Matricula(fkMatriculaOrigem)

        Dim mDestino = DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(fkAluno).
                          And(Matricula.Columns.Fk_Turma).IsEqualTo(turmaDestino.Pk_Turma).
                          And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteAsCollection(Of MatriculaCollection)().FirstOrDefault
        If mDestino Is Nothing Then Exit Sub

        ' The regular year is worked out from the origin's regular year and the origin and
        ' destination class years, not copied as is.
        If mDestino.Fk_AnoRegular <= 0 Then mDestino.Fk_AnoRegular = MigracaoTurma.Service.DaAnoRegularMigrado(mOrigem.Fk_AnoRegular, fkAnoTurmaOrigem, turmaDestino.Fk_Ano, True)
        If mDestino.Fk_TipoEnsino <= 0 Then mDestino.Fk_TipoEnsino = mOrigem.Fk_TipoEnsino
        If mDestino.Fk_EscolaRegular <= 0 Then mDestino.Fk_EscolaRegular = mOrigem.Fk_EscolaRegular
        If mDestino.Fk_Instrumento <= 0 Then mDestino.Fk_Instrumento = mOrigem.Fk_Instrumento
        If String.IsNullOrEmpty(mDestino.TurmaRegular) Then mDestino.TurmaRegular = mOrigem.TurmaRegular
        ' These flags only go from False to the origin's value; a True in the destination is never
        ' turned off.
        If mDestino.AlunoComEnsinoArticulado = False Then mDestino.AlunoComEnsinoArticulado = mOrigem.AlunoComEnsinoArticulado
        If mDestino.EnsinoArtisticoSupletivo = False Then mDestino.EnsinoArtisticoSupletivo = mOrigem.EnsinoArtisticoSupletivo
        If mDestino.EnsinoArtisticoIntegrado = False Then mDestino.EnsinoArtisticoIntegrado = mOrigem.EnsinoArtisticoIntegrado
        ' Saves only when at least one field was filled.
        If mDestino.IsDirty Then mDestino.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' Returns origin enrolment → discipline → highest Grau above 0, skipping lines with
    ''' Fk_SituacaoMatricula 5. Example: enrolment 10 with grades 2 and 4 for discipline 3 gives
    ''' {10: {3: 4}}. An empty input returns an empty map without querying.
    ''' </summary>
    Private Function DaGrausMatriculas(pksMatricula As List(Of Integer)) As Dictionary(Of Integer, Dictionary(Of Integer, Integer))

        If pksMatricula.Any = False Then Return New Dictionary(Of Integer, Dictionary(Of Integer, Integer))

        Dim dt = DB.Select(
                SubSonic.Aggregate.GroupBy(LinhaMatricula.Columns.Fk_Matricula, "Fk_Matricula"),
                SubSonic.Aggregate.GroupBy(MatrizCurricular.Columns.Fk_Disciplina, "Fk_Disciplina"),
                SubSonic.Aggregate.Max(LinhaMatricula.Columns.Grau, "Grau")).
            From(LinhaMatricula.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(LinhaMatricula.Columns.Fk_Matricula).In(pksMatricula).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                And(LinhaMatricula.Columns.Grau).IsGreaterThan(0).ExecuteDataSet.Tables(0)

        ' The SQL groups by enrolment and discipline, so each inner ToDictionary gets one row per
        ' discipline and no duplicate keys.
        Return dt.AsEnumerable.GroupBy(Function(r) CInt(r("Fk_Matricula"))).
            ToDictionary(Function(gm) gm.Key,
                         Function(gm) gm.ToDictionary(Function(r) CInt(r("Fk_Disciplina")), Function(r) CInt(r("Grau"))))
    End Function

    ''' <summary>
    ''' Passes straight to a new TurmaService for the course, year and school given.
    ''' </summary>
    Public Function DaListaDisciplinasTurmaPorAnoCurso(idcurso As Integer, idano As Integer, idescola As Integer) As List(Of DTODisciplinasTurmaSecundario) Implements I.DaListaDisciplinasTurmaPorAnoCurso
        Dim sec As New TurmaService
        Return sec.DaListaDisciplinasNovaTurmaSecundario(idcurso, idano, idescola)
    End Function

    ''' <summary>
    ''' Lists every Fk_Ano 14 class of the year with its disciplines and a course taken from its
    ''' curricular matrices. The school name is left blank and the label is always "10º".
    ''' </summary>
    Public Function DaListaTurmas10ano(anolectivo As Integer) As List(Of DTO.TurmaBase) Implements I.DaListaTurmas10ano

        Dim lista As New List(Of DTO.TurmaBase)
        ' DISTINCT covers all four columns, so a class whose matrices point to two courses comes
        ' back as two rows and two list entries.
        Dim dt = DB.Select("DISTINCT " & Turma.Columns.Pk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Escola, MatrizCurricular.Columns.Fk_Curso).From(Turma.Schema).
            InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(Turma.Columns.Fk_Ano).IsEqualTo(14).
            And(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
            ExecuteDataSet.Tables(0)
        ' Null cells are cleared first, and each read below also falls back to 0 or "" when the
        ' column is missing.
        DataTables.UnNullify(dt)

        For Each r As DataRow In dt.Rows
            Dim idTurma = DataRows.Try(r, "Pk_Turma", 0)
            Dim lDisciplinas = st.DaListaDisciplinasTurmaSecundario(idTurma, 14)
            Dim tur As New DTO.TurmaBase(14, "10º")

            tur.AtribuirTurma(idTurma, DataRows.Try(Of String)(r, "Designacao", ""),
                                      DataRows.Try(r, "Fk_Escola", 0),
                                      "",
                                      lDisciplinas, DataRows.Try(r, "Fk_Curso", 0))

            lista.Add(tur)
        Next
        Return lista
    End Function

End Class
End Namespace
