Imports TalroZo.DTOs.Helper
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Data

Imports TalroZo.utilstypes.nivel_ensino
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.EnsinoBasico.DropOutDTOs

Namespace EnsinoBasico
    Partial Public Class TurmaService


        ''' <summary>
        ''' Grava disciplinas numa turma
        ''' </summary>
        ''' <param name="pkTurma">Pk da turma</param>
        ''' <param name="lDisciplinas">lista das Disciplinas Turma</param>
        ''' <param name="user">utilizador que faz a alteração</param>
        ''' <param name="pkEscola">pk da escola</param>
        ''' <param name="adicionarSemCarga">Permitir adicionar disciplinas sem carga horária</param>
        ''' <param name="ip"></param>
        ''' <returns>Lista PK Oferta Curricular para a tabela ParceirosEstagioOfertaEducativa</returns>
        ''' <remarks></remarks>
        Public Function GravaDisciplinasTurma(ByVal pkTurma As Integer, ByVal lDisciplinas As List(Of DTODisciplinasTurma),
                                            ByVal user As String, ByVal pkEscola As Integer, ByVal adicionarSemCarga As Boolean,
                                            ip As String) As List(Of Integer)

            Dim objLog As LogService = New LogService(user, ip)
            Dim lPkOfertaCurricular As List(Of Integer) = New List(Of Integer)
            'Organizar regras
            Dim turmaSrvNovoLayout As TurmaServiceNovoLayout = New TurmaServiceNovoLayout
            Dim utilSrv As UtilService = New UtilService
            ' The check below indexes this dictionary by NivelEnsino.CEF and
            ' NivelEnsino.Vocacional, so both keys must be present or the indexer throws.
            Dim dicAnos = turmaSrvNovoLayout.VerificaAnoTurmaPelaTurma(pkTurma)

            Dim _turma As Turma = New Turma(pkTurma)

            For Each disciplina In lDisciplinas
                Dim _ofertaCurr As OfertaCurricular = New OfertaCurricular(disciplina.FK_OfertaCurricular)
                objLog.SetLog("AB799AFD-82BD-4C1F-8596-2A58082339E3", _ofertaCurr)

                _ofertaCurr.Fk_Turma = pkTurma
                _ofertaCurr.Fk_MatrizCurricular = disciplina.FK_MatrizCurricular
                _ofertaCurr.MaximoFaltas = disciplina.NumMaximoFaltas

                'Se não for para adicionar sem carga, então não adiciona
                If (Not adicionarSemCarga AndAlso disciplina.CargaHorariaSemanal <= 0) Then
                    Continue For
                End If

                ' Only new CEF or Vocacional offers get a load computed by CalculaTempoDaTurma.
                ' Existing offers, and all other levels, store the load exactly as sent.
                If (dicAnos(NivelEnsino.CEF) OrElse dicAnos(NivelEnsino.Vocacional)) AndAlso _ofertaCurr.IsNew() Then
                    _ofertaCurr.CargaHorariaSemanal = utilSrv.CalculaTempoDaTurma(disciplina.CargaHorariaSemanal, pkTurma)
                Else
                    _ofertaCurr.CargaHorariaSemanal = disciplina.CargaHorariaSemanal
                End If

                ' IsNew has to be read before Save, because after the insert the record no longer
                ' counts as new and shift 1 would not be created.
                Dim isNew = _ofertaCurr.IsNew
                _ofertaCurr.Save(UtilService.BuildBySubSonic(user, ip, 50))
                ' The result lists every offer that was saved, new or existing. An empty
                ' lDisciplinas returns an empty list.
                lPkOfertaCurricular.Add(_ofertaCurr.Pk_OfertaCurricular)

                'Só adicionamos a OfertaTurno se estiver a criar uma disciplina nova
                'Algumas sobrepoem o default do SubSonic!
                If isNew Then
                    Dim _ofTurno As New OfertaTurno
                    _ofTurno.Fk_OfertaCurricular = _ofertaCurr.Pk_OfertaCurricular
                    ' Every new offer starts with shift 1. This is why a TurnoInicial of 1 for a
                    ' new subject lets the loop below begin at shift 2.
                    _ofTurno.Numero = 1
                    _ofTurno.NumeroInicialSumario = 1
                    _ofTurno.Save(UtilService.BuildBySubSonic(user, ip, 50))
                End If

                'Se não existir turno inicial NÃO permite criar mais do que 1 quando adicionada a disciplina
                '   *Não existindo turno é porque a turma ainda não está definida
                '   *Se turma não definida, não existe horário
                If (disciplina.Turno = disciplina.TurnoInicial OrElse disciplina.Turno < 1) Then
                    ' An unchanged count, or a Turno of 0 or less, leaves the shifts as they are.
                    ' A Turno of 0 therefore never deletes shifts.
                    Continue For
                End If

                'se o n de turnos é maior do que o inicial
                If disciplina.Turno > disciplina.TurnoInicial Then
                    ' Adds the shifts above TurnoInicial. For example, TurnoInicial 1 and Turno 3
                    ' try 2 and 3. A shift number for which Get_PKOfertaTurno returns a key above
                    ' 0 is left alone, so re-sending the same counts creates no duplicates.
                    For i = disciplina.TurnoInicial + 1 To disciplina.Turno
                        'só adicionamos se ainda não existir o turno para esta Oferta
                        Dim pkOfT As Integer = Get_PKOfertaTurno(_ofertaCurr.Pk_OfertaCurricular, i)

                        If pkOfT <= 0 Then
                            Dim _ofTurno As New OfertaTurno
                            _ofTurno.Fk_OfertaCurricular = _ofertaCurr.Pk_OfertaCurricular
                            _ofTurno.Numero = i
                            _ofTurno.NumeroInicialSumario = 1
                            _ofTurno.Save(UtilService.BuildBySubSonic(user, ip, 50))
                        End If
                    Next
                Else

                    ' Removes shifts from the highest number down to Turno + 1. For example,
                    ' TurnoInicial 4 and Turno 2 delete shifts 4 and 3 and keep 1 and 2.
                    For i = disciplina.TurnoInicial To disciplina.Turno + 1 Step -1
                        DALENSINOBASICO.DB.Delete().From(OfertaTurno.Schema).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(disciplina.FK_OfertaCurricular).And(OfertaTurno.Columns.Numero).IsEqualTo(
                        i).Execute()
                    Next

                End If

            Next

            Return lPkOfertaCurricular

        End Function

        ''' <summary>
        ''' Apagar uma turma
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ApagaTurma(ByVal idTurma As Integer, ByVal user As String, ByVal ip As String)
            Dim objLog As LogService = New LogService(user, ip)
            ' The log entry loads the class before anything is deleted, while the record still
            ' exists.
            objLog.SetLog("0091311C-6275-4DDA-B4D0-A0A58D778BBD", New Turma(idTurma))

            'Primeiro tem que se apagar as tabelas filhas
            Dim _lstOfertaTurno As List(Of Integer) = DataTables.Distinct(Of Integer)(
                DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .ExecuteDataSet().Tables(0), OfertaTurno.Columns.Pk_OfertaTurno)

            'Primeiro tem que apagar as tabelas filhas das tabelas filhas
            DALENSINOBASICO.DB.Delete().From(OfertaProfessor.Schema).Where(OfertaProfessor.Columns.Fk_OfertaTurno).In(_lstOfertaTurno).Execute()

            ' Shift keys were collected up front through the join on OfertaCurricular, because
            ' once those rows are deleted the join finds nothing. OfertaProfessor rows refer to
            ' these shifts, so they are deleted first and the shifts only after.
            DALENSINOBASICO.DB.Delete().From(OfertaTurno.Schema).Where(OfertaTurno.Columns.Pk_OfertaTurno).In(_lstOfertaTurno).Execute()
            'E por fim as tabelas com nível mais acima

            ActiveRecord(Of OfertaCurricular).Delete(OfertaCurricular.Columns.Fk_Turma, idTurma)
            ' The remaining tables refer to the class by idTurma, so they are cleared before the
            ' Turma row itself, which goes last.
            ActiveRecord(Of DisciplinaTurmaMISI).Delete(DisciplinaTurmaMISI.Columns.Fk_Turma, idTurma)
            ActiveRecord(Of TempoLectivoTurma).Delete(TempoLectivoTurma.Columns.Fk_Turma, idTurma)
            ActiveRecord(Of Turma).Delete(idTurma)

        End Sub

        ''' <summary>
        ''' Métoto que replica as turmas do ano letivo setembro a setembro
        ''' </summary>
        ''' <param name="pkTurmaAntiga"></param>
        ''' <param name="pkNovoAno"></param>
        ''' <param name="nomeTurmaNova"></param>
        ''' <param name="pkEscolaAgrp"></param>
        ''' <param name="manterEE"></param>
        ''' <param name="manterEASE"></param>
        ''' <param name="user"></param>
        ''' <param name="ip"></param>
        ''' <remarks></remarks>
        Public Sub MigrarTurmasNovoAnoLectivoPreEscolar(ByVal pkTurmaAntiga As Integer, ByVal pkNovoAno As Integer, ByVal nomeTurmaNova As String,
                                              ByVal pkEscolaAgrp As Integer, ByVal manterEE As Boolean, ByVal manterEASE As Boolean,
                                              user As String, ip As String)

            Dim escolaSrv As New GLOBAL_.EscolaService
            Dim lstNiveis As List(Of Integer) = escolaSrv.DaListaNiveisEnsinoEscolaAgrupamento(pkEscolaAgrp)

            'Validar que na escola está ativo o nível de ensino
            If Not lstNiveis.Contains(nivel_ensino.Pre_Escolar) Then
                ' Returns without creating anything when the school has no pre-school. The old
                ' class is also left unflagged.
                Return 'Escola não tem pré-escolar, não pode migrar
            End If

            Dim _antigaTurma = New Turma(pkTurmaAntiga)

            'Inserir a turma nova
            Dim _turma = New Turma()
            _turma.Fk_Escola = pkEscolaAgrp
            _turma.Fk_Ano = pkNovoAno                              'Pk nível do ano que esta turma vai ser migrada!
            ' AnoLectivo is a year number, so the new class is exactly one year after the old one.
            ' The later lookups for existing enrolments compare against this value.
            _turma.AnoLectivo = _antigaTurma.AnoLectivo + 1          'Insere o ano para o próximo
            _turma.Designacao = nomeTurmaNova
            _turma.Fk_ProfessorDirectorTurma = 0
            _turma.DTDiaSemanaAtende = 0
            _turma.HoraInicioDTAtende = ""
            _turma.HoraTermoDTAtende = ""
            _turma.MigrouTurmaParaNovoAno = False
            _turma.Fk_ProfessorSecretario = ProfessorSecretarioAno.NãoDefinido
            ' Pk_Turma is read after this Save, because the key only exists once the row has been
            ' inserted.
            _turma.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Dim pkNovaTurma = _turma.Pk_Turma

            'Copiar disciplinas da matriz curricular da Turma Antiga para a nova
            CopiarMatrizCurricularDumaTurma(pkTurmaAntiga, pkNovaTurma)


            'PKS das matrículas ativas da turma a migrar
            Dim ltPkMatricula = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurmaAntiga) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'Pks de todos os alunos da turma A migrar
            Dim lstPkAlunos = (From pm In ltPkMatricula Select pm.Fk_Aluno).ToList

            'Colecçao de todas as matriculas dos alunos A migrar que existirem no ano de AVANCO
            Dim ltMatriculas = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(lstPkAlunos) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(_turma.AnoLectivo) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'Obter IdentAluno
            Dim dicIdentAluno As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(lstPkAlunos)
            ' Ages are measured on 1 September of the new school year, and only children younger
            ' than 6 on that day are re-enrolled in pre-school.
            Dim dataCompare As Date = New Date(_turma.AnoLectivo, 9, 1)             'A migração é toda para setembro

            Dim utilSRV As New GLOBAL_.UtilService
            Dim alunoSRV As AlunoService = New AlunoService

            For Each mat In ltPkMatricula

                Dim pkAluno As Integer = mat.Fk_Aluno
                'Validar se ja existe matricula duma turma no ano de avanço.
                Dim existeTurmaAvancoAnoLEctivo As Integer = (From tur In ltMatriculas Where tur.Fk_Aluno = pkAluno).Count

                ' A student with an active enrolment in any class of the new school year is left
                ' out. Running the rollover again for another class therefore does not enrol the
                ' same student twice.
                If existeTurmaAvancoAnoLEctivo > 0 Then
                    Continue For
                End If

                ' Every active student must have an IdentAluno entry, because the dictionary
                ' indexer throws on a missing key, and by then the new class is already saved.
                Dim i As DALIDENT.IdentAluno = dicIdentAluno(mat.Fk_Aluno)

                ' Students without a birth date are never migrated.
                If Not i.NascimentoHasValue Then
                    Continue For
                End If

                'Validar (+ ou -) Idades
                If utilSRV.CalculaIdade(i.Nascimento, dataCompare) < 6 Then
                    'Inserir em Matricula na Nova Turma
                    Dim newMat As New Matricula
                    ' Every column of the old enrolment is copied first. The class, date,
                    ' guardian, transition text and, optionally, the ASE bracket are then
                    ' overridden.
                    utilSRV.CopySubSonicTablesData(Of Matricula, Matricula)(mat, newMat)
                    newMat.Fk_Turma = _turma.Pk_Turma
                    newMat.DataMatricula = Now
                    ' The guardian is cleared, and a key from Get_NewPKEncEdcCopyingOtherOne is
                    ' set only when manterEE is true. Otherwise the new enrolment has no guardian.
                    newMat.Fk_EncarregadoEducacao = 0
                    newMat.TransitaExtenso = ""
                    If Not manterEASE Then
                        newMat.EscalaoAse = ""
                    End If

                    If manterEE Then
                        newMat.Fk_EncarregadoEducacao = alunoSRV.Get_NewPKEncEdcCopyingOtherOne(mat.Fk_EncarregadoEducacao, user, ip)
                    End If
                    newMat.Save(UtilService.BuildBySubSonic(user, ip, 50))

                    MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(_turma.Pk_Turma, newMat.Pk_Matricula, EstadoLinhaMatricula.Activa, True)
                End If

            Next

            ' The old class is flagged only after the loop. An exception earlier leaves the new
            ' class and any enrolments copied so far saved, while the old class stays unflagged.
            _antigaTurma.MigrouTurmaParaNovoAno = True
            _antigaTurma.Save(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Métoto que replica as turmas do 1º Ciclo / ano letivo setembro a setembro
        ''' </summary>
        ''' <param name="pkTurmaAntiga"></param>
        ''' <param name="pkNovoAno"></param>
        ''' <param name="nomeTurmaNova"></param>
        ''' <param name="pkEscolaAgrp"></param>
        ''' <param name="manterEE"></param>
        ''' <param name="manterEASE"></param>
        ''' <param name="user"></param>
        ''' <param name="ip"></param>
        ''' <remarks></remarks>
        Public Sub MigrarTurmasNovoAnoLectivo1Ciclo(ByVal pkTurmaAntiga As Integer, ByVal pkNovoAno As Integer, ByVal nomeTurmaNova As String,
                                              ByVal pkEscolaAgrp As Integer, ByVal manterEE As Boolean, ByVal manterEASE As Boolean,
                                              ByVal user As String, ip As String)

            Dim escolaSrv As New GLOBAL_.EscolaService
            Dim lstNiveis As List(Of Integer) = escolaSrv.DaListaNiveisEnsinoEscolaAgrupamento(pkEscolaAgrp)

            'Validar que na escola está ativo o nível de ensino
            If Not lstNiveis.Contains(nivel_ensino.Ensino_Basico_1Ciclo) Then
                ' Returns without creating the new class when the school has no 1st cycle.
                Return 'Escola não tem 1º ciclo, não pode migrar
            End If

            Dim _antigaTurma = New Turma(pkTurmaAntiga)

            'Inserir a turma nova
            Dim _turma = New Turma()
            _turma.Fk_Escola = pkEscolaAgrp
            _turma.Fk_Ano = pkNovoAno                              'Pk nível do ano que esta turma vai ser migrada!
            _turma.AnoLectivo = _antigaTurma.AnoLectivo + 1          'Insere o ano para o próximo
            _turma.Designacao = nomeTurmaNova
            _turma.Fk_ProfessorDirectorTurma = 0
            _turma.DTDiaSemanaAtende = 0
            _turma.HoraInicioDTAtende = ""
            _turma.HoraTermoDTAtende = ""
            _turma.MigrouTurmaParaNovoAno = False
            _turma.Fk_ProfessorSecretario = ProfessorSecretarioAno.NãoDefinido
            _turma.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Dim pkNovaTurma = _turma.Pk_Turma

            'Copiar disciplinas da matriz curricular da Turma Antiga para a nova
            CopiarMatrizCurricularDumaTurma(pkTurmaAntiga, pkNovaTurma)

            'PKS das matrículas ativas da turma a migrar
            Dim ltPkMatricula = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurmaAntiga) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .And(Matricula.Columns.Fk_Nivel).IsNotEqualTo(nivel_ensino.IND_Ensino_Basico) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'FIXO PARA 1ºCiclo, PRÈ-ESCOLAR E OUTROS!
            'OFERTA
            'Colecçao de todas as matriculas dos alunos A migrar que existirem no ano de AVANCO
            '(Pks de todos os alunos da turma A migrar)
            Dim ltMatriculas = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In((From pm In ltPkMatricula Select pm.Fk_Aluno)) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(_turma.AnoLectivo) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'FIXO PARA 1ºCiclo: linhas de matrícula da turma anterior que transitam de ano
            Dim ltTransitos = DALENSINOBASICO.DB.Select().From(LinhaMatricula.Schema) _
                .Where(LinhaMatricula.Columns.Fk_Matricula).In((From pm In ltPkMatricula Select pm.Pk_Matricula)) _
                .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1) _
                .ExecuteAsCollection(Of LinhaMatriculaCollection)()

            Dim alunoSRV As AlunoService = New AlunoService
            Dim utilSRV As New GLOBAL_.UtilService

            ' Every active enrolment that is not IND_Ensino_Basico is copied, whether or not the
            ' student transits. Only students already active in a class of the new school year are
            ' skipped.
            For Each mat In ltPkMatricula

                Dim pkAluno As Integer = mat.Fk_Aluno
                Dim existeTurmaAvancoAnoLEctivo As Integer = (From tur In ltMatriculas Where tur.Fk_Aluno = pkAluno).Count

                If existeTurmaAvancoAnoLEctivo > 0 Then
                    Continue For
                End If

                'Inserir em Matricula na Nova Turma
                Dim newMat As New Matricula
                utilSRV.CopySubSonicTablesData(Of Matricula, Matricula)(mat, newMat)
                newMat.Fk_Turma = _turma.Pk_Turma

                Dim pkMat As Integer = mat.Pk_Matricula
                ' The student counts as transiting when any line of the old enrolment has
                ' TransitaAno = 1.
                Dim TransitaAno As Boolean = (From tr In ltTransitos Where tr.Fk_Matricula = pkMat).Count > 0
                ' A transition raises the year-in-class and the level by one, which relies on the
                ' next year's key being the current key plus one. For example, Fk_AnoNaTurma 2
                ' becomes 3 only when a transition line exists; otherwise the student is
                ' re-enrolled in the same year.
                newMat.Fk_AnoNaTurma += If(TransitaAno, 1, 0)
                newMat.Fk_Nivel += If(TransitaAno, 1, 0)

                newMat.DataMatricula = Now
                newMat.Fk_EncarregadoEducacao = 0
                newMat.TransitaExtenso = ""
                If Not manterEASE Then
                    newMat.EscalaoAse = ""
                End If

                If manterEE Then
                    newMat.Fk_EncarregadoEducacao = alunoSRV.Get_NewPKEncEdcCopyingOtherOne(mat.Fk_EncarregadoEducacao, user, ip)
                End If
                newMat.Save(UtilService.BuildBySubSonic(user, ip, 50))
                'FIXO: Considerar se transita  de ano ao replicar disciplinas
                MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatricula(_turma.Pk_Turma, newMat.Pk_Matricula, EstadoLinhaMatricula.Activa, False)

            Next

            ' Set last, as in the pre-school rollover, so an earlier failure leaves the old class
            ' unflagged.
            _antigaTurma.MigrouTurmaParaNovoAno = True
            _antigaTurma.Save(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Métoto que replica as turmas do 2 ciclo ano letivo setembro a setembro
        ''' Por enquanto não replica orientação educativa
        ''' </summary>
        ''' <param name="pkTurmaAntiga"></param>
        ''' <param name="pkNovoAno"></param>
        ''' <param name="nomeTurmaNova"></param>
        ''' <param name="pkEscolaAgrp"></param>
        ''' <param name="manterEE"></param>
        ''' <param name="manterEASE"></param>
        ''' <param name="user"></param>
        ''' <param name="ip"></param>
        ''' <remarks></remarks>
        Public Sub MigrarTurmasNovoAnoLectivo2Ciclo(ByVal pkTurmaAntiga As Integer, ByVal pkNovoAno As Integer, ByVal nomeTurmaNova As String,
                                              ByVal pkEscolaAgrp As Integer, ByVal manterEE As Boolean, ByVal manterEASE As Boolean,
                                              ByVal user As String, ip As String)

            Dim escolaSrv As New GLOBAL_.EscolaService
            Dim lstNiveis As List(Of Integer) = escolaSrv.DaListaNiveisEnsinoEscolaAgrupamento(pkEscolaAgrp)

            'Validar que na escola está ativo o nível de ensino
            If Not lstNiveis.Contains(nivel_ensino.Ensino_Basico_2Ciclo) Then
                ' Returns without creating the new class when the school has no 2nd cycle.
                Return 'Escola não tem 2º ciclo, não pode migrar
            End If

            Dim _antigaTurma = New Turma(pkTurmaAntiga)

            'Inserir a turma nova
            Dim _turma = New Turma()
            _turma.Fk_Escola = pkEscolaAgrp
            _turma.Fk_Ano = pkNovoAno                              'Pk nível do ano que esta turma vai ser migrada!
            _turma.AnoLectivo = _antigaTurma.AnoLectivo + 1          'Insere o ano para o próximo
            _turma.Designacao = nomeTurmaNova
            _turma.Fk_ProfessorDirectorTurma = 0
            _turma.DTDiaSemanaAtende = 0
            _turma.HoraInicioDTAtende = ""
            _turma.HoraTermoDTAtende = ""
            _turma.MigrouTurmaParaNovoAno = False
            _turma.Fk_ProfessorSecretario = ProfessorSecretarioAno.NãoDefinido
            _turma.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Dim pkNovaTurma = _turma.Pk_Turma

            'Copiar disciplinas da matriz curricular da Turma Antiga para a nova
            CopiarMatrizCurricularDumaTurma(pkTurmaAntiga, pkNovaTurma)

            'PKS das matrículas ativas da turma a migrar
            Dim ltPkMatricula = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurmaAntiga) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'FIXO PARA 1ºCiclo, PRÈ-ESCOLAR, 2ºCiclo, E OUTROS!
            'OFERTA
            'Colecçao de todas as matriculas dos alunos A migrar que existirem no ano de AVANCO
            '(Pks de todos os alunos da turma A migrar)
            Dim ltMatriculas = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In((From pm In ltPkMatricula Select pm.Fk_Aluno)) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(SituacaoDaMatricula.Activa) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(_turma.AnoLectivo) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            'FIXO PARA 1ºCiclo, 2ºCiclo: linhas de matrícula da turma anterior que transitam de ano
            Dim ltTransitos = DALENSINOBASICO.DB.Select().From(LinhaMatricula.Schema) _
                .Where(LinhaMatricula.Columns.Fk_Matricula).In((From pm In ltPkMatricula Select pm.Pk_Matricula)) _
                .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1) _
                .ExecuteAsCollection(Of LinhaMatriculaCollection)()

            Dim alunoSRV As AlunoService = New AlunoService
            Dim utilSRV As New GLOBAL_.UtilService

            For Each mat In ltPkMatricula

                Dim pkAluno As Integer = mat.Fk_Aluno

                Dim existeTurmaAvancoAnoLEctivo As Integer = (From tur In ltMatriculas Where tur.Fk_Aluno = pkAluno).Count

                If existeTurmaAvancoAnoLEctivo > 0 Then
                    Continue For
                Else
                    'Só migra aluno de matrícula se transitar de ano
                    Dim pkMat As Integer = mat.Pk_Matricula
                    Dim TransitaAno As Boolean = (From tr In ltTransitos Where tr.Fk_Matricula = pkMat).Count > 0
                    'Não transita de ano
                    If Not TransitaAno Then
                        ' Students without a transition line are not re-enrolled and stay only in
                        ' the old class.
                        Continue For
                    End If

                    'Inserir em Matricula na Nova Turma
                    Dim newMat As New Matricula
                    utilSRV.CopySubSonicTablesData(Of Matricula, Matricula)(mat, newMat)
                    newMat.Fk_Turma = _turma.Pk_Turma

                    ' Unlike the 1st-cycle rollover, year and level are set to the target year key
                    ' instead of being incremented, so both match the new class's Fk_Ano.
                    newMat.Fk_AnoNaTurma = pkNovoAno
                    newMat.Fk_Nivel = pkNovoAno
                    newMat.DataMatricula = Now
                    newMat.Fk_EncarregadoEducacao = 0
                    newMat.TransitaExtenso = ""
                    If Not manterEASE Then
                        newMat.EscalaoAse = ""
                    End If

                    If manterEE Then
                        newMat.Fk_EncarregadoEducacao = alunoSRV.Get_NewPKEncEdcCopyingOtherOne(mat.Fk_EncarregadoEducacao, user, ip)
                    End If
                    newMat.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    ' This call also receives the old enrolment key, which the pre-school and
                    ' 1st-cycle rollovers do not pass.
                    MigrarTurmaNovoAnoLectivoInsereTabelaLinhaMatriculaVerificaDisciplinas(_turma.Pk_Turma, newMat.Pk_Matricula, pkMat)
                End If

            Next

            _antigaTurma.MigrouTurmaParaNovoAno = True
            ' Set last, as in the other rollovers, so an earlier failure leaves the old class
            ' unflagged.
            _antigaTurma.Save(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub


    End Class
End Namespace
