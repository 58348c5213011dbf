' Reads and writes the lesson planning shown in a class's daybook: descriptors planned in weekly
' time slots, and the resources and activities recorded per slot. GetHorarioDiariaCaderneta is the
' main read path. It loads the class timetable for one day, fetches that day's planned
' descriptors, resources and activities once, then groups them in memory by start and end time
' into one DTO per slot. The save methods upsert DiasTemposLectivo, RecursosDiasTempo and
' PlanificacaoSemanal rows. A slot key returned by CreateDiasTempos or SaveDiasTempos is what
' resource links point to. Days are stored as dd-mm-yyyy text and every read converts them with
' SQL Server style 105 before comparing.
Imports SubSonic
Imports InovarDal
Imports InovarDal.Enumerados
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.Horarios

Namespace CadernetaDoAluno
Public Class PlanificacoesService

    ''' <summary>
    ''' Helper used by the instance queries to build the single-day date predicate; the Shared
    ''' method below does not use it.
    ''' </summary>
    Dim sUtil As New GLOBAL_.UtilService

#Region "get"

    ''' <summary>
    ''' Counts weekly plan rows per descriptor for one class. Descriptors reach PlanificacaoSemanal
    ''' through AnosDescritore and PlanificacaoMensal, all by inner joins, so each weekly row adds
    ''' one result row. For example, descriptor 7 planned in three weekly slots yields {7: 3}.
    ''' Descriptors never planned for the class are absent from the dictionary rather than mapped to
    ''' zero.
    ''' </summary>
    Public Shared Function GetOcurrenciasDescritorTurma(lIDDescritoresas As List(Of Int32), idTurma As Int32) As Dictionary(Of Int32, Int32)
        Dim dicOcorrencias As New Dictionary(Of Int32, Int32)

        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Descritore.Columns.Pk_Descritor).
                From(DALENSINOBASICO.Descritore.Schema).
                InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                InnerJoin(DALENSINOBASICO.PlanificacaoSemanal.Fk_PlanificacaoMensalColumn, DALENSINOBASICO.PlanificacaoMensal.Pk_PlanificacaoMesalColumn).
                Where(DALENSINOBASICO.Descritore.Columns.Pk_Descritor).In(lIDDescritoresas).
                And(DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).
                ExecuteDataSet.Tables(0)


        For Each drDescritor As DataRow In dt.Rows
            ' A null key falls back to 0, so such rows are counted under key 0.
            Dim idDescritor = drDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0)
            ' The dictionary Try returns 0 for an unseen key, so the first row for a descriptor
            ' stores 1 and each further row adds one.
            dicOcorrencias(idDescritor) = dicOcorrencias.Try(idDescritor, 0) + 1
        Next

        Return dicOcorrencias

    End Function

    ''' <summary>
    ''' Builds the daybook view for one day: one DTO per time slot of the class timetable, carrying
    ''' that slot's timetable entries, planned descriptors, activities and resources. Only the first
    ''' element of periodo reaches each DTO, and First throws if the list is empty.
    ''' </summary>
    Public Function GetHorarioDiariaCaderneta(ByVal idTurma As Int32,
                                              ByVal data As Date,
                                              ByVal periodo As List(Of Int32)) As List(Of DTOHorarioPlanificacaoCaderneta)

        Dim lDTOHorarioPlanificacaoCaderneta As New List(Of DTOHorarioPlanificacaoCaderneta)


        Dim cHorariosService As New EnsinoBasico.HorariosService

        ' The date is passed as both range bounds, so only this day's regular-modality timetable
        ' is returned.
        Dim lhorarios As List(Of DTOHorario) = cHorariosService.Get_HorarioTurma(idTurma, data, data, ModalidadeDeEnsino.Regular)

        ' The three lookups run once for the whole day; the loop below only filters these lists in
        ' memory, avoiding a query per slot.
        Dim listPlanificacao = GetListPlanificacaoDoDiaPorHora(data, periodo, idTurma)
        Dim listRecursos = GetListRecursosDoDia(data, idTurma)
        Dim listAtividades = GetAtividadesDia(data, idTurma)

        ' Slots come from the timetable, so planned items or activities at times absent from the
        ' timetable never appear in the result.
        For Each hora As HorasService.Horas In HorasService.DaListaDeHoras(lhorarios)
            Dim horaInicio = hora.HoraInicio
            Dim horaTermo = hora.HoraTermo

            ' Several timetable entries can share one start and end time, so the slot keeps a list
            ' rather than a single entry.
            Dim listaHoras As List(Of DTOHorario) = lhorarios.Where(Function(x) x.HoraInicio = horaInicio AndAlso x.HoraTermo = horaTermo).ToList()

            Dim lidsDisciplinas = listaHoras.Select(Function(x) x.FK_Disciplina).ToList()

            ' Descriptors must match both the slot times and a discipline timetabled in that slot.
            ' For example, if 09:00–10:00 holds disciplines 3 and 5, a plan row for discipline 8
            ' at the same time is dropped. Resources and activities below are matched on time
            ' alone.
            Dim listaDescritor = listPlanificacao.Where(Function(x) x.HoraInicio = horaInicio AndAlso x.HoraTermo = horaTermo AndAlso lidsDisciplinas.Contains(x.IDDisciplina)).ToList()
            Dim listaRecursos = listRecursos.Where(Function(x) x.HoraInicio = horaInicio AndAlso x.HoraTermo = horaTermo).ToList
            Dim listaAtividade = listAtividades.Where(Function(x) x.HoraInicio = horaInicio AndAlso x.HoraTermo = horaTermo).ToList

            lDTOHorarioPlanificacaoCaderneta.Add(New DTOHorarioPlanificacaoCaderneta(listaHoras, listaDescritor, listaAtividade, listaRecursos, horaInicio, horaTermo, hora.DataInicio, hora.DataTermo, data.Month, periodo.First))

        Next
        Return lDTOHorarioPlanificacaoCaderneta
    End Function

    ''' <summary>
    ''' Returns the descriptors already scheduled for the class on a given day, each with its weekly
    ''' slot key and times. A descriptor scheduled in two slots appears twice.
    ''' </summary>
    Public Function GetListPlanificacaoDoDiaPorHora(ByVal dia As Date, ByVal periodo As List(Of Int32), idTurma As Int32) As List(Of DTODescritorePlanificacao)

        Dim listDescritores As New List(Of DTODescritorePlanificacao)

        Dim oTurma As New DALENSINOBASICO.Turma(idTurma)

        Dim oNomeAno As New DALIDENT.NomeAnoEscolar(oTurma.Fk_Ano)

        ' When the year's teaching level is 1, descriptors are matched against year key 1 instead
        ' of the class's own year key.
        Dim fk_ano = If(oNomeAno.Fk_NivelEnsino = 1, 1, oNomeAno.Pk_NomeAnoEscolar)
        ' Conteudo, Descritore and Dominio each have a Descricao column, so they are aliased here
        ' and the row reader below fetches them by those alias names.
        Dim sqlQ = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Disciplina.Columns.NomeReduzido, DALENSINOBASICO.PlanificacaoSemanal.Columns.HoraInicio, DALENSINOBASICO.PlanificacaoMensal.Columns.Mes, DALENSINOBASICO.PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal, DALENSINOBASICO.PlanificacaoSemanal.Columns.HoraTermo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName + " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName + " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName + " AS nomeDominio", DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal)

        ' SubSonic builds only the SELECT and FROM; the joins and WHERE are appended as raw text
        ' so the text day column can be wrapped in CONVERT.
        Dim sqlTexto As String = sqlQ.From(DALENSINOBASICO.Dominio.Schema).BuildSqlStatement()
        ' Join chain Dominio → Conteudo → Descritore → AnosDescritore → PlanificacaoMensal →
        ' PlanificacaoSemanal, plus Disciplina for names. Only active year links (Estado = 1)
        ' count. The day match converts both the stored dd-mm-yyyy text and the parameter with
        ' style 105, so time of day plays no part.
        sqlTexto += " join " & DALENSINOBASICO.Tables.Conteudo & " on " &
            DALENSINOBASICO.Dominio.Columns.Pk_Dominio & " = " & DALENSINOBASICO.Conteudo.Columns.Fk_Dominio &
            " join " & DALENSINOBASICO.Tables.Descritore & " on " &
            DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo & " = " & DALENSINOBASICO.Descritore.Columns.Fk_Conteudo &
            " join " & DALENSINOBASICO.Tables.AnosDescritore & " on " &
            DALENSINOBASICO.Descritore.Columns.Pk_Descritor & " = " & DALENSINOBASICO.AnosDescritore.Columns.Fk_Descritivo &
            " join " & DALENSINOBASICO.Tables.PlanificacaoMensal & " on " &
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor & " = " & DALENSINOBASICO.PlanificacaoMensal.Columns.Fk_AnoDescritivo &
            " join " & DALENSINOBASICO.Tables.PlanificacaoSemanal & " on " &
            DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal & " = " & DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_PlanificacaoMensal &
            " join " & DALENSINOBASICO.Tables.Disciplina & " on " &
            DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina &
            " Where " & DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino & " = @Fk_NivelEnsino And " &
            DALENSINOBASICO.AnosDescritore.Columns.Estado & " = 1  And " &
            DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome & " = @idAno And " &
            DALENSINOBASICO.PlanificacaoSemanal.Columns.Fk_Turma & " = @idTurma And (CONVERT(DATETIME," & DALENSINOBASICO.PlanificacaoSemanal.Columns.DiaDoAno & ", 105)) = (CONVERT(DATETIME,@dia, 105)) "

        Dim dtPlanificacao As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto, SQL.Parameter(Of Int32)("Fk_NivelEnsino", oNomeAno.Fk_NivelEnsino),
                                                SQL.Parameter(Of Int32)("idAno", fk_ano),
                                                SQL.Parameter(Of Int32)("idTurma", idTurma),
                                                SQL.Parameter(Of Date)("dia", dia.Date))


        ' Each row becomes one DTO with its real weekly key, which the save and delete methods use
        ' to tell existing rows from new ones.
        For Each drSumario As DataRow In dtPlanificacao.Rows
            listDescritores.Add(New DTODescritorePlanificacao(
                                drSumario.Try(DALENSINOBASICO.PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal, 0),
                                drSumario.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0),
                                drSumario.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0),
                                drSumario.Try("nomeDescritor"),
                                drSumario.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                                drSumario.Try(DALENSINOBASICO.PlanificacaoSemanal.Columns.HoraInicio),
                                drSumario.Try(DALENSINOBASICO.PlanificacaoSemanal.Columns.HoraTermo),
                                drSumario.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0),
                                drSumario.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso),
                                drSumario.Try(DALENSINOBASICO.Disciplina.Columns.NomeReduzido),
                            drSumario.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0),
                                drSumario.Try("nomeDominio"), dia))
        Next

        Return listDescritores

    End Function

    ''' <summary>
    ''' Returns candidate descriptors for a month, for the given disciplines, not tied to any class
    ''' schedule. PlanificacaoSemanal is not joined, so every DTO gets weekly key 0 and the caller's
    ''' hour strings and day. Passing them to SavePlanificacoesSemanais therefore inserts new weekly
    ''' rows.
    ''' </summary>
    Public Function GetListPlanificacaoDoMes(ByVal idTurma As Int32, _
                                                    ByVal mes As Int32, periodo As Int32,
                                                    lDisciplinas As List(Of Int32),
                                                   ByVal dia As Date, horaInicio As String, horaTermo As String, anoLetivo As Int32) As List(Of DTODescritorePlanificacao)
        Dim listPlanificacao As New List(Of DTODescritorePlanificacao)

        Dim oTurma As New DALENSINOBASICO.Turma(idTurma)

        Dim lNivelEnsino = Distinct(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(oTurma.Pk_Turma).
                ExecuteDataSet.Tables(0), DALENSINOBASICO.Matricula.Columns.Fk_Nivel).ToList

        Dim oNomeAno As New DALIDENT.NomeAnoEscolar(oTurma.Fk_Ano)

        ' Same year-key rule as in the daily query: level 1 maps to year key 1.
        Dim fk_ano = If(oNomeAno.Fk_NivelEnsino = 1, 1, oNomeAno.Pk_NomeAnoEscolar)
        Dim sqlQ = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Disciplina.Columns.NomeReduzido, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName + " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName + " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName + " AS nomeDominio", DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, DALENSINOBASICO.PlanificacaoMensal.Columns.Mes)

        Dim sqlTexto As String = sqlQ.From(DALENSINOBASICO.Dominio.Schema).BuildSqlStatement()
        ' Same join chain as the daily query minus PlanificacaoSemanal. The discipline list is
        ' inlined as an IN clause rather than bound as a parameter.
        sqlTexto += " join " & DALENSINOBASICO.Tables.Conteudo & " on " &
            DALENSINOBASICO.Dominio.Columns.Pk_Dominio & " = " & DALENSINOBASICO.Conteudo.Columns.Fk_Dominio &
            " join " & DALENSINOBASICO.Tables.Descritore & " on " &
            DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo & " = " & DALENSINOBASICO.Descritore.Columns.Fk_Conteudo &
            " join " & DALENSINOBASICO.Tables.AnosDescritore & " on " &
            DALENSINOBASICO.Descritore.Columns.Pk_Descritor & " = " & DALENSINOBASICO.AnosDescritore.Columns.Fk_Descritivo &
            " join " & DALENSINOBASICO.Tables.PlanificacaoMensal & " on " &
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor & " = " & DALENSINOBASICO.PlanificacaoMensal.Columns.Fk_AnoDescritivo &
            " join " & DALENSINOBASICO.Tables.Disciplina & " on " &
            DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina &
            " Where " & DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino & " = @Fk_NivelEnsino And " &
            DALENSINOBASICO.AnosDescritore.Columns.Estado & " = 1  And " &
            DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome & " = @idAno And " &
            DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " in " & GLOBAL_.UtilService.BuildIN(lDisciplinas, "")

        ' For teaching level 22, the academic-year, month and active-month filters are all left
        ' out, so every active descriptor link for the year is returned whatever its month. The
        ' anoLetivo and mes parameters are still supplied but go unreferenced.
        If oNomeAno.Fk_NivelEnsino <> 22 Then
            sqlTexto += " And " & DALENSINOBASICO.Dominio.Columns.AnoLectivo & " =  @anoLetivo"
        End If


        If oNomeAno.Fk_NivelEnsino <> 22 Then
            sqlTexto += " And " & DALENSINOBASICO.PlanificacaoMensal.Columns.Mes & " = @mes"
        End If

        If oNomeAno.Fk_NivelEnsino <> 22 Then
            sqlTexto += " And " & DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo & " = 1 "
        End If

        Dim dtPlanificacao As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto, SQL.Parameter(Of Int32)("Fk_NivelEnsino", oNomeAno.Fk_NivelEnsino),
                                                SQL.Parameter(Of Int32)("anoLetivo", anoLetivo),
                                                SQL.Parameter(Of Int32)("idAno", fk_ano),
                                                SQL.Parameter(Of Int32)("mes", mes))



        ' Descriptor keys already emitted. A descriptor linked to several monthly plans appears
        ' once and keeps the monthly key of whichever row the query returns first, since there is
        ' no ORDER BY.
        Dim lDescritorIDS As New List(Of Int32)

        For Each drSumario As DataRow In dtPlanificacao.Rows

            ' The empty Then branch skips a descriptor already seen.
            If lDescritorIDS.Contains(drSumario.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0)) Then
            Else
                ' Weekly key 0 marks the entry as unsaved; SavePlanificacaSemanal will insert it.
                listPlanificacao.Add(
                                New DTODescritorePlanificacao(0,
                                drSumario.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0),
                                drSumario.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0),
                                drSumario.Try("nomeDescritor"),
                                drSumario.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0),
                                horaInicio,
                                horaTermo,
                                drSumario.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0),
                                drSumario.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso),
                                drSumario.Try(DALENSINOBASICO.Disciplina.Columns.NomeReduzido),
                               drSumario.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0),
                                drSumario.Try("nomeDominio"), dia))
                lDescritorIDS.Add(drSumario.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0))
            End If


        Next


        Return listPlanificacao

    End Function

    ''' <summary>
    ''' Returns the resources attached to the class's time slots on one day. The inner joins mean
    ''' slots with no resources contribute nothing.
    ''' </summary>
    Public Function GetListRecursosDoDia(ByVal dia As Date, idTurma As Int32) As List(Of DTORecursoPlanificacao)
        Dim lDTORecursoSumarios As New List(Of DTORecursoPlanificacao)

        Dim sqlQ = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Recurso.Columns.DescricaoRecurso,
                                             DALENSINOBASICO.Recurso.Columns.Pk_Recurso,
                                             DALENSINOBASICO.DiasTemposLectivo.Columns.Pk_DiasTemposLectivos,
                                             DALENSINOBASICO.RecursosDiasTempo.Columns.Pk_RecursosDiasTempos,
                                             DALENSINOBASICO.DiasTemposLectivo.Columns.HoraInicio,
                                             DALENSINOBASICO.DiasTemposLectivo.Columns.HoraTermo)

        Dim sqlTexto As String = sqlQ.From(DALENSINOBASICO.Recurso.Schema).
            InnerJoin(DALENSINOBASICO.RecursosDiasTempo.Fk_RecursoColumn, DALENSINOBASICO.Recurso.Pk_RecursoColumn).
            InnerJoin(DALENSINOBASICO.DiasTemposLectivo.Pk_DiasTemposLectivosColumn, DALENSINOBASICO.RecursosDiasTempo.Fk_DiasTemposLectivosColumn).
            BuildSqlStatement()

        ' The same parameter name is given as both range bounds, limiting the match to the single
        ' converted day.
        sqlTexto += " Where " & DALENSINOBASICO.DiasTemposLectivo.Columns.Fk_Turma & " = @idTurma and " & sUtil.SQLIsBetweenParam("convert(datetime," & DALENSINOBASICO.DiasTemposLectivo.Columns.DiaDoAno & ",105)", "dia", "dia")

        Dim dtRecursos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto,
                                                SQL.Parameter(Of Int32)("idTurma", idTurma),
                                                SQL.Parameter(Of Date)("dia", dia.Date))


        For Each drSumario As DataRow In dtRecursos.Rows
            Dim dtr As New DTORecursoPlanificacao(
                                drSumario.Try(DALENSINOBASICO.RecursosDiasTempo.Columns.Pk_RecursosDiasTempos, 0),
                                drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.Pk_DiasTemposLectivos, 0),
                                drSumario.Try(DALENSINOBASICO.Recurso.Columns.Pk_Recurso, 0),
                                drSumario.Try(DALENSINOBASICO.Recurso.Columns.DescricaoRecurso))
            ' Times are set after construction because the constructor does not take them.
            ' GetHorarioDiariaCaderneta needs them to place each resource in its slot.
            dtr.HoraInicio = drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.HoraInicio)
            dtr.HoraTermo = drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.HoraTermo)
            lDTORecursoSumarios.Add(dtr)
        Next

        Return lDTORecursoSumarios

    End Function

    ''' <summary>
    ''' Returns every DiasTemposLectivo row for the class on one day as activity DTOs with text,
    ''' times and summary key. These are the same slot rows resources hang off.
    ''' </summary>
    Public Function GetAtividadesDia(ByVal dia As Date, idTurma As Int32) As List(Of DTOAtividadePlanificacao)
        Dim lAtividades As New List(Of DTOAtividadePlanificacao)

        Dim sqlTexto As String = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.DiasTemposLectivo.Schema).BuildSqlStatement()
        sqlTexto += " Where " & DALENSINOBASICO.DiasTemposLectivo.Columns.Fk_Turma & " =  @idTurma AND " & sUtil.SQLIsBetweenParam("convert(datetime," & DALENSINOBASICO.DiasTemposLectivo.Columns.DiaDoAno & ",105)", "dia", "dia")

        Dim dtResult As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto,
                                                SQL.Parameter(Of Int32)("idTurma", idTurma),
                                                SQL.Parameter(Of Date)("dia", dia.Date))

        dtResult.UnNullify()
        For Each drSumario As DataRow In dtResult.Rows
            lAtividades.Add(New DTOAtividadePlanificacao(drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.Pk_DiasTemposLectivos, 0),
                                                         drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.Actividades),
                                drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.HoraInicio),
                                drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.HoraTermo),
                                drSumario.Try(DALENSINOBASICO.DiasTemposLectivo.Columns.Fk_Sumario, 0)))
        Next

        Return lAtividades

    End Function


