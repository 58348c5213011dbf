' Builds class-diary and secretariat-calendar data by querying the data layer: short labels for
' curricular offer shifts, checks for joint-class groups, curricular matrix keys, and the meeting
' agenda items of a calendar moment. Agenda items live in one of two tables. The professional
' table is used when the level id is the professional one and the subsystem reports professional
' teaching; otherwise the regular table is used, which also stores the level. Listing and deletion
' apply the same test, so they reach the same table. Saving has a separate method for each table,
' and the caller picks one. The methods keep no shared state, and each runs its own queries.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIDENT
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports System.Data


Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

#Region "Gestao diario de turma"
    ''' <summary>
    ''' Carrega nome das disciplinas de uma turma
    ''' </summary>
    ''' <param name="pksofertaturno"></param>
    ''' <returns></returns>
    ''' <remarks>Utilizado para carregar as disciplinas existentes numa turma. Não é necessário utilizar até diário de aula propriamente dito</remarks>
    Public Function DaListaNomeDisciplinasPelasOfertasTurnos(ByVal pksofertaturno As List(Of Integer)) As Dictionary(Of Integer, DTODescricaoDisciplinaOfertaTurno)
        ' Result is keyed by Pk_OfertaTurno, so callers look up each requested shift's label
        ' directly.
        Dim dtr As New Dictionary(Of Integer, DTODescricaoDisciplinaOfertaTurno)
        ' An empty key list returns a dictionary with one default DTO under key 0 instead of an
        ' empty one, and it skips the query, which would otherwise run with an empty IN list.
        If pksofertaturno.Count = 0 Then
            dtr(0) = New DTODescricaoDisciplinaOfertaTurno
            Return dtr
        End If

        ' Walks from discipline through curricular matrix, curricular offer and offer shift up to
        ' the class, filtered to the requested shifts. Each column gets a short alias so rows can
        ' be read by plain names below.
        Using dt = GalmelioDal.DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina + " Pk_Disciplina",
                             Disciplina.Columns.Sigla + " Sigla",
                             Disciplina.Columns.NomeExtenso + " NomeExtenso",
                             OfertaTurno.Columns.Pk_OfertaTurno + " Pk_OfertaTurno",
                             Turma.Columns.Fk_Ano + " Fk_Ano",
                             Turma.Columns.Designacao + " Designacao",
                             OfertaTurno.Columns.Numero + " Numero").
                 From(Disciplina.Schema).
                 InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                 InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                 InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                 InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                    Where(OfertaTurno.Columns.Pk_OfertaTurno).In(pksofertaturno).ExecuteDataSet.Tables(0)

            ' Decides per shift whether the shift number is added to the label. The dictionary is
            ' read with its indexer, so it must hold every Pk_OfertaTurno that the query returns.
            Dim disciplinaTeemTurnoDic = VerificaListaDisciplinasTeemTurno(pksofertaturno)

            Dim s As New UtilService

            ' School-year names are fetched once for the distinct years present, not once per row.
            Dim anoLectivoDic = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))

            For Each r As DataRow In dt.Rows
                ' The first five characters of NomeExtenso are passed as the alternative to Sigla.
                ' Mid keeps shorter names whole.
                Dim sigla As String = s.TryGetValue(Of String)(r("Sigla"), Mid(r.Try("NomeExtenso"), 1, 5))
                If disciplinaTeemTurnoDic(r.Try("Pk_OfertaTurno", 0)) Then
                    ' For a shift numbered 2 with sigla MAT, the label becomes "MAT T2".
                    sigla += " T" + r.Try("Numero")
                End If
                ' " ano" is removed from the abbreviated year name, and the class designation is
                ' appended with no space. If the abbreviation were "7º ano" and the designation
                ' "B", "MAT T2" would become "MAT T2 7ºB".
                sigla += " " + Replace(anoLectivoDic(r.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma, " ano", "") + r.Try("Designacao")
                Dim dto = New DTODescricaoDisciplinaOfertaTurno(r.Try("Pk_OfertaTurno", 0), sigla, r.Try("Pk_Disciplina", 0))

                ' Assignment through the indexer means a repeated shift key overwrites the earlier
                ' entry instead of throwing.
                dtr(r.Try("Pk_OfertaTurno", 0)) = dto

            Next

        End Using
        Return dtr
    End Function

    ''' <summary>
    ''' Verifica se a turma e a disciplina estão conjuntas
    ''' </summary>
    ''' <param name="pkturma"></param>
    ''' <param name="pkdisciplina"></param>
    ''' <returns></returns>
    Public Function VerificaSeTurmaEDisciplinaSaoConjuntos(ByVal pkturma As Integer, ByVal pkdisciplina As Integer) As Boolean
        ' The result stays False unless the joined query returns a row.
        Dim conjunto As Boolean = False

        Using dt = GalmelioDal.DALENSINOBASICO.DB.Select(GrupoAulasConjunta.Columns.Grupo + " Grupo",
                             MatrizCurricular.Columns.Fk_Disciplina + " Fk_Disciplina").
                 From(MatrizCurricular.Schema).
                 InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                 InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                 InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                 InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn).
                    Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkdisciplina).
                    And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkturma).
                 ExecuteDataSet().Tables(0)

            ' One joint-class group row, under any offer professor of any shift of this class and
            ' discipline, is enough. The selected columns themselves are never read.
            If dt.Rows.Count > 0 Then
                conjunto = True
            End If
        End Using
        Return conjunto
    End Function

    Public Function DaPKMatrizCurricular(ByVal pkturma As Integer, ByVal pkdisciplina As Integer) As Integer
        ' Only class and discipline narrow the match. When several matrices match, the key
        ' returned depends on the order in which rows come back, since no ordering is given.
        Return GalmelioDal.DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular).
                 From(MatrizCurricular.Schema).
                 InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkdisciplina).
                    And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkturma).
                    ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Same lookup as the overload above, also narrowed by the discipline option group, for a
    ''' discipline that appears in more than one group for the same class.
    ''' </summary>
    Public Function DaPKMatrizCurricular(ByVal pkturma As Integer, ByVal pkdisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer) As Integer
        Return GalmelioDal.DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular).
                 From(MatrizCurricular.Schema).
                 InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkdisciplina).
                    And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkturma).
                    And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcaoDisciplinar).
         ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
    End Function
