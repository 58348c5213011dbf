' Manages which teachers are assigned to a class's subject offerings and the weekly teaching-load
' records tied to those assignments. It also looks up a subject's active teacher in a class and
' deletes a student behaviour record. GravaProfessorDisciplina saves OfertaProfessor rows first,
' optionally copying the same teacher onto the class's other offerings. It then creates
' ProfessorCargaHorarium rows whose hours come from OfertaCurricular.CargaHorariaSemanal.
' DaRegistoCargaHorariaDocente builds a per-teacher view of those load rows for one school year,
' and GravaRegistoCargaHorariaDocente writes edited rows from that view back. Reads use SubSonic
' queries, and writes are collected and batch-saved.
Imports i9.ExcelManager
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.String
Imports MilaLia.Core.Extensions.DateTime
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout


#Region " GravaProfessorDisciplina "

    ''' <summary>
    ''' Grava um novo registo de ProfessorDaDisciplina
    ''' </summary>
    ''' <param name="idTurma"></param>
    ''' <param name="listaP">Lista de objetos com as disciplinas e os respetivos professores a gravar</param>
    ''' <param name="insereTodasDisciplinas">Indica se todas as outras disciplinas a distribuir dessa turma, criadas em regime de semestralidade, devem ter o mesmo professor</param>
    ''' <historial></historial>    
    Public Sub GravaProfessorDisciplina(ByVal idTurma As Integer, ByVal listaP As List(Of DTOProfessoresDaDisciplina), ByVal insereTodasDisciplinas As Boolean, ByVal idDisciplina As Integer, ByVal user As String)
        ' Rows for the submitted entries and rows copied onto the class's other offerings are kept
        ' in separate collections, though both are saved with the same user before any load rows
        ' are built.
        Dim listaGravar As New OfertaProfessorCollection
        Dim listaGravarTodasAsDisciplinas As New OfertaProfessorCollection

        ' These lists drive the IN filters of the two load queries below. Only the submitted
        ' entries add teachers, but offerings found for copying also add their turno and
        ' curricular ids.
        Dim arrayFK_Prof As New List(Of Integer)
        Dim arrayOfertaTurno As New List(Of Integer)
        Dim arrayOfertaCurricular As New List(Of Integer)

        ' Caps the user name at 50 characters for the batch saves, so a 60-character name is
        ' stored as its first 50.
        Dim U As String = Left(user, 50)

        For Each p In listaP
            ' Built from the entry's PK_OfertaProfessor, so an entry that carries an existing key
            ' saves onto that record.
            Dim opGravar As New OfertaProfessor(p.PK_OfertaProfessor)
            opGravar.Fk_OfertaTurno = p.FK_OfertaTurno
            opGravar.Fk_Professor = p.FK_Professor
            opGravar.Inicio = p.Inicio
            opGravar.Fim = p.Fim
            opGravar.Activo = p.Activo
            ' A substitution reason is set only when the entry points to a substituted assignment
            ' with a positive id. Fk_Motivo must then have a value, because reading .Value on an
            ' empty Nullable throws.
            If p.Fk_OfertaProfessorSubstituido.HasValue AndAlso p.Fk_OfertaProfessorSubstituido > 0 Then
                opGravar.Fk_MotivoSubstituicao = p.Fk_Motivo.Value
            End If

            listaGravar.Add(opGravar)

            ' Copying the teacher to other subjects happens only for active entries when the
            ' caller asks for it.
            If insereTodasDisciplinas = True AndAlso p.Activo = True Then
                ' Grouping by turno, class and curricular offering yields one row per distinct
                ' turno. It covers the class's other offerings whose weekly load is not zero and
                ' excludes the entry's own offering.
                Dim qOfTurnos As DataTable = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate() {
                    New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno", AggregateFunction.GroupBy),
                    New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                    New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy)
                }).From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(OfertaCurricular.Columns.Pk_OfertaCurricular).IsNotEqualTo(p.FK_OfertaCurricular) _
                .And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0) _
                .ExecuteDataSet().Tables(0)


                For Each dr As DataRow In qOfTurnos.Rows
                    ' A new record without a key, so every copied assignment is inserted and
                    ' always saved as active, whatever the entry's own flag.
                    Dim opGravarOutrasDis As New OfertaProfessor
                    opGravarOutrasDis.Fk_OfertaTurno = dr("PKOfertaTurno")
                    opGravarOutrasDis.Fk_Professor = p.FK_Professor
                    opGravarOutrasDis.Inicio = p.Inicio
                    opGravarOutrasDis.Fim = p.Fim
                    opGravarOutrasDis.Activo = True
                    If p.Fk_OfertaProfessorSubstituido.HasValue AndAlso p.Fk_OfertaProfessorSubstituido > 0 Then
                        opGravarOutrasDis.Fk_MotivoSubstituicao = p.Fk_Motivo.Value
                    End If

                    listaGravarTodasAsDisciplinas.Add(opGravarOutrasDis)
                    arrayOfertaTurno.Add(opGravarOutrasDis.Fk_OfertaTurno)
                    ' Falls back to 0 when the column is missing or null, which simply matches no
                    ' curricular offering in the load lookup.
                    arrayOfertaCurricular.Add(dr.Try("Pk_OfertaCurricular", 0))
                Next
            End If
            arrayOfertaTurno.Add(p.FK_OfertaTurno)
            arrayFK_Prof.Add(p.FK_Professor)
            arrayOfertaCurricular.Add(p.FK_OfertaCurricular)
        Next
        ' Assignments are saved before the load rows, and the load step below does not depend on
        ' the ids these saves produce.
        listaGravar.BatchSave(U)
        listaGravarTodasAsDisciplinas.BatchSave(U)

        '-------DAQUI PARA  BAIXO É PARA GRAVAÇÃO DAS CARGAS HORÁRIAS POR DISCIPLINA PARA OS PROFESSORES
        Dim dtGetCargasDis As DataTable = InovarDal.DALENSINOBASICO.DB.Select(
                        OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                        OfertaCurricular.Columns.CargaHorariaSemanal & " CargaHorariaSemanal"
                    ).From(OfertaCurricular.Schema) _
                     .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(arrayOfertaCurricular).ExecuteDataSet().Tables(0)
        ' Fetches load rows that already exist for these turnos and teachers in this class and
        ' discipline. Because the discipline is fixed to idDisciplina, only the submitted subject
        ' can match.
        Dim dtGetCargasProfDis As DataTable = InovarDal.DALENSINOBASICO.DB.Select(
                        ProfessorCargaHorarium.Columns.Fk_OfertaTurno,
                        ProfessorCargaHorarium.Columns.Fk_Professor,
                        ProfessorCargaHorarium.Columns.Fk_Turma,
                        ProfessorCargaHorarium.Columns.Fk_Disciplina
                        ).From(ProfessorCargaHorarium.Schema) _
                        .Where(ProfessorCargaHorarium.Columns.Fk_OfertaTurno).In(arrayOfertaTurno) _
                        .And(ProfessorCargaHorarium.Columns.Fk_Professor).In(arrayFK_Prof) _
                       .And(ProfessorCargaHorarium.Columns.Fk_Turma).IsEqualTo(idTurma) _
                         .And(ProfessorCargaHorarium.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                       .ExecuteDataSet().Tables(0)
        Dim colecaoProfCargaHoraria As New ProfessorCargaHorariumCollection
        For Each p In listaP
            ' A DataTable.Select filter of four "column = value" conditions joined by AND, which
            ' finds an existing load row for exactly this turno, teacher, class and discipline.
            Dim campoComparar As String = ProfessorCargaHorarium.Columns.Fk_OfertaTurno & " = " & p.FK_OfertaTurno & " AND " & ProfessorCargaHorarium.Columns.Fk_Professor & " = " & p.FK_Professor & " AND " & ProfessorCargaHorarium.Columns.Fk_Turma & " = " & idTurma & " AND " & ProfessorCargaHorarium.Columns.Fk_Disciplina & " = " & idDisciplina
            Dim drs As DataRow() = dtGetCargasProfDis.Select(campoComparar)
            ' When such a row exists, nothing is added for this entry. That includes the copies
            ' for other subjects, so no existing load is overwritten or duplicated.
            If drs.Count() > 0 Then
            Else

                Dim newPCH As New ProfessorCargaHorarium
                Dim num As Integer = 0
                ' Curricular keys are unique, so at most one row matches. The loop keeps its
                ' weekly load, and the load stays 0 when the offering was not fetched.
                Dim cargaHoraria As DataRow() = dtGetCargasDis.Select("Pk_OfertaCurricular = " & p.FK_OfertaCurricular)
                For Each pch In cargaHoraria
                    num = pch("CargaHorariaSemanal")

                Next


                newPCH.CargaHoraria = num
                ' The submitted discipline id is used as given and is not checked against the
                ' entry's curricular offering.
                newPCH.Fk_Disciplina = idDisciplina
                newPCH.Fk_OfertaTurno = p.FK_OfertaTurno
                newPCH.Fk_Professor = p.FK_Professor
                newPCH.Fk_Turma = idTurma
                colecaoProfCargaHoraria.Add(newPCH)
                ' Like the assignments above, this applies only to active entries.
                If insereTodasDisciplinas AndAlso p.Activo = True Then

                    ' DISTINCT applies to the whole column list. Unlike the assignment query
                    ' above, this one does not exclude offerings with zero weekly load, and it
                    ' adds the discipline through MatrizCurricular.
                    Dim qOfTurnos As DataTable = InovarDal.DALENSINOBASICO.DB.Select(
            "DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
            OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
            MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina"
        ).From(OfertaCurricular.Schema) _
        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                                               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                                               .And(OfertaCurricular.Columns.Pk_OfertaCurricular).IsNotEqualTo(p.FK_OfertaCurricular) _
                           .ExecuteDataSet().Tables(0)

                    For Each dr As DataRow In qOfTurnos.Rows
                        Dim newPCHOutrasDis As New ProfessorCargaHorarium
                        Dim numOutras As Integer = 0
                        ' dtGetCargasDis only holds offerings gathered above, which excluded
                        ' zero-load ones. An offering with zero load therefore finds no row here
                        ' and keeps 0, the same value it has in the database.
                        Dim cargaHorariaOutras As DataRow() = dtGetCargasDis.Select("Pk_OfertaCurricular = " & dr.Try("Pk_OfertaCurricular", 0))
                        For Each pch In cargaHorariaOutras
                            numOutras = pch("CargaHorariaSemanal")
                        Next
                        newPCHOutrasDis.CargaHoraria = numOutras
                        ' Each copied load row takes its own discipline from the curriculum matrix
                        ' rather than idDisciplina.
                        newPCHOutrasDis.Fk_Disciplina = dr.Try("Fk_Disciplina", 0)
                        newPCHOutrasDis.Fk_OfertaTurno = dr.Try("Pk_OfertaTurno", 0)
                        newPCHOutrasDis.Fk_Professor = p.FK_Professor
                        newPCHOutrasDis.Fk_Turma = idTurma
                        colecaoProfCargaHoraria.Add(newPCHOutrasDis)
                    Next
                End If
            End If
        Next
        ' All new load rows from every entry are inserted in one batch at the end.
        colecaoProfCargaHoraria.BatchSave(U)
    End Sub


#End Region


#Region " DaIDProfessor "

    ''' <summary>
    ''' Retorna o ID do Professor de uma dada disciplina numa dada turma
    ''' </summary>
    ''' <param name="idTurma"></param>
    ''' <param name="idDisciplina"></param>
    ''' <historial></historial>    
    Public Function DaIDProfessor(ByVal idTurma As Integer, ByVal idDisciplina As Integer) As Integer
        ' Follows assignment → turno → curricular offering → matrix to reach the discipline, and
        ' keeps only assignments whose Activo is not 0.
        Dim dataTableOferta As DataSet = InovarDal.DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Fk_Professor).From(OfertaProfessor.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
        .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
        .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
        .ExecuteDataSet()

        ' Returns 0 when the subject has no active teacher in the class. With several active
        ' assignments, the first returned row wins, and the query sets no ordering.
        If dataTableOferta.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            Return dataTableOferta.Tables(0).Rows(0)(0)
        End If
    End Function
#End Region


#Region "ApagaComportamentoAluno"

    ''' <summary>
    ''' Apaga o comportamento de um Aluno
    ''' </summary>
    ''' <param name="pkMatriculaComportamentoAluno"></param>
    ''' <remarks></remarks>
    ''' <historial>
    ''' </historial>
    Public Sub ApagaComportamentoAluno(ByVal pkMatriculaComportamentoAluno As Integer, user As String, ip As String)
        ' The log entry is written before the delete, while the record can still be loaded by its
        ' key for logging.
        Dim log As New LogService(user, ip)
        log.SetLog(Of MatriculaComportamentoAluno)("029D9311-A9E2-4F21-A0FA-732CDAA392CE", New MatriculaComportamentoAluno(pkMatriculaComportamentoAluno))
        ActiveRecord(Of MatriculaComportamentoAluno).Delete(pkMatriculaComportamentoAluno)

    End Sub
