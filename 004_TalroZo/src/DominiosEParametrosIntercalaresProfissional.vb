' Loads and saves domain and parameter grades for the professional track, through the
' IDominiosEParametros interface. On the loading side, LoadParametrosEDominiosProfissional gets
' the students, the matrix's domains and parameters, and the saved domain grades.
' GetDominiosEParametrosAvaliacao then adds the saved parameter grades and builds one Avaliacao
' per student. GetAvaliacoesDominiosParametros does the same for one student's enrollment in one
' discipline, working out every id from the turma and matricula first. The two GuardaAvaliacoes
' overloads write one record per parameter and one per domain, all tagged AppItem.Profissional,
' and copy the saved primary keys back into the DTOs.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.DTODominiosEParametros
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.Profissional
Imports BriteRix.DAL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections

''' <summary>
''' The class has no fields, so an instance carries no state between calls. Each method reads or
''' writes through the data layer on its own.
''' </summary>
Public Class DominiosEParametrosIntercalaresProfissional
    Implements IDominiosEParametros

    ''' <summary>
    ''' This interface member returns Nothing here. Professional loading goes through
    ''' LoadParametrosEDominiosProfissional instead.
    ''' </summary>
    Public Function LoadParametrosEDominios(lIDOfertaTurno As List(Of Integer), periodo As Integer, anoLetivo As Integer, userIp As String, idAno As Integer) As List(Of DTODominiosEParametros.Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominios
        Return Nothing
    End Function

    Public Function LoadParametrosEDominiosProfissional(idTurma As Integer, idAno As Integer, numeroOfertaCurso As Integer, idDisciplina As Integer, idMatrizCurricular As Integer, idsOfertaTurno As List(Of Integer), porAluno As Boolean, idAluno As Integer, idMatricula As Integer, idLinhaMatricula As Integer, situacao As String, periodo As Integer, anoLetivo As Integer) As List(Of DTODominiosEParametros.Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominiosProfissional
        Dim l As New List(Of DTODominiosEParametros.Avaliacao)
        ' The student list is built from both the single-student filters and the class, matrix and
        ' offer filters. If it is empty, the method returns a new empty list before any domain or
        ' grade query runs.
        Dim listaAlunos As List(Of DTODominiosEParametros.Aluno) = DominiosEParametrosProfissional.GetListaAlunos(porAluno, idAluno, idMatricula, idLinhaMatricula, situacao, idTurma, idMatrizCurricular, idsOfertaTurno)

        If Not listaAlunos.Any Then
            Return New List(Of DTODominiosEParametros.Avaliacao)
        End If

        ' The matrix's configured domains and parameters are fetched once and shared by every
        ' student built below.
        Dim dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz = DominiosEParametrosProfissional.GetDominiosEParametros(idMatrizCurricular, numeroOfertaCurso, anoLetivo, idAno)

        Dim dominiosMatriculas As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar)

        ' Domain grades for all students come from one call. The Distinct on IDLinhaMatriculaNota
        ' stops the same line from being requested twice when several entries share it.
        dominiosMatriculas = DominiosEParametrosIntercalares.GetDominiosMatricula(listaAlunos.Distinct(Function(x) x.IDLinhaMatriculaNota).ToList(), periodo, 1)

        Return GetDominiosEParametrosAvaliacao(listaAlunos, periodo, dominiosParametrosOriginais, dominiosMatriculas, idMatrizCurricular, anoLetivo, idTurma, idDisciplina)

    End Function

    ''' <summary>
    ''' Builds the list of evaluations from data the caller has already loaded. Parameter grades are
    ''' fetched in one call for every line id. Students are then filtered and walked in Ordem order.
    ''' Example: Ordem 3 (X), Ordem 1 (X) and Ordem 2 (Y) give two Avaliacao, in the order 1 then 3.
    ''' </summary>
    Private Function GetDominiosEParametrosAvaliacao(ByVal listaAlunos As List(Of DTODominiosEParametros.Aluno), periodo As Integer, dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz, dominiosMatriculas As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar), idMatrizCurricular As Integer, anoLetivo As Integer, idTurma As Integer, idDisciplina As Integer) _
                                                                       As List(Of DTODominiosEParametros.Avaliacao)

        Dim l As New List(Of DTODominiosEParametros.Avaliacao)

        Dim expression = listaAlunos.Select(Function(x) x.IDAluno).ToList()
        Dim listaIdsLinhas As List(Of Integer) = listaAlunos.Select(Function(x) x.IDLinhaMatriculaNota).ToList()

        ' This query runs before the RemoveAll below, so it covers the lines of students that are
        ' dropped afterwards.
        Dim parametrosMatricula As List(Of ProfessorSintesesAvaliacaoIntercalar) = DominiosEParametros.GetParametrosMatriculaIntercalar(listaIdsLinhas, periodo, 1)
        Dim dictAlunos = UtilService.DaIdentAlunos(expression)
        ' RemoveAll changes the list object the caller passed in. Any student whose IDAluno is not
        ' a key of the identity dictionary is removed from it and never gets an Avaliacao.
        listaAlunos.RemoveAll(Function(x) (Not dictAlunos.Keys.Contains(x.IDAluno)))

        For Each aluno In listaAlunos.OrderBy(Function(x) x.Ordem)
            ' Only students whose Situacao is exactly "X" are given an evaluation. Every other
            ' value is skipped.
            If aluno.Situacao <> "X" Then
                Continue For
            End If

            Dim idLinha = aluno.IDLinhaMatriculaNota

            ' False is passed here, while the single-student method passes the caller's
            ' mostraSemDominiosNoInicio in the same position.
            Dim dominiosParametros As List(Of DTODominiosEParametros.Dominio) = DominiosEParametrosIntercalares.BuildDominiosAluno(idLinha, parametrosMatricula, dominiosMatriculas, dominiosParametrosOriginais, False)
            ' The same line id fills both line-related constructor arguments.
            Dim avaliacao As New DTODominiosEParametros.Avaliacao(aluno.IDAluno, aluno.IDMatricula, idLinha, idLinha, idDisciplina, idMatrizCurricular, periodo, aluno.NomeAluno, aluno.Processo, aluno.Ordem, aluno.Situacao, dominiosParametros)
            l.Add(avaliacao)
        Next

        Return l
    End Function

    ''' <summary>
    ''' Hands the work to a new DominiosEParametrosProfissional instance and returns its dictionary
    ''' unchanged.
    ''' </summary>
    Public Function GetDominiosEParametrosDicProfissional(idMatriz As Integer, anoLetivo As Integer, idAno As Integer, numeroOfertaCurso As Integer) As Dictionary(Of DTOAreasParametrosCurriculos, List(Of ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDicProfissional
        Dim dominiosEParametros = New DominiosEParametrosProfissional()
        Return dominiosEParametros.GetDominiosEParametrosDicProfissional(idMatriz, anoLetivo, idAno, numeroOfertaCurso)
    End Function

    ''' <summary>
    ''' Resolves the student's ids step by step. The matricula and disciplina give the enrollment
    ''' line. The line gives the curricular offer, and the offer gives the matrix. The turma gives
    ''' the course offer number and idAno. The line then supplies the domain and parameter grades
    ''' for the moment idMomentoAvaliacao, which is passed in the period position.
    ''' </summary>
    Public Shared Function GetAvaliacoesDominiosParametros(idMomentoAvaliacao As Integer, idTurma As Integer, idAluno As Integer, idMatricula As Integer, idDisciplina As Integer, mostraDescricaoSemDominio As Boolean, mostraSemDominiosNoInicio As Boolean) As List(Of DTODominiosEParametros.NotaDominioParametro)
        Dim l As New List(Of DTODominiosEParametros.NotaDominioParametro)
        Dim serviceDAL As New BriteRix.DAL.MatriculaService
        Dim idLinhaMatricula = serviceDAL.DaIDLinhaMatriculaPelaMatriculaDisciplina(idMatricula, idDisciplina)
        Dim idOfertaCurricular = serviceDAL.DaIdOfertaCurricularPelaLinhaMatricula(idLinhaMatricula)

        Dim numeroOferta As Integer = New ProfissionalCursoService().GetNumeroOfertaCurso(idTurma)
        Dim dadosAno As ProfisionalService.DadosAnosNomeEscolarTurma = ProfisionalService.GetDadosAnosNomeEscolarTurma(idTurma, 0, True)
        Dim idAno As Integer = dadosAno.IdAno

        Dim dicIdMatrizIdOfertasCurriculares = ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(New List(Of Integer) From {idOfertaCurricular})
        ' The matrix id falls back to 0 when the dictionary is Nothing, empty, or lacks this
        ' offer. Loading still goes ahead with matrix 0; it does not stop.
        Dim idMatrizCurricular As Integer = If((Not dicIdMatrizIdOfertasCurriculares Is Nothing AndAlso dicIdMatrizIdOfertasCurriculares.Count > 0 AndAlso dicIdMatrizIdOfertasCurriculares.ContainsKey(idOfertaCurricular)), dicIdMatrizIdOfertasCurriculares(idOfertaCurricular), 0)

        ' anoLetivo is passed as 0 here, unlike the class loader, which passes the caller's school
        ' year.
        Dim dominiosParametros As DTODominiosEParametros.ParametrosDominiosMatriz = DominiosEParametrosProfissional.GetDominiosEParametros(idMatrizCurricular, numeroOferta, 0, idAno)
        Dim dominiosMatricula As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar) = DominiosEParametrosIntercalares.GetDominiosMatricula(New List(Of Integer) From {idLinhaMatricula}, idMomentoAvaliacao, 1)
        Dim parametrosMatricula As List(Of ProfessorSintesesAvaliacaoIntercalar) = DominiosEParametros.GetParametrosMatriculaIntercalar(New List(Of Integer) From {idLinhaMatricula}, idMomentoAvaliacao, 1)
        ' mostraSemDominiosNoInicio is passed straight through to BuildDominiosAluno, and the
        ' result is shaped by GetListaAvaliacao.
        Dim dominiosAluno As List(Of DTODominiosEParametros.Dominio) = DominiosEParametrosIntercalares.BuildDominiosAluno(idLinhaMatricula, parametrosMatricula, dominiosMatricula, dominiosParametros, mostraSemDominiosNoInicio)

        Return DominiosEParametrosProfissional.GetListaAvaliacao(dominiosParametros, dominiosAluno, mostraDescricaoSemDominio)
    End Function

    ''' <summary>
    ''' Writes each record using the ID already held in the DTO, rather than searching by line,
    ''' parameter and period as the three-argument overload does. Parameters are saved before their
    ''' domain. The keys written back mean a later save of the same DTOs points at the same records.
    ''' </summary>
    Public Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String) Implements IDominiosEParametros.GuardaAvaliacoes
        Dim matCol As New ProfessorSintesesDominiosAvaliacaoIntercalarCollection
        Dim paramCol As New ProfessorSintesesAvaliacaoCollection
        For Each av In aval
            Dim aluno As DTODominiosEParametros.Aluno = av.Aluno
            Dim idLinhaNotas As Integer = aluno.IDLinhaMatriculaNota
            For Each dom In av.Dominios
                For Each param In dom.Parametros
                    Dim pa As New ProfessorSintesesAvaliacaoIntercalar(param.ID)
                    pa.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                    pa.Fk_ParametroCurriculoDisciplina = param.IDParametro
                    pa.Nota = param.Nota
                    pa.Periodo = av.Periodo
                    pa.NotaDescricao = param.NotaDescritiva
                    pa.NotaPositiva = param.NotaPositiva
                    ' The three-argument overload filters its lookups on this AppItem value.
                    ' Records saved with any other AppItem are not found there.
                    pa.AppItem = AppItem.Profissional
                    pa.Save(userIp)
                    ' The DTO takes on the saved record's primary key so the caller can keep using
                    ' it.
                    param.ID = pa.Pk_ProfessorSinteseAvaliacaoIntercalar

                Next

                ' The domain record is built from dom.ID in the same way the parameter records are
                ' built from param.ID.
                Dim sinteseDominio As New ProfessorSintesesDominiosAvaliacaoIntercalar(dom.ID)
                sinteseDominio.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                sinteseDominio.Fk_AreaParametroCurriculoDisciplina = dom.IDDominio
                sinteseDominio.Nota = dom.Nota
                sinteseDominio.Periodo = av.Periodo
                sinteseDominio.NotaDescricao = dom.NotaDescritiva
                sinteseDominio.NotaPositiva = dom.NotaPositiva
                sinteseDominio.AppItem = AppItem.Profissional
                sinteseDominio.Save(userIp)
                dom.ID = sinteseDominio.Pk_ProfessorSinteseDominioAvaliacaoIntercalar

            Next
        Next

    End Sub

    ''' <summary>
    ''' An upsert by content. Each parameter row is found by line, parameter, period and AppItem.
    ''' FirstOrDefault updates the first match, or a new record is created when none exists, so
    ''' saving twice does not add rows. When periodoClassico is not 0, the same values are also
    ''' saved under that period. Example: Periodo 5 with periodoClassico 2 writes rows for both
    ''' periods 5 and 2.
    ''' </summary>
    Public Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String, periodoClassico As Integer) Implements IDominiosEParametros.GuardaAvaliacoes
        Dim matCol As New ProfessorSintesesDominiosAvaliacaoIntercalarCollection
        Dim paramCol As New ProfessorSintesesAvaliacaoIntercalarCollection

        For Each av In aval
            Dim aluno As DTODominiosEParametros.Aluno = av.Aluno
            Dim idLinhaNotas As Integer = aluno.IDLinhaMatriculaNota

            For Each dom In av.Dominios
                For Each param In dom.Parametros
                    ' Lookup key for a parameter row: enrollment line, parameter, evaluation
                    ' period and AppItem.Profissional.
                    Dim pa As ProfessorSintesesAvaliacaoIntercalar = InovarDal.DALENSINOBASICO.DB.Select().From(ProfessorSintesesAvaliacaoIntercalar.Schema).Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(idLinhaNotas).And(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(param.IDParametro).And(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(av.Periodo).And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Profissional).ExecuteAsCollection(Of ProfessorSintesesAvaliacaoIntercalarCollection)().FirstOrDefault

                    If pa Is Nothing Then
                        pa = New ProfessorSintesesAvaliacaoIntercalar
                    End If

                    pa.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                    pa.Fk_ParametroCurriculoDisciplina = param.IDParametro
                    pa.Nota = param.Nota
                    pa.Periodo = av.Periodo
                    pa.NotaDescricao = param.NotaDescritiva
                    pa.NotaPositiva = param.NotaPositiva
                    pa.AppItem = AppItem.Profissional
                    pa.Save(userIp)
                    ' The DTO keeps the key of the av.Periodo row. The periodoClassico copy below
                    ' never changes param.ID.
                    param.ID = pa.Pk_ProfessorSinteseAvaliacaoIntercalar

                    ' A periodoClassico of 0 turns off the copy into a second period.
                    If periodoClassico <> 0 Then
                        ' Same lookup as above, but for the periodoClassico row, so the copy is
                        ' also updated in place when it already exists.
                        Dim pa2 As ProfessorSintesesAvaliacaoIntercalar = InovarDal.DALENSINOBASICO.DB.Select().From(ProfessorSintesesAvaliacaoIntercalar.Schema).Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(idLinhaNotas).And(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(param.IDParametro).And(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodoClassico).And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Profissional).ExecuteAsCollection(Of ProfessorSintesesAvaliacaoIntercalarCollection)().FirstOrDefault

                        If pa2 Is Nothing Then
                            pa2 = New ProfessorSintesesAvaliacaoIntercalar
                        End If

                        pa2.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                        pa2.Fk_ParametroCurriculoDisciplina = param.IDParametro
                        pa2.Nota = param.Nota
                        pa2.NotaDescricao = param.NotaDescritiva
                        pa2.NotaPositiva = param.NotaPositiva
                        pa2.Periodo = periodoClassico
                        pa2.AppItem = AppItem.Profissional
                        pa2.Save(userIp)
                    End If

                Next

                ' Domain rows use the same kind of key as parameter rows, with IDDominio in place
                ' of the parameter id.
                Dim sinteseDominio As ProfessorSintesesDominiosAvaliacaoIntercalar = InovarDal.DALENSINOBASICO.DB.Select().From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(idLinhaNotas).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(dom.IDDominio).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(av.Periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Profissional).ExecuteAsCollection(Of ProfessorSintesesDominiosAvaliacaoIntercalarCollection)().FirstOrDefault
                If sinteseDominio Is Nothing Then
                    sinteseDominio = New ProfessorSintesesDominiosAvaliacaoIntercalar
                End If

                sinteseDominio.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                sinteseDominio.Fk_AreaParametroCurriculoDisciplina = dom.IDDominio
                sinteseDominio.Nota = dom.Nota
                sinteseDominio.Periodo = av.Periodo
                sinteseDominio.NotaDescricao = dom.NotaDescritiva
                sinteseDominio.NotaPositiva = dom.NotaPositiva
                sinteseDominio.AppItem = AppItem.Profissional
                sinteseDominio.Save(userIp)
                ' As with parameters, the DTO keeps the key of the av.Periodo domain row, not the
                ' key of its copy.
                dom.ID = sinteseDominio.Pk_ProfessorSinteseDominioAvaliacaoIntercalar

                ' For an Integer, Nothing means 0, so this is the same test as the parameter copy
                ' above.
                If (Not periodoClassico = Nothing) Then
                    ' Looks up the domain row for periodoClassico, reusing it when present so
                    ' repeated saves update it.
                    Dim sinteseDominio2 As ProfessorSintesesDominiosAvaliacaoIntercalar = InovarDal.DALENSINOBASICO.DB.Select().From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(idLinhaNotas).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(dom.IDDominio).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodoClassico).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Profissional).ExecuteAsCollection(Of ProfessorSintesesDominiosAvaliacaoIntercalarCollection)().FirstOrDefault
                    If sinteseDominio2 Is Nothing Then
                        sinteseDominio2 = New ProfessorSintesesDominiosAvaliacaoIntercalar
                    End If
                    sinteseDominio2.Fk_LinhaMatriculaNotasIntercalares = idLinhaNotas
                    sinteseDominio2.Fk_AreaParametroCurriculoDisciplina = dom.IDDominio
                    sinteseDominio2.Nota = dom.Nota
                    sinteseDominio2.NotaDescricao = dom.NotaDescritiva
                    sinteseDominio2.NotaPositiva = dom.NotaPositiva
                    sinteseDominio2.Periodo = periodoClassico
                    sinteseDominio2.AppItem = AppItem.Profissional
                    sinteseDominio2.Save(userIp)
                End If

            Next
        Next

    End Sub
    ''' <summary>
    ''' Returns Nothing. The dictionary for this track is returned by
    ''' GetDominiosEParametrosDicProfissional.
    ''' </summary>
    Public Function GetDominiosEParametrosDic(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of AreaParametroCurriculoDisciplina, System.Collections.Generic.List(Of ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDic
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for the secundario variant of the dictionary.
    ''' </summary>
    Public Function GetDominiosEParametrosDicSecundario(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of AreaParametroCurriculoDisciplina, System.Collections.Generic.List(Of ParametroSecundario)) Implements IDominiosEParametros.GetDominiosEParametrosDicSecundario
        Return Nothing
    End Function
End Class
