' Builds per-subject absence summaries (FaltasPorDisciplina rows) for a student's enrollment, with
' one loader each for basic education, professional courses and recurrent enrollments. Each loader
' asks an absence service for DTOs and copies their counters field by field onto new rows. The
' basic and professional loaders then append support-class rows and non-teaching activity rows, so
' callers receive subject rows first, then support rows, then activities. The professional loader
' and LoadFaltasApoiosPro make the same service call and split its result on whether the DTO's
' support group is empty, so their outputs do not overlap. The recurrent loaders return one list
' per enrollment, keyed by enrollment id.
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.ConfiguracaoEscola
Imports BriteRix.DAL
Imports BriteRix.DAL.FaltasService
Imports BelmeRex.API
Imports TalroZo.EnsinoBasico.Turma
Imports BriteRix.DALDTOs
Imports SubSonic
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports RecorrenteService.DAL
Imports RecorrenteService.Services.FaltasService

Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core

Namespace Consulta
    ''' <summary>
    ''' Holds no fields, so calls share no state; every method creates its own services and returns
    ''' a new list or dictionary.
    ''' </summary>
    Public Class FaltasPorDisciplinaLoader
        ''' <summary>
        ''' Subject rows come from every class reached through the enrollment's lines, not only from
        ''' IdTurma. IdTurma is used only to pick the school year and class for the support and
        ''' activity lookups further down.
        ''' </summary>
        Public Function LoadFromSession(ByVal IdTurma As Integer, ByVal pkMatricula As Integer) As List(Of FaltasPorDisciplina)
            Dim listafalta As List(Of FaltasPorDisciplina) = New List(Of FaltasPorDisciplina)()

            ' Qualified by namespace because the imports also bring other FaltasService types into
            ' scope. LoadFromSessionPro uses the BriteRix.DAL one, and the recurrent loaders use
            ' the RecorrenteService one.
            Dim faltasSvc As New EnsinoBasico.FaltasService()
            Dim aluno As Integer = pkMatricula
            Dim confEscola As New ConfiguracaoEscola.Escola()

            Dim _turmaBO As New TurmaServiceNovoLayout
            ' Only CalculaContagemPelasHoras is read from this configuration, inside the class
            ' loop below.
            Dim configEscola As ConfiguracaoEscola.Escola.DTOConfiguracao = confEscola.Listar(1)

            'qcad vai na coluna fk_turma mas depois atribui ao turma na list :/
            Dim NIF = GLOBAL_.EscolaService.GetNIFEscola(1, AppItem.E_B)
            ' Evaluated once per class row, using that row's school year. It is true only when the
            ' school's NIF is in the listed group and the year does not exceed the fixed
            ' threshold. A missing year reaches it as 0, which passes the year test. The result
            ' becomes the last argument of PreencheFaltasAlunoTurma.
            Dim countFaltasNormal = Function(anoLectivo As Integer) NIF.IsIn(NIFs.AgrupamentoDeEscolasDeAlveviaONovo) AndAlso Not (anoLectivo > 2018)
            ' Walks enrollment line to shift offer to curricular offer to class, filtered on the
            ' enrollment. DISTINCT gives one row per class, year level and school-year
            ' combination. An enrollment spread over several classes therefore produces several
            ' rows, and each row appends its own subject rows.
            Dim listatableturma As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.AnoLectivo).From(DALENSINOBASICO.LinhaMatricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)

            ' Rows are handled in the order the query returns them, and that order carries through
            ' to the subject rows in the result.
            For Each r As DataRow In listatableturma.Rows

                ' A null or missing class column falls back to 0, and that 0 is still passed to
                ' the service as the class id.
                Dim PK_Turma As Integer = r.Try(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, 0)
                ' The year id also defaults to 0 when absent. The returned flags decide the
                ' hour-based counting on the next line.
                Dim dadosNivel As Dictionary(Of NivelEnsino, Boolean) = _turmaBO.VerificaNivelPeloAno(r.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0))
                ' Hour-based counting needs both the school setting and a CEF or Vocacional level.
                ' The dictionary must contain both keys, because indexing a missing key throws.
                Dim contarPorHora = configEscola.CalculaContagemPelasHoras AndAlso (dadosNivel(NivelEnsino.CEF) OrElse dadosNivel(NivelEnsino.Vocacional))
                ' Today is the reference date for the counts. The enrollment id is passed through
                ' the local `aluno`, which holds pkMatricula.
                Dim listafaltasbyturma As List(Of DALDTOs.DTOFaltasAlunoDirectorTurma) = _
                        faltasSvc.PreencheFaltasAlunoTurma(Today, aluno, PK_Turma, True, False, False, contarPorHora, countFaltasNormal(r.Try(DALENSINOBASICO.Turma.Columns.AnoLectivo, 0)))
                For Each fa As DALDTOs.DTOFaltasAlunoDirectorTurma In listafaltasbyturma
                    ' Basic-education rows always get TemModulos False. All counters and both
                    ' maxima are copied unchanged from the DTO.
                    listafalta.Add(New FaltasPorDisciplina With {.IdDisciplina = fa.IDDisciplina, .Disciplina = fa.Disciplina, .FaltasDisciplinares = fa.FaltaD,
                                                                     .FaltasInjustificadas = fa.FaltaI, .FaltasJustificadas = fa.FaltaJ, .FaltasMaterial = fa.FaltaM,
                                                                     .Faltas_Pontualidade = fa.FaltaP, .Faltas_TPC = fa.Falta_TPC, .TemModulos = False,
                                                                     .Faltas_RecuperaI = fa.Faltas_RecuperaI, .Faltas_RecuperaJ = fa.Faltas_RecuperaJ,
                                                                     .MaximoFaltas = fa.FaltaMx, .MaximoFaltasInjustificadas = fa.FaltaMi, .PK_GrupoOpcaoDisciplinar = fa.FK_GrupoOpcaoDisciplinar})
                Next
            Next

            ' Both objects are loaded by primary key. The class's AnoLectivo and the enrollment's
            ' Fk_Aluno drive the support and activity lookups that follow.
            Dim objTurma As New DALENSINOBASICO.Turma(IdTurma)
            Dim objMatricula As New DALENSINOBASICO.Matricula(pkMatricula)
            Dim apoiosSvc As New EnsinoBasico.ApoiosService()
            ' Support absences are fetched per student and school year, not per enrollment. The "
            ' (Apoio)" suffix keeps a support row apart from a normal row for the same subject,
            ' since both carry the same IdDisciplina. GrupoApoio is filled from the support
            ' information's group.
            For Each t As DALDTOs.DTOFaltasAlunoDirectorTurma In apoiosSvc.GetListaFaltasApoio(objMatricula.Fk_Aluno, objTurma.AnoLectivo, 0)
                listafalta.Add(New FaltasPorDisciplina() With {
                                .IdDisciplina = t.IDDisciplina,
                                .Disciplina = t.Disciplina & " (Apoio)",
                                .FaltasDisciplinares = t.FaltaD,
                                .FaltasInjustificadas = t.FaltaI,
                                .FaltasJustificadas = t.FaltaJ,
                                .FaltasMaterial = t.FaltaM,
                                .Faltas_Pontualidade = t.FaltaP,
                                .Faltas_TPC = t.Falta_TPC,
                                .TemModulos = False,
                                .Faltas_RecuperaI = t.Faltas_RecuperaI,
                                .Faltas_RecuperaJ = t.Faltas_RecuperaJ,
                                .MaximoFaltas = t.FaltaMx,
                                .MaximoFaltasInjustificadas = t.FaltaMi,
                                .PK_GrupoOpcaoDisciplinar = t.FK_GrupoOpcaoDisciplinar,
                                .GrupoApoio = t.InformacaoApoio.Grupo
                                })
            Next
            'atividades
            Dim objAtividadesNaoLetivas As New AtividadesNaoLetivas
            ' Activity rows have no subject, so IdDisciplina, MaximoFaltasInjustificadas and
            ' PK_GrupoOpcaoDisciplinar are 0. IdAtividadeProf identifies the activity. GrupoApoio
            ' repeats the activity name, so any grouping by that field treats each activity as its
            ' own group.
            For Each atividade In objAtividadesNaoLetivas.GetAtividadesDoAlunoComFaltas(objMatricula.Fk_Aluno, objTurma.AnoLectivo, AppItem.E_B, objTurma.Pk_Turma, objMatricula.Pk_Matricula)

                listafalta.Add(New FaltasPorDisciplina() With {
                                .IdDisciplina = 0,
                                .Disciplina = atividade.nomeAtividade,
                                .FaltasDisciplinares = atividade.numFD,
                                .FaltasInjustificadas = atividade.numFI,
                                .FaltasJustificadas = atividade.numFJ,
                                .FaltasMaterial = atividade.numFM,
                                .Faltas_Pontualidade = atividade.numFP,
                                .Faltas_TPC = atividade.numTPC,
                                .TemModulos = False,
                                .Faltas_RecuperaI = atividade.numRI,
                                .Faltas_RecuperaJ = atividade.numRJ,
                                .MaximoFaltas = atividade.numMX,
                                .MaximoFaltasInjustificadas = 0,
                                .PK_GrupoOpcaoDisciplinar = 0,
                                .IdAtividadeProf = atividade.IdAtividadeProf,
                                .GrupoApoio = atividade.nomeAtividade
                                })
            Next


            ' The list may be empty if the enrollment has no lines, no support absences and no
            ' activities.
            Return listafalta
        End Function

        ''' <summary>
        ''' Professional variant. The caller passes the student and school year directly instead of
        ''' having them read from the class and enrollment records.
        ''' </summary>
        Public Function LoadFromSessionPro(ByVal IdAluno As Integer, ByVal IdTurma As Integer, ByVal AnoLectivo As Integer, ByVal pkMatricula As Integer) As List(Of FaltasPorDisciplina)
            Dim listafalta As List(Of FaltasPorDisciplina) = New List(Of FaltasPorDisciplina)()
            ' The per-class maximum-absence limits are computed first and handed to the absence
            ' service. The hour-based sumários setting is read here and again on the service call.
            Dim limites As List(Of DTOCargaHorariaTurmaCurso) = New CursoService().GetMaximoFaltasMXTurma(IdTurma, AnoLectivo, False, UtilService.GetSumariosPorHoraInicioFim(), BriteRix.Services.ApplicationHelper.GetConfigTipoMXPortaria235(), False)

            Dim faltasSvc As BriteRix.DAL.FaltasService = New BriteRix.DAL.FaltasService()
            ' Returns both normal and support DTOs. The loop below keeps only the normal ones.
            Dim listafaltasbyturma As List(Of DTOFaltasAlunoDirectorTurma) = faltasSvc.PreencheFaltasAlunoTurma(Today, IdAluno, pkMatricula, IdTurma, AnoLectivo, True, UtilService.GetSumariosPorHoraInicioFim(), limites, False)

            For Each fa As DTOFaltasAlunoDirectorTurma In listafaltasbyturma
                ' Support DTOs are skipped here because LoadFaltasApoiosPro adds them later.
                ' Together, the two filters place each DTO in exactly one of the two lists.
                If (Not String.IsNullOrEmpty(fa._GrupoFaltaApoio)) Then
                    Continue For
                End If
                ' Punctuality comes from Falta_Pontualidade rather than FaltaP. TPC and option
                ' group are fixed at 0, and TemModulos is True. The class, enrollment,
                ' training-component and enrollment-line ids are copied so callers can trace each
                ' row.
                listafalta.Add(New FaltasPorDisciplina With {
                               .IdDisciplina = fa.IDDisciplina,
                               .IDMatricula = pkMatricula,
                               .IDTurma = IdTurma,
                               .IDComponenteFormacao = fa.ID_ComponenteFormacao,
                               .Disciplina = fa.Disciplina,
                               .FaltasDisciplinares = fa.FaltaD,
                               .Faltas_Pontualidade = fa.Falta_Pontualidade,
                               .FaltasInjustificadas = fa.FaltaI,
                               .FaltasJustificadas = fa.FaltaJ,
                               .FaltasMaterial = fa.FaltaM,
                               .Faltas_RecuperaI = fa.Faltas_RecuperaI,
                               .Faltas_RecuperaJ = fa.Faltas_RecuperaJ,
                               .MaximoFaltas = fa.FaltaMx,
                               .TemModulos = True,
                               .MaximoFaltasInjustificadas = fa.FaltaMi,
                               .IDLinhaMatricula = fa.IDLinhaMatricula,
                               .Faltas_TPC = 0,
                               .PK_GrupoOpcaoDisciplinar = 0
                               })
            Next

            'apoios
            Dim faltasApoio As List(Of FaltasPorDisciplina) = LoadFaltasApoiosPro(IdAluno, IdTurma, AnoLectivo, pkMatricula)
            ' The guard only skips empty results. When rows exist, they go after all subject rows.
            If faltasApoio IsNot Nothing AndAlso faltasApoio.Any Then
                listafalta.AddRange(faltasApoio)
            End If

            'atividades
            Dim objAtividadesNaoLetivas As New AtividadesNaoLetivas
            ' Same activity mapping as the basic loader, but with the professional AppItem and the
            ' caller-supplied student, year and enrollment.
            For Each atividade In objAtividadesNaoLetivas.GetAtividadesDoAlunoComFaltas(IdAluno, AnoLectivo, AppItem.PROFISSIONAL, IdTurma, pkMatricula)

                listafalta.Add(New FaltasPorDisciplina() With {
                                .IdDisciplina = 0,
                                .Disciplina = atividade.nomeAtividade,
                                .FaltasDisciplinares = atividade.numFD,
                                .FaltasInjustificadas = atividade.numFI,
                                .FaltasJustificadas = atividade.numFJ,
                                .FaltasMaterial = atividade.numFM,
                                .Faltas_Pontualidade = atividade.numFP,
                                .Faltas_TPC = atividade.numTPC,
                                .TemModulos = False,
                                .Faltas_RecuperaI = atividade.numRI,
                                .Faltas_RecuperaJ = atividade.numRJ,
                                .MaximoFaltas = atividade.numMX,
                                .MaximoFaltasInjustificadas = 0,
                                .PK_GrupoOpcaoDisciplinar = 0,
                                .IdAtividadeProf = atividade.IdAtividadeProf,
                                .GrupoApoio = atividade.nomeAtividade
                                })
            Next

            Return listafalta
        End Function

        ''' <summary>Retorna a lista com as faltas de apoios do aluno.</summary>
        Public Function LoadFaltasApoiosPro(ByVal IdAluno As Integer, ByVal IdTurma As Integer, ByVal AnoLectivo As Integer, ByVal pkMatricula As Integer) As List(Of FaltasPorDisciplina)
            Dim listafalta = New List(Of FaltasPorDisciplina)()
            ' Repeats the limit calculation and the absence call from LoadFromSessionPro with
            ' identical arguments, so the filter below works on the same DTO list.
            Dim limites = New CursoService().GetMaximoFaltasMXTurma(IdTurma, AnoLectivo, False, UtilService.GetSumariosPorHoraInicioFim(), BriteRix.Services.ApplicationHelper.GetConfigTipoMXPortaria235(), False)

            Dim faltasSvc = New BriteRix.DAL.FaltasService()
            Dim listafaltasbyturma = faltasSvc.PreencheFaltasAlunoTurma(Today, IdAluno, pkMatricula, IdTurma, AnoLectivo, True, UtilService.GetSumariosPorHoraInicioFim(), limites, False)

            For Each fa In listafaltasbyturma
                ' Keeps only DTOs that have a support group, the inverse of the filter in
                ' LoadFromSessionPro.
                If (String.IsNullOrEmpty(fa._GrupoFaltaApoio)) Then
                    Continue For
                End If
                ' Same mapping as the professional subject rows, plus GrupoApoio taken from the
                ' DTO's support group.
                listafalta.Add(New FaltasPorDisciplina With {
                               .IdDisciplina = fa.IDDisciplina,
                               .IDMatricula = pkMatricula,
                               .IDTurma = IdTurma,
                               .IDComponenteFormacao = fa.ID_ComponenteFormacao,
                               .Disciplina = fa.Disciplina,
                               .FaltasDisciplinares = fa.FaltaD,
                               .Faltas_Pontualidade = fa.Falta_Pontualidade,
                               .FaltasInjustificadas = fa.FaltaI,
                               .FaltasJustificadas = fa.FaltaJ,
                               .FaltasMaterial = fa.FaltaM,
                               .Faltas_RecuperaI = fa.Faltas_RecuperaI,
                               .Faltas_RecuperaJ = fa.Faltas_RecuperaJ,
                               .MaximoFaltas = fa.FaltaMx,
                               .TemModulos = True,
                               .MaximoFaltasInjustificadas = fa.FaltaMi,
                               .IDLinhaMatricula = fa.IDLinhaMatricula,
                               .Faltas_TPC = 0,
                               .PK_GrupoOpcaoDisciplinar = 0,
                               .GrupoApoio = fa._GrupoFaltaApoio
                               })
            Next
            Return listafalta
        End Function

        ''' <summary>
        ''' Recurrent variant. One service call is made per enrollment of the student that belongs
        ''' to IdTurma, and each call's list is stored under that enrollment's id. An input with no
        ''' matching enrollments returns an empty dictionary.
        ''' </summary>
        Public Function LoadFromSessionRecorrente(ByVal IdAluno As Integer, ByVal IdTurma As Integer, ByVal AnoLectivo As Integer, ByVal listamatriculasano As List(Of MatriculaService.DadosMatriculasAlunosAno)) _
            As Dictionary(Of Integer, List(Of FaltasPorDisciplina))
            Dim dic As Dictionary(Of Integer, List(Of FaltasPorDisciplina)) = New Dictionary(Of Integer, List(Of FaltasPorDisciplina))()

            Dim faltasSvc As RecorrenteService.Services.FaltasService = New RecorrenteService.Services.FaltasService()
            ' The Where query is deferred, so it is evaluated when the loop below enumerates it.
            Dim listamatriculassmesmo = listamatriculasano.Where(Function(x) x.IDTurma = IdTurma)

            For Each matriculasmesmo As MatriculaService.DadosMatriculasAlunosAno In listamatriculassmesmo
                Dim listafalta As List(Of FaltasPorDisciplina) = New List(Of FaltasPorDisciplina)()
                ' Only IdTurma, the enrollment and the school year vary between calls. Today is
                ' again the reference date.
                Dim listafaltasbyturma As List(Of RecorrenteService.DALDTOs.DTOFaltasAlunoDirectorTurma) = faltasSvc.PreencheFaltasAlunoTurma(Today, IdAluno, matriculasmesmo.IDMatricula, IdTurma, AnoLectivo, True)

                For Each fa As RecorrenteService.DALDTOs.DTOFaltasAlunoDirectorTurma In listafaltasbyturma
                    ' Recurrent DTOs supply no punctuality or TPC counts, so both are set to 0,
                    ' and TemModulos is True.
                    listafalta.Add(New FaltasPorDisciplina With {
                                   .IdDisciplina = fa.IDDisciplina,
                                   .Disciplina = fa.Disciplina,
                                   .FaltasDisciplinares = fa.FaltaD,
                                   .Faltas_Pontualidade = 0,
                                   .FaltasInjustificadas = fa.FaltaI,
                                   .FaltasJustificadas = fa.FaltaJ,
                                   .FaltasMaterial = fa.FaltaM,
                                   .TemModulos = True,
                                   .Faltas_RecuperaI = fa.Faltas_RecuperaI,
                                   .Faltas_RecuperaJ = fa.Faltas_RecuperaJ,
                                   .MaximoFaltas = fa.FaltaMx,
                                   .MaximoFaltasInjustificadas = fa.FaltaMi,
                                   .Faltas_TPC = 0,
                                   .PK_GrupoOpcaoDisciplinar = 0
                                   })
                Next

                ' Dictionary.Add throws if two entries in the filtered list share an IDMatricula.
                dic.Add(matriculasmesmo.IDMatricula, listafalta)
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Overload that takes enrollment ids directly and applies no class filter, so every id
        ''' given is queried against IdTurma. TemModulos is not assigned here, so it keeps
        ''' FaltasPorDisciplina's default value.
        ''' </summary>
        Public Function LoadFromSessionRecorrente(ByVal IdAluno As Integer, ByVal IdTurma As Integer, ByVal AnoLectivo As Integer, ByVal listamatriculasano As List(Of Integer)) _
            As Dictionary(Of Integer, List(Of FaltasPorDisciplina))
            Dim dic As Dictionary(Of Integer, List(Of FaltasPorDisciplina)) = New Dictionary(Of Integer, List(Of FaltasPorDisciplina))()

            Dim faltasSvc As RecorrenteService.Services.FaltasService = New RecorrenteService.Services.FaltasService()

            For Each matriculasmesmo As Integer In listamatriculasano
                Dim listafalta As List(Of FaltasPorDisciplina) = New List(Of FaltasPorDisciplina)()
                ' One service call per id, in input order.
                Dim listafaltasbyturma As List(Of RecorrenteService.DALDTOs.DTOFaltasAlunoDirectorTurma) = faltasSvc.PreencheFaltasAlunoTurma(Today, IdAluno, matriculasmesmo, IdTurma, AnoLectivo, True)

                For Each fa As RecorrenteService.DALDTOs.DTOFaltasAlunoDirectorTurma In listafaltasbyturma
                    listafalta.Add(New FaltasPorDisciplina With {
                                    .IdDisciplina = fa.IDDisciplina,
                                    .Disciplina = fa.Disciplina,
                                    .FaltasDisciplinares = fa.FaltaD,
                                    .Faltas_Pontualidade = 0,
                                    .FaltasInjustificadas = fa.FaltaI,
                                    .FaltasJustificadas = fa.FaltaJ,
                                    .FaltasMaterial = fa.FaltaM,
                                    .Faltas_RecuperaI = fa.Faltas_RecuperaI,
                                    .Faltas_RecuperaJ = fa.Faltas_RecuperaJ,
                                    .MaximoFaltas = fa.FaltaMx,
                                    .MaximoFaltasInjustificadas = fa.FaltaMi,
                                    .Faltas_TPC = 0,
                                    .PK_GrupoOpcaoDisciplinar = 0
                                    })
                Next

                ' A repeated id in the input makes Add throw an exception after the earlier ids
                ' have already been processed.
                dic.Add(matriculasmesmo, listafalta)
            Next

            Return dic
        End Function

    End Class
End Namespace