#End Region

#Region "Calendarios da Secretŕia"
    ''' <summary>
    ''' Carrega as ordens de trabalho existentes no calendário para posterior geração de atas
    ''' </summary>
    ''' <param name="pkMomento"></param>
    ''' <param name="anolectivo"></param>
    ''' <returns></returns>
    Public Function DaListaOrdensTrabalhoCalendario(ByVal pkMomento As Integer, ByVal anolectivo As Integer, idNivel As Integer) As List(Of DTOOrdemTrabalhoCalendario)
        Dim listaOrdens As List(Of DTOOrdemTrabalhoCalendario)
        'id nível profissional = 46
        If idNivel = 46 AndAlso SubSistema.TemProfissional(False) Then
            ' The professional table is filtered by moment and school year only, because it has no
            ' level column in this query.
            Dim orProfissional As CalendarioReunioesOrdemTrabalhoProfissionalCollection = GalmelioDal.DALIDENT.DB.Select().From(CalendarioReunioesOrdemTrabalhoProfissional.Schema).
                Where(CalendarioReunioesOrdemTrabalhoProfissional.Columns.Momento).IsEqualTo(pkMomento).
                And(CalendarioReunioesOrdemTrabalhoProfissional.Columns.AnoLectivo).IsEqualTo(anolectivo).
                ExecuteAsCollection(Of CalendarioReunioesOrdemTrabalhoProfissionalCollection)()
            ' The DTOs are filled by hand because the professional columns are named differently
            ' (Momento, Pk_CalendarioReunioesOrdemTrabalhoProfissional). The level comes from the
            ' parameter, not from the row.
            listaOrdens = New List(Of DTOOrdemTrabalhoCalendario)
            For Each op As CalendarioReunioesOrdemTrabalhoProfissional In orProfissional
                Dim nOrdemProfissional As New DTOOrdemTrabalhoCalendario With {
                        .PK_CalendarioReunioesOrdemTrabalho = op.Pk_CalendarioReunioesOrdemTrabalhoProfissional,
                        .OrdemTrabalho = op.OrdemTrabalho,
                        .FK_Nivel = idNivel,
                        .AnoLectivo = anolectivo,
                        .Fk_CalendarioMomento = pkMomento
                    }
                listaOrdens.Add(nOrdemProfissional)
            Next
            Return listaOrdens
        Else
            ' The regular table is also filtered by Fk_NivelEnsino, and ExecuteTypedList fills the
            ' DTOs from the result columns.
            Return GalmelioDal.DALENSINOBASICO.DB.Select().From(CalendarioReunioesOrdemTrabalho.Schema).Where(CalendarioReunioesOrdemTrabalho.Columns.Fk_CalendarioMomento).IsEqualTo(pkMomento).And(
                        CalendarioReunioesOrdemTrabalho.Columns.AnoLectivo).IsEqualTo(anolectivo).And(CalendarioReunioesOrdemTrabalho.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).ExecuteTypedList(Of DTOOrdemTrabalhoCalendario)()
        End If
    End Function

    ''' <summary>
    ''' Apaga uma ordem do calendário
    ''' </summary>
    ''' <param name="pkordem"></param>
    ''' <remarks></remarks>
    Public Sub ApagaOrdemTrabalhoCalendario(ByVal pkordem As Integer, idNivel As Integer)
        ' The table is chosen by idNivel and the same TemProfissional check used when
        ' listing. A professional key passed with another level deletes from the regular table.
        If idNivel = 46 AndAlso SubSistema.TemProfissional(False) Then
            CalendarioReunioesOrdemTrabalhoProfissional.Delete(pkordem)
        Else
            CalendarioReunioesOrdemTrabalho.Delete(pkordem)
        End If

    End Sub

    ''' <summary>
    ''' Grava a lista de ordens trablho do calendario, usado no calendário profissional
    ''' </summary>
    ''' <param name="ordens"></param>
    ''' <param name="user"></param>
    ''' <param name="ip"></param>
    ''' <remarks></remarks>
    Public Sub GravaOrdensTrabalhoCalendarioProfissional(ByVal ordens As List(Of DTOOrdemTrabalhoCalendario), ByVal user As String, ByVal ip As String)
        Dim l As New CalendarioReunioesOrdemTrabalhoProfissionalCollection
        For Each o In ordens
            ' The record is created from the DTO key, so BatchSave writes to the row with that
            ' key. The level is not stored in the professional table.
            Dim nOb As New CalendarioReunioesOrdemTrabalhoProfissional(o.PK_CalendarioReunioesOrdemTrabalho)
            nOb.AnoLectivo = o.AnoLectivo
            nOb.OrdemTrabalho = o.OrdemTrabalho
            ' The DTO's Fk_CalendarioMomento goes into the column named Momento.
            ' DaListaOrdensTrabalhoCalendario filters on that column when it reads back.
            nOb.Momento = o.Fk_CalendarioMomento
            l.Add(nOb)
        Next
        ' All records are saved in one batch. The audit text comes from user and ip and is limited
        ' to the ModifiedBy column's maximum length.
        l.BatchSave(UtilService.BuildBySubSonic(user, ip, CalendarioReunioesOrdemTrabalhoProfissional.ModifiedByColumn.MaxLength))
    End Sub
    ''' <summary>
    ''' Grava a lista de ordens trablho do calendario
    ''' </summary>
    ''' <param name="ordens"></param>
    ''' <param name="user"></param>
    ''' <param name="ip"></param>
    ''' <remarks></remarks>
    Public Sub GravaOrdensTrabalhoCalendario(ByVal ordens As List(Of DTOOrdemTrabalhoCalendario), ByVal user As String, ByVal ip As String)
        Dim l As New CalendarioReunioesOrdemTrabalhoCollection
        For Each o In ordens
            ' Unlike the professional variant, the level is written here. Listing filters on it,
            ' so an item saved with another level will not be listed for this one.
            Dim nOb As New CalendarioReunioesOrdemTrabalho(o.PK_CalendarioReunioesOrdemTrabalho)
            nOb.AnoLectivo = o.AnoLectivo
            nOb.Fk_CalendarioMomento = o.Fk_CalendarioMomento
            nOb.OrdemTrabalho = o.OrdemTrabalho
            ' FK_Nivel becomes Fk_NivelEnsino, the value DaListaOrdensTrabalhoCalendario filters
            ' on in the regular branch.
            nOb.Fk_NivelEnsino = o.FK_Nivel
            l.Add(nOb)
        Next
        l.BatchSave(UtilService.BuildBySubSonic(user, ip, CalendarioReunioesOrdemTrabalho.ModifiedByColumn.MaxLength))
    End Sub

    ''' <summary>
    ''' Grava uma alteração existente no estado de uma reunião
    ''' </summary>
    ''' <param name="pkcalendario"></param>
    ''' <param name="encerrada"></param>
    ''' <param name="user"></param>
    ''' <param name="ip"></param>
    ''' <remarks></remarks>
    <Obsolete(" Usar CalendarioReunioesService.GravaAlteracaoReuniaoEncerradaRegular", True)>
    Public Sub GravaAlteracaoReuniaoEncerrada(ByVal pkcalendario As Integer, ByVal encerrada As Boolean, ByVal user As String, ByVal ip As String)
        ' Marked obsolete with the error flag, so any call fails to compile. The body only
        ' forwards to CalendarioReunioesService.
        Dim crS As New CalendarioReunioesService(False)
        crS.GravaAlteracaoReuniaoEncerradaRegular(pkcalendario, encerrada, user, ip)
    End Sub

    ''' <summary>
    ''' Verifica se não há turmas sem calendario de reunioes para um determinado momento
    ''' </summary>
    ''' <param name="pkMomento"></param>
    ''' <param name="anoLetivo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerificaSeHaCalendariosParaDT(pkMomento As Integer, ByVal anoLetivo As Integer) As List(Of String)
        ' The DISTINCT prefix on the first column text applies to the whole select, so each
        ' calendar and class pair appears once. Designacao has no alias and is read back by its
        ' column name below.
        Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " + CalendarioReunio.Columns.Pk_CalendarioReunioes + " Pk_CalendarioReunioes",
                               Turma.Columns.Fk_Ano + " Fk_Ano", Turma.Columns.Designacao).From(CalendarioReunio.Schema).
                           InnerJoin(Turma.Pk_TurmaColumn, CalendarioReunio.Fk_TurmaColumn).
                           Where(CalendarioReunio.Columns.Fk_CalendarioMomento).IsEqualTo(pkMomento).
                           And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                                    ExecuteDataSet.Tables(0)

        ' No calendar for this moment and year gives an empty list at once, without loading teams
        ' or year names.
        If dt.Rows.Count = 0 Then
            Return New List(Of String)
        End If
        Dim turmasComCalendario As New List(Of String)
        Dim pks = dt.Distinct("Pk_CalendarioReunioes")
        ' Teams for every calendar found are loaded in one query and matched in memory, instead of
        ' one query per row.
        Dim equipas = (New EquipaPedagogicaActaCollection).Where(EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes, SubSonic.Comparison.In, pks).Load.GetList
        ' Every school-year name is loaded, keyed by its primary key, and used to prefix the class
        ' designation.
        Dim anosLectivos = (New NomeAnoEscolarCollection).Load.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(f) f.NomeAbreviadoParaTurma)

        For Each r As DataRow In dt.Rows
            Dim cr = r.Try("Pk_CalendarioReunioes", 0)

            Dim eq = equipas.Find(Function(f) f.Fk_CalendarioReunioes = cr)

            ' A calendar without a team adds nothing, so the list holds only classes that have
            ' both a calendar for this moment and a team attached to it.
            If eq Is Nothing Then
                'sem equipa para o calendario
                Continue For
            End If

            Dim fkAno As Integer = r.Try("Fk_Ano", 0)
            Dim desigTurma As String = r.Try(Turma.Columns.Designacao)
            ' Year name and designation are joined with a space. For example, "7º ano" and "B"
            ' give "7º ano B".
            turmasComCalendario.Add(anosLectivos(fkAno) + " " + desigTurma)


        Next
        ' The list may contain the same class twice if it has more than one calendar with a team
        ' for this moment.
        Return turmasComCalendario

    End Function

#End Region

End Class
End Namespace