#End Region

#Region "save"

    ''' <summary>
    ''' Find-or-create for a class's slot row on a day, returning its key. Times are compared as
    ''' exact strings, so "9:00" and "09:00" are different slots and the second call would create a
    ''' new row.
    ''' </summary>
    Public Function CreateDiasTempos(ByVal dia As Date,
                                      ByVal horainicio As String,
                                      ByVal horaTermo As String,
                                      ByVal idTurma As Int32) As Int32

        Dim idDiasTempos As Int32 = 0
        Dim sqlTexto As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.DiasTemposLectivo.Columns.Pk_DiasTemposLectivos).From(DALENSINOBASICO.DiasTemposLectivo.Schema).BuildSqlStatement()
        sqlTexto += " Where " & DALENSINOBASICO.DiasTemposLectivo.Columns.Fk_Turma & " =  @idTurma AND " & sUtil.SQLIsBetweenParam("convert(datetime," & DALENSINOBASICO.DiasTemposLectivo.Columns.DiaDoAno & ",105)", "dia", "dia") & " AND " & DALENSINOBASICO.DiasTemposLectivo.Columns.HoraInicio & " = @horainicio AND " & DALENSINOBASICO.DiasTemposLectivo.Columns.HoraTermo & " = @horaTermo"

        Dim dtResult As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto,
                                                SQL.Parameter(Of Int32)("idTurma", idTurma),
                                                SQL.Parameter(Of Date)("dia", dia.Date),
                                                SQL.Parameter(Of String)("horainicio", horainicio),
                                                SQL.Parameter(Of String)("horaTermo", horaTermo))

        ' A result of 0 is taken as "no such slot".
        idDiasTempos = dtResult.FirstCell(Of Int32)(0)

        If idDiasTempos = 0 Then
            ' Key 0, empty activity text and summary 0 make SaveDiasTempos insert a fresh, blank
            ' slot.
            Dim dtoSumario As New DTOAtividadePlanificacao(idDiasTempos, "", horainicio, horaTermo, 0)

            Return SaveDiasTempos(dtoSumario, idTurma, dia)
        Else
            Return idDiasTempos
        End If


    End Function

    ''' <summary>
    ''' Upserts a slot row. Key 0 starts a new record, any other key loads the existing one, and
    ''' every field is then overwritten from the DTO. The key read after Save is what resource links
    ''' use as Fk_DiasTemposLectivos.
    ''' </summary>
    Public Function SaveDiasTempos(ByVal planificacao As DTOAtividadePlanificacao, idTurma As Int32, ByVal dia As Date) As Int32

        Dim oDiasTempos As New DALENSINOBASICO.DiasTemposLectivo(planificacao.IdDiasTemposLectivos)
        oDiasTempos.Actividades = planificacao.Texto
        oDiasTempos.HoraInicio = planificacao.HoraInicio
        oDiasTempos.HoraTermo = planificacao.HoraTermo
        ' Stored as zero-padded day-month-year text so that CONVERT style 105 in the read queries
        ' can parse it.
        oDiasTempos.DiaDoAno = dia.To_ddmmyyyy_ZeroPadded
        oDiasTempos.Fk_Sumario = planificacao.IDSumario
        oDiasTempos.Fk_Turma = idTurma

        oDiasTempos.Save()

        Return oDiasTempos.Pk_DiasTemposLectivos

    End Function

    ''' <summary>
    ''' Upserts each resource link; IdRecursoDia 0 inserts. IdDiasTemposLectivos should already hold
    ''' a saved slot key, such as one returned by CreateDiasTempos.
    ''' </summary>
    Public Sub SaveRecursosPorTempoLectivo(ByVal l As List(Of DTORecursoPlanificacao))
        For Each rec As DTORecursoPlanificacao In l
            Dim oRec As New DALENSINOBASICO.RecursosDiasTempo(rec.IdRecursoDia)
            oRec.Fk_Recurso = rec.IdRecurso
            oRec.Fk_DiasTemposLectivos = rec.IdDiasTemposLectivos
            oRec.Save()
        Next
    End Sub

    ''' <summary>
    ''' Only inserts. For an existing weekly key the fields are assigned but nothing is saved, so
    ''' changed times or days of existing rows are not persisted.
    ''' </summary>
    Private Sub SavePlanificacaSemanal(ByVal planificacao As DTODescritorePlanificacao, idTurma As Int32)

        Dim oPlanSemanal As New DALENSINOBASICO.PlanificacaoSemanal(planificacao.IdPlanificacaoSemanal)
        oPlanSemanal.Fk_PlanificacaoMensal = planificacao.IdPlanificacaoMensal
        oPlanSemanal.Fk_Turma = idTurma
        oPlanSemanal.HoraInicio = planificacao.HoraInicio
        oPlanSemanal.HoraTermo = planificacao.HoraTermo
        oPlanSemanal.DiaDoAno = planificacao.Dia.To_ddmmyyyy_ZeroPadded

        ' Restricting the save to new records means passing back already-scheduled DTOs (non-zero
        ' key) writes nothing.
        If oPlanSemanal.IsNew Then
            oPlanSemanal.Save()
        End If

    End Sub

    Public Sub SavePlanificacoesSemanais(ByVal planificacoes As List(Of DTODescritorePlanificacao), idTurma As Int32)
        For Each plan As DTODescritorePlanificacao In planificacoes
            SavePlanificacaSemanal(plan, idTurma)
        Next
    End Sub

#End Region

#Region "delete"
    ''' <summary>
    ''' Deletes by weekly key. Entries from GetListPlanificacaoDoMes carry key 0 and so refer to no
    ''' stored row.
    ''' </summary>
    Public Sub DeletePlanificacoesSemanais(ByVal planificacoes As List(Of DTODescritorePlanificacao))
        For Each plan As DTODescritorePlanificacao In planificacoes
            DALENSINOBASICO.PlanificacaoSemanal.Delete(plan.IdPlanificacaoSemanal)
        Next
    End Sub
#End Region

End Class
End Namespace
