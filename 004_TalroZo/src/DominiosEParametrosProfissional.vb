' Loads curriculum parameters and their domains for a curricular matrix, school year and year
' level, and merges them with the notes stored per enrolment line to build one evaluation object
' per student. It also saves edited notes back, one record per parameter and one per domain. It
' also flattens a student's domains into header and child rows for reports. Reading follows
' LoadParametrosEDominiosProfissional, then GetListaAlunos, then GetDominiosEParametros, then the
' stored notes, then GetDominiosEParametrosAvaliacao. Every query and save written in this class
' filters or tags rows with AppItem.Profissional, so data from other application items is never
' read or overwritten here.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.[Shared]
Imports TalroZo.DTODominiosEParametros
Imports InovarDal
Imports TalroZo.Profissional

Public Class DominiosEParametrosProfissional
    Implements IDominiosEParametros

#Region "GetParametercurriculos"
    Public Function LoadParametrosEDominios(ByVal lIDOfertaTurno As List(Of Integer), ByVal periodo As Integer, ByVal anoLetivo As Integer, ByVal userIp As String, ByVal idAno As Integer) As List(Of Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominios
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list as soon as no students are found, so none of the parameter or note
    ''' queries run for an empty class. The same list instance is later filtered in place by
    ''' GetDominiosEParametrosAvaliacao.
    ''' </summary>
    Public Function LoadParametrosEDominiosProfissional(ByVal idTurma As Integer, ByVal idAno As Integer, ByVal numeroOfertaCurso As Integer, ByVal idDisciplina As Integer, ByVal idMatrizCurricular As Integer, _
                                                        ByVal idsOfertaTurno As List(Of Integer), ByVal porAluno As Boolean, _
                                                        ByVal idAluno As Integer, ByVal idMatricula As Integer, ByVal idLinhaMatricula As Integer, ByVal situacao As String, ByVal periodo As Integer, ByVal anoLetivo As Integer) As List(Of Avaliacao) Implements IDominiosEParametros.LoadParametrosEDominiosProfissional
        Dim lAva As New List(Of Avaliacao)

        Dim listaAlunos = GetListaAlunos(porAluno, idAluno,
                                         idMatricula,
                                         idLinhaMatricula,
                                         situacao,
                                           idTurma,
                                           idMatrizCurricular,
                                           idsOfertaTurno)

        If Not listaAlunos.Any Then Return New List(Of Avaliacao)

        Dim dominiosParametrosOriginais As ParametrosDominiosMatriz = GetDominiosEParametros(idMatrizCurricular, numeroOfertaCurso, anoLetivo, idAno)

        'Pegar nas notas e sínteses
        Dim dominiosMatriculas = DominiosEParametros.GetDominiosMatricula(listaAlunos.Distinct(Function(x) x.IDLinhaMatriculaNota).ToList, periodo, AppItem.Profissional)

        Return GetDominiosEParametrosAvaliacao(listaAlunos, periodo, dominiosParametrosOriginais, dominiosMatriculas, idMatrizCurricular, anoLetivo, idTurma, idDisciplina)
    End Function
    ''' <summary>
    ''' Builds the student list either from the explicit ids (porAluno) or from the class and
    ''' discipline service. A single explicit student gets an empty name and zero for the two
    ''' numeric fields, so ordering and display rely on the ids alone.
    ''' </summary>
    Public Shared Function GetListaAlunos(porAluno As Boolean,
                                    idAluno As Integer,
                                    idMatricula As Integer,
                                    idLinhaMatricula As Integer,
                                    situacao As String,
                                    idTurma As Integer,
                                    idMatrizCurricular As Integer,
                                    idsOfertaTurno As List(Of Integer)) As List(Of Aluno)
        Dim listaAlunos As New List(Of Aluno)

        If porAluno Then
            ' The enrolment line id fills both line positions of Aluno; IDLinhaMatriculaNota, used
            ' by every later lookup, therefore equals the given line.
            listaAlunos.Add(New Aluno(idAluno, idMatricula, idLinhaMatricula, idLinhaMatricula, "", 0, 0, situacao))
        Else
            Dim lAlunosTmp = TalroZo.GLOBAL_.Profissional.ProfissionalProfessoresService.DaListaAlunosTurmaDisciplina(idTurma, idMatrizCurricular, idsOfertaTurno)

            ' A Nothing or empty result from the service yields an empty list rather than Nothing,
            ' which the caller's Any check depends on.
            If lAlunosTmp Is Nothing OrElse Not lAlunosTmp.Any Then Return listaAlunos

            lAlunosTmp.ForEach(Sub(x)
                                   listaAlunos.Add(New Aluno(x.FK_Aluno, x.IDMatricula, x.IDLinhaMatricula, x.IDLinhaMatricula, x.NomeAluno, x.Processo, x.NumOrdem, x.Situacao))
                               End Sub)
        End If

        Return listaAlunos
    End Function

    ''' <summary>
    ''' Reads the available parameters for one matrix, school year and year level, ordered and
    ''' de-duplicated, plus the domains they belong to. It returns both in a
    ''' ParametrosDominiosMatriz: D holds the domains and P holds the parameters.
    ''' </summary>
    Public Shared Function GetDominiosEParametros(ByVal idMatrizCurricular As Integer, ByVal numeroOfertaCurso As Integer, ByVal anoLetivo As Integer, ByVal idAno As Integer) As ParametrosDominiosMatriz
        Dim sqlPC = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ParametroCurriculoDisciplina.Schema) _
            .InnerJoin(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, DALENSINOBASICO.ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn) _
            .Where(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(idMatrizCurricular) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0)

        ' A numeroOfertaCurso of zero or less leaves the course-offer filter off, so parameters of
        ' every offer in the matrix are returned.
        If numeroOfertaCurso > 0 Then
            sqlPC.And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso)
        End If

        Dim parametrosMatriz = sqlPC.ExecuteAsCollection(Of DALENSINOBASICO.ParametroCurriculoDisciplinaCollection)()

        Dim parametrosMatrizAyd = (From x In parametrosMatriz
                                  Order By x.OrdemParametro).ToList

        ' The join to the year-level table can repeat a parameter once per matching row. Grouping
        ' by primary key and taking the first keeps one copy and keeps the order set above. For
        ' example, rows with keys 5, 5 and 7, ordered 1, 1 and 2, become [5, 7].
        Dim parametrosMatrizOrdenados = (From x In parametrosMatrizAyd
                                         Group By idX = x.Pk_ParametroCurriculoDisciplina Into y = Group Select y.First).ToList

        ' Domain ids are taken from the ordered list before de-duplication; Distinct removes the
        ' repeats anyway.
        Dim lAreasUnq As List(Of Integer) = (From x In parametrosMatrizAyd Select x.Fk_AreaParametroCurriculoDisciplina Distinct).ToList
        lAreasUnq.Add(-1) 'Se não houver dominios => vai buscar o Dominio: "Sem Domínio"

        'Gets no ID's Identificados
        Dim areasComVal = New List(Of DALDTOs.DTOAreasParametrosCurriculos)
        Dim listaDominios = (New DominiosService).GetDominios(lAreasUnq)

        ' Only domains returned by DominiosService are kept, including the one found for the -1
        ' id. A parameter whose area id has no domain there has no matching entry in D.
        For Each x In listaDominios
            Dim areaNV = New DALDTOs.DTOAreasParametrosCurriculos
            areaNV.AbreviaturaArea = x.Abreviatura
            areaNV.Codigo = x.Descricao
            areaNV.Pk_AreaParametroCurriculoDisciplina = x.Pk_DominiosParaCriteriosProfissional
            areasComVal.Add(areaNV)
        Next

        Dim pmd = New ParametrosDominiosMatriz
        pmd.D = areasComVal.ToList
        pmd.P = parametrosMatrizOrdenados

        Return pmd
    End Function

    ''' <summary>
    ''' Turns the student list into evaluation DTOs by combining the matrix parameters and domains
    ''' with the notes already saved for each enrolment line and period.
    ''' </summary>
    Private Function GetDominiosEParametrosAvaliacao(ByVal listaAlunos As List(Of Aluno), ByVal periodo As Integer, ByVal dominiosParametrosOriginais As ParametrosDominiosMatriz, _
                                                     ByVal dominiosMatriculas As List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao),
                                                     ByVal idMatrizCurricular As Integer, ByVal anoLetivo As Integer, ByVal idTurma As Integer, ByVal idDisciplina As Integer
                                                        ) As List(Of DTODominiosEParametros.Avaliacao)
        Dim lAva As New List(Of DTODominiosEParametros.Avaliacao)
        Dim idsAlunos = (From x In listaAlunos Select x.IDAluno).ToList
        Dim idsLinhasMatriculas = (From x In listaAlunos Select x.IDLinhaMatriculaNota).ToList

        'Dados complementares
        Dim parametrosMatriculas As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao) = DominiosEParametros.GetParametrosMatricula(idsLinhasMatriculas, periodo, AppItem.Profissional)

        Dim lDictAlunosAbsent = EnsinoBasico.UtilService.DaIdentAlunos(idsAlunos)

        'Adicionar apenas os alunos que estao à escola no momento: 
        listaAlunos.RemoveAll(Function(x) Not lDictAlunosAbsent.Keys.Contains(x.IDAluno))

        ' Students are processed in Ordem order, so the returned list follows that order.
        For Each aluno In listaAlunos.OrderBy(Function(x) x.Ordem)
            ' Only students whose Situacao is exactly "X" get an evaluation. Any other value,
            ' including an empty string, is skipped, so the result can be shorter than the
            ' filtered list.
            If aluno.Situacao <> "X" Then Continue For
            Dim idLM = aluno.IDLinhaMatriculaNota

            ' The final False is passed where the report path passes mostraSemDominiosNoInicio.
            Dim dominiosAluno = DominiosEParametros.BuildDominiosAluno(idLM, parametrosMatriculas, dominiosMatriculas, dominiosParametrosOriginais, False)


            Dim av As DTODominiosEParametros.Avaliacao = New DTODominiosEParametros.Avaliacao(aluno.IDAluno, aluno.IDMatricula, idLM, idLM, idDisciplina, idMatrizCurricular, periodo, aluno.NomeAluno, aluno.Processo, aluno.Ordem, aluno.Situacao, dominiosAluno)
            lAva.Add(av)
        Next

        Return lAva
    End Function

    ''' <summary>
    ''' Tells whether any available parameter exists for the class's course offer, school year and
    ''' year level. Both the year level and the offer number are derived from idTurma before
    ''' querying.
    ''' </summary>
    Public Function TemParametrosTurma(ByVal idTurma As Integer, ByVal anoLetivo As Integer, ByVal anoCurricular123 As Boolean) As Boolean
        Dim idAno = TalroZo.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(idTurma, 0, anoCurricular123).IdAno
        Dim numeroOfertaCurso = (New GLOBAL_.Profissional.ProfissionalCursoService).GetNumeroOfertaCurso(idTurma)

        ' Unlike GetDominiosEParametros, this query never filters by matrix and always filters by
        ' offer number, even when that number is zero.
        Dim parametrosPrev = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Pk_ParametroCurriculoDisciplinaAnoEscolar) _
            .From(DALENSINOBASICO.ParametroCurriculoDisciplina.Schema) _
            .InnerJoin(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, DALENSINOBASICO.ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn) _
            .Where(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0) _
            .ExecuteScalar(Of Boolean)()

        Return parametrosPrev
    End Function

    ''' <summary>
    ''' Builds a dictionary from each domain to its parameters, ordered by OrdemParametro.
    ''' Parameters with area 0 are gathered under an extra "S/D" key.
    ''' </summary>
    Public Function GetDominiosEParametrosDicProfissional(ByVal idMatriz As Integer, ByVal anoLetivo As Integer, ByVal idAno As Integer, ByVal numeroOfertaCurso As Integer) As Dictionary(Of DALDTOs.DTOAreasParametrosCurriculos, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDicProfissional
        Dim sqlPC = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ParametroCurriculoDisciplina.Schema) _
           .InnerJoin(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, DALENSINOBASICO.ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn) _
           .Where(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz) _
           .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo) _
           .And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
           .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno) _
           .And(DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0)
        ' Here the offer-number filter is applied unconditionally, so zero matches only rows
        ' stored with offer number 0.
        sqlPC.And(DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso)
        Dim parametrosMatriz = sqlPC.ExecuteAsCollection(Of DALENSINOBASICO.ParametroCurriculoDisciplinaCollection)()


        Dim parametrosMatrizAyd = (From x In parametrosMatriz
                                  Order By x.OrdemParametro).ToList

        Dim parametrosMatrizOrdenados = (From x In parametrosMatrizAyd
                                         Group By idX = x.Pk_ParametroCurriculoDisciplina Into y = Group Select y.First).ToList

        ' Unlike GetDominiosEParametros, the area ids here come from the de-duplicated list.
        Dim lAreasUnq As List(Of Integer) = (From x In parametrosMatrizOrdenados Select x.Fk_AreaParametroCurriculoDisciplina Distinct).ToList
        lAreasUnq.Add(-1) 'Se não houver dominios => vai buscar o Dominio: "Sem Domínio"
        'Gets no ID's Identificados
        Dim listaDominios = (New DominiosService).GetDominios(lAreasUnq)

        Dim dominioParamsDict As New Dictionary(Of DALDTOs.DTOAreasParametrosCurriculos, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina)) 'Key => AreaDominio : Value => List of Parametros

        For Each dominio In listaDominios
            ' Each domain receives only the parameters whose area id equals its key. A domain
            ' returned for the -1 id, or one with no parameters, still gets an entry with an empty
            ' list.
            Dim parametrosCurr = (From x In parametrosMatrizOrdenados Where x.Fk_AreaParametroCurriculoDisciplina = dominio.Pk_DominiosParaCriteriosProfissional Order By x.OrdemParametro)

            Dim areaNV = New DALDTOs.DTOAreasParametrosCurriculos
            areaNV.AbreviaturaArea = dominio.Abreviatura
            areaNV.Codigo = dominio.Descricao
            areaNV.DescricaoArea = dominio.Descricao
            areaNV.Pk_AreaParametroCurriculoDisciplina = dominio.Pk_DominiosParaCriteriosProfissional
            dominioParamsDict(areaNV) = parametrosCurr.ToList
        Next

        ' Area 0 parameters are kept under a separate key that has no
        ' Pk_AreaParametroCurriculoDisciplina or Codigo set. The key is added only when at least
        ' one such parameter exists.
        Dim parametrosSD = (From x In parametrosMatrizOrdenados Where x.Fk_AreaParametroCurriculoDisciplina = 0)
        If parametrosSD.Count > 0 Then
            Dim areaNV = New DALDTOs.DTOAreasParametrosCurriculos
            areaNV.AbreviaturaArea = "S/D"
            areaNV.DescricaoArea = "Sem domínio"
            dominioParamsDict(areaNV) = parametrosSD.ToList
        End If
        Return dominioParamsDict
    End Function