#End Region

#Region "GravaRegistoCargaHorariaDocente"
    ''' <summary>
    ''' Grava o registo da tabela da carga horária de um docente
    ''' </summary>
    ''' <param name="lista">Lista dos registos da carga horária do docente</param>
    ''' <remarks></remarks>
    ''' <historial>
    ''' </historial>
    Public Sub GravaRegistoCargaHorariaDocente(lista As List(Of DTOCargaHorariaDocentes))
        ' Records are rebuilt from the DTO's PK_CargaHorariaProfessor, so rows already stored are
        ' updated with the edited values and the rest are added, all in a single batch.
        Dim colecaoProfCargaHoraria As New ProfessorCargaHorariumCollection
        For Each registoCH In lista
            Dim pProfCH As New ProfessorCargaHorarium(registoCH.PK_CargaHorariaProfessor)
            pProfCH.Fk_Professor = registoCH.FK_Professor
            pProfCH.Fk_Turma = registoCH.FK_Turma
            pProfCH.Fk_Disciplina = registoCH.FK_Disciplina
            pProfCH.Fk_OfertaTurno = registoCH.FK_OfertaTurno
            pProfCH.CargaHoraria = registoCH.Carga_Horaria

            colecaoProfCargaHoraria.Add(pProfCH)
        Next
        ' Unlike the batch saves in GravaProfessorDisciplina, this one passes no user name.
        colecaoProfCargaHoraria.BatchSave()
    End Sub

    ''' <summary>
    ''' Retorna a lista com os registos da tabela da carga horária de um determinado docente
    ''' </summary>
    ''' <param name="pkProfessor">ProfessorID</param>
    ''' <param name="anoLectivo">Ano Lectivo</param>
    ''' <remarks></remarks>
    ''' <historial>
    ''' </historial>
    Public Function DaRegistoCargaHorariaDocente(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTOCargaHorariaDocentes)
        ' One DTO is produced per distinct class, turno and discipline row that the teacher has in
        ' the year, whether or not a load row is stored for it.
        Dim lista As New List(Of DTOCargaHorariaDocentes)


        ' Obter todas as disciplinas que o professor está a dar
        Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate() {
                              New Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy),
                              New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                              New Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", AggregateFunction.GroupBy),
                              New Aggregate(Turma.Fk_EscolaColumn, "Fk_Escola", AggregateFunction.GroupBy),
                              New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy),
                              New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                              New Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                              New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                              New Aggregate(OfertaProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                              New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)
                          }).From(Disciplina.Schema) _
                                   .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                   .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                   .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                   .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                   .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                   .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                   .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                   .OrderAsc(Turma.Columns.Fk_Ano, Turma.Columns.Designacao) _
                                   .ExecuteDataSet().Tables(0)

        ' These distinct id lists only narrow the load query. Their IN filters are combined
        ' independently, so the result can contain combinations that are not the teacher's. The
        ' composite key below selects the exact match.
        Dim listaDisciplinas As List(Of Integer) = dtDisciplinas.Distinct("Pk_Disciplina")
        Dim listaTurmas As List(Of Integer) = dtDisciplinas.Distinct("Pk_Turma")
        Dim listaOfertaTurno As List(Of Integer) = dtDisciplinas.Distinct("Pk_OfertaTurno")

        ' Buscar as CargasHorarias das disciplinas de uma turma para um docente que estão inseridas para um ano lectivo
        Dim colecaoProfCargaExistente As ProfessorCargaHorariumCollection = InovarDal.DALENSINOBASICO.DB.Select().From(ProfessorCargaHorarium.Schema) _
            .Where(ProfessorCargaHorarium.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
            .And(ProfessorCargaHorarium.Columns.Fk_Disciplina).In(listaDisciplinas) _
            .And(ProfessorCargaHorarium.Columns.Fk_Turma).In(listaTurmas) _
            .And(ProfessorCargaHorarium.Columns.Fk_OfertaTurno).In(listaOfertaTurno) _
            .ExecuteAsCollection(Of ProfessorCargaHorariumCollection)()

        ' Juntar as CargasHorarias num dicionário para consulta mais eficiente
        Dim registoCH As New Dictionary(Of String, ProfessorCargaHorarium)
        ' The key joins professor, discipline, class and turno with "|". For example, 7, 5, 3 and
        ' 12 give "7|5|3|12", the same form built for each row further down.
        For Each reg As ProfessorCargaHorarium In colecaoProfCargaExistente
            registoCH(reg.Fk_Professor & "|" & reg.Fk_Disciplina & "|" & reg.Fk_Turma & "|" & reg.Fk_OfertaTurno) = reg
        Next


        ' Adicionar o ID das Escolas Pai ás Escolas Agrupadas
        Dim listaEscolas As List(Of Integer) = dtDisciplinas.Distinct("Fk_Escola")
        ' School names come from a separate database. Only the schools of the teacher's classes
        ' are fetched, indexed by primary key.
        Dim colEscolas As EscolasAgrupamentoCollection = InovarDal.DALIDENT.DB.Select().From(EscolasAgrupamento.Schema) _
                                                            .Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(listaEscolas) _
                                                            .ExecuteAsCollection(Of EscolasAgrupamentoCollection)()
        Dim escolasIds As Dictionary(Of Integer, EscolasAgrupamento) = colEscolas.ToDictionary(Function(x) x.Pk_EscolaAgrupamento)
        Dim turmaService As New TurmaService

        ' Extrair a informação para as respetivas estruturas
        For Each dr As DataRow In dtDisciplinas.Rows
            ' Defaults used when a row has no matching school or stored load: an empty school
            ' name, load id 0 and value 0, so the screen shows an unsaved zero load.
            Dim nomeAgrupamento As String = ""
            Dim pk_CH As Integer = 0
            Dim valorCH As Integer = 0
            Dim nomeTurma As String = dr("Designacao")
            Dim pk_turma As Integer = dr("Pk_Turma")
            Dim fk_Escola As Integer = dr("Fk_Escola")
            ' The year's display name comes from UtilService using the class's Fk_Ano.
            Dim nomeAno As String = UtilService.DaDesignacaoAno(dr("Fk_Ano"))

            If escolasIds.ContainsKey(fk_Escola) Then
                nomeAgrupamento = escolasIds(fk_Escola).NomeEscola
            End If
            Dim nomeDisciplina As String = dr("NomeExtenso")
            ' Only disciplines that TurmaService reports as split into turnos get the turno number
            ' appended, so turno 2 of a subject shows as "Name (T2)".
            If turmaService.VerificaDisciplinaTemTurno(dr("Pk_OfertaTurno")) Then
                nomeDisciplina += " (T" & CStr(dr("Numero")) & ")"
            End If
            Dim pk_disciplina As Integer = dr("Pk_Disciplina")
            Dim pk_OfertaTurno As Integer = dr("Pk_OfertaTurno")

            Dim chave As String = pkProfessor & "|" & pk_disciplina & "|" & pk_turma & "|" & pk_OfertaTurno

            ' When a stored load exists, its key and hours are returned, letting
            ' GravaRegistoCargaHorariaDocente update that row instead of inserting a new one.
            If registoCH.ContainsKey(chave) Then
                pk_CH = registoCH(chave).Pk_ProfessorCargaHoraria
                valorCH = registoCH(chave).CargaHoraria
            End If

            lista.Add(New DTOCargaHorariaDocentes(pk_CH, pk_turma, pk_disciplina, pk_OfertaTurno, pkProfessor, nomeAno, nomeTurma, nomeAgrupamento, nomeDisciplina, valorCH))
        Next

        ' The order follows the query, sorted by year and then class name.
        Return lista
    End Function


#End Region


End Class
End Namespace