#End Region 'GetParametercurriculos

#Region "SetParameterCurriculo"
    ''' <summary>
    ''' Saves every parameter note and then the domain note for each domain of each evaluation. The
    ''' generated keys are written back into the DTOs, so the caller's objects carry the saved ids.
    ''' </summary>
    Public Sub GuardaAvaliacoes(ByVal aval As List(Of DTODominiosEParametros.Avaliacao), ByVal userIp As String) Implements IDominiosEParametros.GuardaAvaliacoes
        Dim toInsertDominios As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection
        Dim toInsertParametros As New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection

        For Each av In aval
            Dim aluno = av.Aluno
            Dim idLM As Integer = aluno.IDLinhaMatriculaNota

            For Each dm In av.Dominios

                For Each p In dm.Parametros
                    ' The record is built from the DTO's current ID, so the ID decides which row
                    ' Save writes. Afterwards the key is copied back to p.ID.
                    Dim ps As New DALENSINOBASICO.ProfessorSintesesAvaliacao(p.ID)
                    ps.Fk_LinhaMatriculaNota = idLM
                    ps.Fk_ParametroCurriculoDisciplina = p.IDParametro
                    ps.Nota = p.Nota
                    ps.Periodo = av.Periodo
                    ps.NotaDescricao = p.NotaDescritiva
                    ps.NotaPositiva = p.NotaPositiva
                    ps.AppItem = AppItem.Profissional
                    ps.Save(userIp)

                    p.ID = ps.Pk_ProfessorSinteseAvaliacao
                Next

                ' The domain record is saved after all of its parameters, and the same pattern of
                ' building from ID and copying the key back applies.
                Dim dmSInt As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao(dm.ID)
                dmSInt.Fk_LinhaMatriculaNota = idLM
                dmSInt.Fk_AreaParametroCurriculoDisciplina = dm.IDDominio
                dmSInt.Nota = dm.Nota
                dmSInt.Periodo = av.Periodo
                dmSInt.NotaDescricao = dm.NotaDescritiva
                dmSInt.NotaPositiva = dm.NotaPositiva
                dmSInt.AppItem = AppItem.Profissional
                dmSInt.Save(userIp)

                dm.ID = dmSInt.Pk_ProfessorSinteseDominioAvaliacao
            Next


        Next
    End Sub
    ''' <summary>
    ''' Saves the same notes, but finds existing rows by enrolment line, parameter or domain, period
    ''' and application item rather than by the DTO's ID. It inserts a new row when none is found,
    ''' so repeated saves update instead of duplicating.
    ''' </summary>
    Public Sub GuardaAvaliacoes(ByVal aval As List(Of DTODominiosEParametros.Avaliacao), ByVal userIp As String, periodoClassico As Integer) Implements IDominiosEParametros.GuardaAvaliacoes
        Dim toInsertDominios As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection
        Dim toInsertParametros As New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection

        For Each av In aval
            Dim aluno = av.Aluno
            Dim idLM As Integer = aluno.IDLinhaMatriculaNota

            For Each dm In av.Dominios

                For Each p In dm.Parametros
                    ' When several rows match the natural key, FirstOrDefault means only the first
                    ' is updated.
                    Dim ps = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacao.Schema) _
                        .Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLM) _
                        .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(p.IDParametro) _
                        .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(av.Periodo) _
                        .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
                        .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection)().FirstOrDefault

                    If ps Is Nothing Then ps = New DALENSINOBASICO.ProfessorSintesesAvaliacao

                    ps.Fk_LinhaMatriculaNota = idLM
                    ps.Fk_ParametroCurriculoDisciplina = p.IDParametro
                    ps.Nota = p.Nota
                    ps.Periodo = av.Periodo
                    ps.NotaDescricao = p.NotaDescritiva
                    ps.NotaPositiva = p.NotaPositiva
                    ps.AppItem = AppItem.Profissional
                    ps.Save(userIp)

                    p.ID = ps.Pk_ProfessorSinteseAvaliacao

                    ' A nonzero periodoClassico copies the same note into a second row for that
                    ' period. For example, with Periodo 4 and periodoClassico 2, each parameter
                    ' ends up with matching rows for periods 4 and 2. Only the period-4 key is
                    ' written back to p.ID.
                    If periodoClassico <> 0 Then

                        Dim psClass = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSintesesAvaliacao.Schema) _
                            .Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLM) _
                            .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).IsEqualTo(p.IDParametro) _
                            .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(periodoClassico) _
                            .And(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
                            .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection)().FirstOrDefault

                        If psClass Is Nothing Then psClass = New DALENSINOBASICO.ProfessorSintesesAvaliacao

                        psClass.Fk_LinhaMatriculaNota = idLM
                        psClass.Fk_ParametroCurriculoDisciplina = p.IDParametro
                        psClass.Nota = p.Nota
                        psClass.NotaDescricao = p.NotaDescritiva
                        psClass.NotaPositiva = p.NotaPositiva
                        psClass.Periodo = periodoClassico
                        psClass.AppItem = AppItem.Profissional
                        psClass.Save(userIp)
                    End If


                Next

                ' The domain row uses the same lookup-or-create rule, keyed by domain id instead
                ' of parameter id.
                Dim dmSInt = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Schema) _
                    .Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLM) _
                    .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(dm.IDDominio) _
                    .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(av.Periodo) _
                    .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
                    .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection)().FirstOrDefault

                If dmSInt Is Nothing Then dmSInt = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao

                dmSInt.Fk_LinhaMatriculaNota = idLM
                dmSInt.Fk_AreaParametroCurriculoDisciplina = dm.IDDominio
                dmSInt.Nota = dm.Nota
                dmSInt.Periodo = av.Periodo
                dmSInt.NotaDescricao = dm.NotaDescritiva
                dmSInt.NotaPositiva = dm.NotaPositiva
                dmSInt.AppItem = AppItem.Profissional
                dmSInt.Save(userIp)

                dm.ID = dmSInt.Pk_ProfessorSinteseDominioAvaliacao

                ' The mirrored domain row for periodoClassico is saved but its key is not kept.
                ' dm.ID always refers to the row for av.Periodo.
                If periodoClassico <> 0 Then
                    Dim dmClass = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Schema) _
                        .Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(idLM) _
                        .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).IsEqualTo(dm.IDDominio) _
                        .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(periodoClassico) _
                        .And(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Profissional) _
                        .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection)().FirstOrDefault

                    If dmClass Is Nothing Then dmClass = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao

                    dmClass.Fk_LinhaMatriculaNota = idLM
                    dmClass.Fk_AreaParametroCurriculoDisciplina = dm.IDDominio
                    dmClass.Nota = dm.Nota
                    dmClass.NotaDescricao = dm.NotaDescritiva
                    dmClass.NotaPositiva = dm.NotaPositiva
                    dmClass.Periodo = periodoClassico
                    dmClass.AppItem = AppItem.Profissional
                    dmClass.Save(userIp)

                End If
            Next
        Next
    End Sub
#End Region 'SetParameterCurriculo

#Region "Metodos Obsoletos"
    Public Function GetDominiosEParametrosDic(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of DALENSINOBASICO.ParametroCurriculoDisciplina)) Implements IDominiosEParametros.GetDominiosEParametrosDic
        Return Nothing
    End Function

    Public Function GetDominiosEParametrosDicSecundario(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of DALENSINOBASICO.ParametroSecundario)) Implements IDominiosEParametros.GetDominiosEParametrosDicSecundario
        Return Nothing
    End Function
#End Region 'Metodos Obsoletos

#Region "Nota: Metodos Avaliacao Global"
    ''' <summary>
    ''' Lists the global-type parameters (TipoParametro.G) possible for one enrolment and period, as
    ''' Parametro DTOs. Each one carries the key of its stored note in IDParametroAvaliacaoNota.
    ''' </summary>
    Public Function GetAvaliacoesParametrosGlobais(ByVal idMatricula As Integer, ByVal idTurma As Integer, ByVal idAno As Integer, ByVal idCurso As Integer, ByVal isIntercalar As Boolean, periodo As Integer) As List(Of DTODominiosEParametros.Parametro)
        Dim PG As New List(Of DTODominiosEParametros.Parametro)

        Dim infoTurmaTmp = TalroZo.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(idTurma, idCurso, True)
        ' The course id is always replaced by the one read from the class data. The year-level id
        ' is replaced only when the caller passes 0.
        idCurso = infoTurmaTmp.IdCurso
        If idAno = 0 Then idAno = infoTurmaTmp.IdAno

        Dim paService As New EnsinoBasico.ParametroAvaliacaoService

        For Each pa In paService.DaListaParametrosPossiveisMatriculaProfissional(idMatricula, 0, 0, EnsinoBasico.ParametroAvaliacao.TipoParametro.G, periodo, isIntercalar, 0, 0, idTurma, True, idAno)
            Dim p As New DTODominiosEParametros.Parametro(pa.FK_Nota, pa.FK_ParametroAvaliacao, pa.Nota, pa.NotaDescricao, pa.NotaPositiva, pa.Parametro)
            p.IDParametroAvaliacaoNota = pa.PK_ParametroAvaliacaoNota
            PG.Add(p)
        Next

        Return PG
    End Function

#End Region 'Nota: Metodos Avaliacao Global

#Region "Nota: Relatórios"

    ''' <summary>
    ''' Produces the report rows for one student and discipline at one evaluation moment. It
    ''' resolves the enrolment line, its curricular offer and the matrix, then builds the student's
    ''' domains and flattens them with GetListaAvaliacao.
    ''' </summary>
    Public Shared Function GetAvaliacoesDominiosParametros(ByVal idMomentoAvaliacao As Integer, ByVal idTurma As Integer, ByVal idAluno As Integer, ByVal idMatricula As Integer, idDisciplina As Integer, ByVal mostraDescricaoSemDominio As Boolean, ByVal mostraSemDominiosNoInicio As Boolean) As List(Of NotaDominioParametro)
        Dim listaAvaliacao As New List(Of NotaDominioParametro)

        Dim service As New BriteRix.DAL.MatriculaService
        Dim idLinhamatricula = service.DaIDLinhaMatriculaPelaMatriculaDisciplina(idMatricula, idDisciplina)
        Dim idOfertaCurricular = service.DaIdOfertaCurricularPelaLinhaMatricula(idLinhamatricula)

        Dim numeroOfertaCurso = New GLOBAL_.Profissional.ProfissionalCursoService().GetNumeroOfertaCurso(idTurma)
        Dim infoTurmaTmp = TalroZo.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(idTurma, 0, True)
        Dim idAno = infoTurmaTmp.IdAno


        Dim dicIdMatriz = GLOBAL_.Profissional.ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(New List(Of Integer) From {idOfertaCurricular})
        ' Falls back to matrix 0 when the offer has no mapped matrix. GetDominiosEParametros then
        ' finds no parameters for the matrix, and D holds only the domains returned for the -1 id.
        Dim idMatriz = If(dicIdMatriz IsNot Nothing AndAlso dicIdMatriz.Count > 0 AndAlso dicIdMatriz.ContainsKey(idOfertaCurricular), dicIdMatriz(idOfertaCurricular), 0)
        Dim dominiosParametrosOriginais As ParametrosDominiosMatriz = GetDominiosEParametros(idMatriz, numeroOfertaCurso, 0, idAno)

        'Pegar nas notas e sínteses
        Dim aluno(0) As Integer
        ' The single enrolment line is wrapped in a one-element array so the list-based note
        ' lookups can be reused. idMomentoAvaliacao is used as the period for both lookups.
        aluno(0) = idLinhamatricula
        Dim dominiosMatriculas = DominiosEParametros.GetDominiosMatricula(aluno.ToList, idMomentoAvaliacao, AppItem.Profissional)
        Dim parametrosMatriculas As List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao) = DominiosEParametros.GetParametrosMatricula(aluno.ToList, idMomentoAvaliacao, AppItem.Profissional)


        Dim dominiosAluno = DominiosEParametros.BuildDominiosAluno(idLinhamatricula, parametrosMatriculas, dominiosMatriculas, dominiosParametrosOriginais, mostraSemDominiosNoInicio)


        Return GetListaAvaliacao(dominiosParametrosOriginais, dominiosAluno, mostraDescricaoSemDominio)
    End Function

    ''' <summary>
    ''' Flattens domains into report rows. Each titled domain yields a header row (flag True, parent
    ''' 0), followed by its parameters that have a descriptive note (flag False, parent set to the
    ''' domain id).
    ''' </summary>
    Public Shared Function GetListaAvaliacao(ByVal dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz, ByVal dominios As List(Of Dominio), mostraDescricaoSemDominio As Boolean) As List(Of NotaDominioParametro)
        Dim listaAvaliacao As New List(Of NotaDominioParametro)

        For Each dominio In dominios

            ' A domain with a blank name produces no header, but its parameters are still listed
            ' under its id.
            Dim isTitulo As Boolean = Not String.IsNullOrWhiteSpace(dominio.Dominio)

            'Se vier Sem Domínio e não tiver descrição(deve ser um dominio  de testes DI - não está parametrizado), ignorar
            Dim semDominioSemDescricao = isTitulo AndAlso String.IsNullOrWhiteSpace(dominio.NotaDescritiva) AndAlso Not dominio.Parametros?.Any(Function(x) Not String.IsNullOrWhiteSpace(x.NotaDescritiva))
            If semDominioSemDescricao Then Continue For

            If isTitulo Then
                ' The match is case-insensitive and clears the name on the domain object itself,
                ' so the caller's list also loses the label. The header row is still emitted with
                ' an empty name.
                If Not mostraDescricaoSemDominio AndAlso String.Equals(dominio.Dominio, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then dominio.Dominio = ""
                listaAvaliacao.Add(New NotaDominioParametro(dominio.IDDominio, dominio.Dominio, dominio.Nota, dominio.NotaDescritiva, dominio.NotaPositiva, True, 0))
            End If


            For Each p In dominio.Parametros
                ' In Visual Basic, comparing with "" is also true for Nothing, so parameters
                ' without a descriptive note are left out whether the text is empty or missing.
                If p.NotaDescritiva = "" Then Continue For

                ' Child rows carry dominio.IDDominio as their parent, the Id of the header row
                ' above.
                listaAvaliacao.Add(New NotaDominioParametro(p.IDParametro, p.Parametro, p.Nota, p.NotaDescritiva, p.NotaPositiva, False, dominio.IDDominio))
            Next

        Next

        Return listaAvaliacao
    End Function

#End Region 'Nota: Relatórios


End Class
