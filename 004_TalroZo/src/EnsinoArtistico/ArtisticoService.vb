' Archives and deletes group lesson summaries, and loads them for a schedule slot or a date range.
' Summaries are matched on the summary date, start time, discipline and group-schedule key. When
' no row matches, both single-slot loaders return a placeholder DTO with key 0, so callers always
' get a summary to fill in. Each loaded DTO then gets its professor list from
' ProfessorPresenteSumario. Deletion saves the archive copies before any rows are removed.
Imports InovarDal
Imports InovarDal.DALENSINOARTISTICO
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALGLOBAL
Imports InovarDal.DALIDENT
Imports InovarDal.DALUTILIZADOR
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared.Utils.Time
Imports TalroZo.EnsinoBasico
Imports SubSonic
Imports System.Data.SqlClient
Imports TalroZo.API
Imports DTOTurmas = TalroZo.DALDTOs.DTOTurmas
Imports DTOsTimeLineEvent = TalroZo.DALDTOs.DTOsTimeLineEvent
Imports DTOAlunos = TalroZo.DALDTOs.DTOAlunos


Namespace EnsinoArtistico
    Partial Public Class ArtisticoService

        ''' <summary>
        ''' Deletes every summary in lSumarios. For each DTO it first removes the absences tied to
        ''' that summary and writes a log entry. It then builds a SumarioApagado copy and collects
        ''' the summary key. After the loop it saves all copies, then deletes documents, the summary
        ''' rows, their blocks and their present-professor rows by the collected keys. The deletes
        ''' go through three data providers as separate statements, so a failure part-way leaves the
        ''' earlier deletes applied.
        ''' </summary>
        Public Sub ApagaSumarioGrupo(lSumarios As List(Of DALDTOs.DTOSumarios), utilizador As String, ip As String)
            Dim fs As New TalroZo.EnsinoBasico.FaltasServiceNovoLayout
            Dim listaSumariosApagados As New List(Of Integer)
            Dim sumariosApagados As New SumarioApagadoCollection
            Dim serviceLogs As New EnsinoBasico.LogService(utilizador, ip)

            For Each DTO As DALDTOs.DTOSumarios In lSumarios
                ' Absences are removed per summary while its key still exists, before the summary
                ' row is deleted after the loop.
                fs.ApagaFaltaSumario(DTO.PK_ProfessorSumario, utilizador, ip)
                listaSumariosApagados.Add(DTO.PK_ProfessorSumario)
                ' Logs the whole DTO under a fixed event identifier, so the log holds the summary
                ' as it was before deletion.
                serviceLogs.SetLog("BCC8B239-EAAB-437A-B32B-42096FC0FAD5", DTO)
                Dim apagado As New SumarioApagado
                apagado.DataGravacao = DTO.DataGravacao
                apagado.DataSumario = DTO.DataSumario
                apagado.DescricaoSumario = DTO.DescricaoSumario
                apagado.Fk_Disciplina = DTO.FK_Disciplina
                apagado.Fk_DisciplinaQueFoiSubstituida = DTO.FK_DisciplinaQueFoiSubstituida
                apagado.Fk_OfertaTurno = DTO.FK_OfertaTurno
                apagado.Fk_OfertaTurnoDiscSubstituida = DTO.FK_OfertaTurnoDiscSubstituida
                apagado.Fk_Professor = DTO.FK_Professor
                apagado.Fk_ProfessorQueFoiSubstituido = DTO.FK_ProfessorQueFoiSubstituido
                ' The deleted summary's own primary key is stored in the archive's foreign key,
                ' which is the only link back to the removed row.
                apagado.Fk_ProfessorSumario = DTO.PK_ProfessorSumario
                apagado.MateriaDaDisciplina = DTO.MateriaDaDisciplina
                apagado.SumarioAulasConjuntas = DTO.SumarioAulasConjuntas
                apagado.HoraInicio = DTO.HoraInicio
                apagado.HoraTermo = DTO.HoraTermo
                apagado.Fk_HorarioAlunosDisciplinaProfessor = DTO.FK_HorarioAlunosDisciplinaProfessor
                apagado.ListaAlunos = DTO.ListaAlunos
                sumariosApagados.Add(apagado)
            Next
            ' The copies are saved in one batch before any delete runs, so a summary is archived
            ' even if a later delete fails.
            sumariosApagados.BatchSave()

            ' Every delete filters on the same key list. Documents, blocks and present professors
            ' match on their foreign key, and the summary itself matches on its primary key.
            DALIMAGENS.DB.Delete().From(DALIMAGENS.DocumentosSumario.Schema).Where(DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario).In(listaSumariosApagados).Execute()
            DALIDENT.DB.Delete().From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.Pk_ProfessorSumario).In(listaSumariosApagados).Execute()
            DALENSINOBASICO.DB.Delete().From(ProfessorSumarioBloco.Schema).Where(ProfessorSumarioBloco.Columns.Fk_ProfessorSumario).In(listaSumariosApagados).Execute()
            DALIDENT.DB.Delete().From(ProfessorPresenteSumario.Schema).Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(listaSumariosApagados).Execute()
        End Sub
        ''' <summary>
        ''' Returns all summaries that match the slot's date, start time, discipline and
        ''' group-schedule key. FK_Professor and horaTermo are not part of the filter and only serve
        ''' as defaults. With no match, the list holds one placeholder: key 0, empty description,
        ''' DataGravacao = Now and MateriaDaDisciplina = True.
        ''' </summary>
        Public Function Get_SumariosGrupo(FK_Professor As Integer, FK_Disciplina As Integer, FK_HorarioAlunosDisciplinaProfessor As Integer, Dia As DateTime, ByVal HoraInicio As String, horaTermo As String) As List(Of DALDTOs.DTOSumarios)
            Dim _UtilService As New TalroZo.GLOBAL_.UtilService
            Dim sumariosCount As New TalroZo.EnsinoBasico.Vocacional.SumarioService.Contagem
            Dim DTOs As New List(Of DALDTOs.DTOSumarios)

            ' Column names are concatenated into the SQL text, but every value goes in as a
            ' parameter. The date comparison is built by SQLDateEqual against @Dia.
            Dim squery As String = DALENSINOBASICO.DB.Select.From(ProfessorSumario.Schema).BuildSqlStatement() & " WHERE " & _UtilService.SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@Dia") & " AND " & ProfessorSumario.Columns.HoraInicio & " = @HoraInicio" _
                  & " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @FK_Disciplina" _
                  & " AND " & ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor & " = @FK_HorarioAlunosDisciplinaProfessor"
            ' Dia.Date drops the time part, so 2024-03-05 14:30 is sent as midnight of that day.
            Dim p1 As SqlParameter = SQL.Parameter(Of DateTime)("Dia", Dia.Date)
            Dim p2 As SqlParameter = SQL.Parameter(Of String)("HoraInicio", HoraInicio)
            Dim p3 As SqlParameter = SQL.Parameter(Of Integer)("FK_Disciplina", FK_Disciplina)
            Dim p4 As SqlParameter = SQL.Parameter(Of Integer)("FK_HorarioAlunosDisciplinaProfessor", FK_HorarioAlunosDisciplinaProfessor)
            Using data As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.AULAS, squery, p1, p2, p3, p4)
                If data.Rows.Count = 0 Then
                    ' Placeholder for a slot with no saved summary. The 21st argument carries the
                    ' group-schedule key, followed by a trailing 0.
                    DTOs.Add(New TalroZo.DALDTOs.DTOSumarios(0, FK_Professor, Dia, 0, FK_Disciplina, "", Now, 0, True, 0, 0, 0, "", HoraInicio, horaTermo, 0, 0, 0, 0, 0, FK_HorarioAlunosDisciplinaProfessor, 0))
                Else
                    For Each rowResult As DataRow In data.Rows
                        ' DataRows.Try returns the given default when the column can't be read, so
                        ' missing values fall back to the caller's arguments or to 0, "" and Now.
                        Dim pk As Integer = DataRows.Try(rowResult, ProfessorSumario.Columns.Pk_ProfessorSumario, 0)
                        ' Arguments are positional. Here the group-schedule key is the 21st of 22,
                        ' while Get_SumarioAlunosGrupo passes it as the 22nd, so check the
                        ' constructor before editing either call.
                        Dim DTO As New TalroZo.DALDTOs.DTOSumarios(
                            pk,
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Professor, FK_Professor),
                            DataRows.Try(Of Date)(rowResult, ProfessorSumario.Columns.DataSumario, Dia),
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Turma, 0),
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Disciplina, FK_Disciplina),
                            DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.DescricaoSumario, ""),
                            DataRows.Try(Of DateTime)(rowResult, ProfessorSumario.Columns.DataGravacao, Now),
                            0, DataRows.Try(Of Boolean)(rowResult, ProfessorSumario.Columns.MateriaDaDisciplina, True),
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido, 0),
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida, 0),
                            DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida, 0),
                            DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.SumarioAulasConjuntas, ""),
                            DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.HoraInicio, HoraInicio),
                            DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.HoraTermo, horaTermo),
                            0, DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0), 0, 0, 0, DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor, FK_HorarioAlunosDisciplinaProfessor), 0)
                        ' One extra query per row loads the professors recorded for this summary.
                        ' The column alias FK_Professor is the name DataTables.Distinct uses to
                        ' collapse repeated professors.
                        Using dt As DataTable = DALENSINOBASICO.DB.Select(ProfessorPresenteSumario.Columns.Fk_Professor & " FK_Professor").From(ProfessorPresenteSumario.Schema).Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).IsEqualTo(DTO.PK_ProfessorSumario).ExecuteDataSet().Tables(0)
                            DTO.FKs_Professor = DataTables.Distinct(dt, "FK_Professor")
                        End Using
                        DTOs.Add(DTO)
                    Next
                End If
            End Using

            Return DTOs
        End Function
        ''' <summary>
        ''' Loads the Horario row by scheduleID and passes its professor, discipline, group key, day
        ''' and times to Get_SumarioAlunosGrupo.
        ''' </summary>
        Public Function ListaSumarioGrupoAlunos(scheduleID As Integer) As DALDTOs.DTOSumarios
            Dim schedule As New Horario(scheduleID)
            Dim professorSumarioService As New EnsinoBasico.SumariosService
            Return Get_SumarioAlunosGrupo(schedule.Fk_Professor, schedule.Fk_Disciplina, schedule.Fk_HorarioAlunosDisciplinaProfessor, schedule.Dia, schedule.HoraInicio, schedule.HoraTermo)
        End Function
        ''' <summary>
        ''' Uses the same filter as Get_SumarioAlunosGrupo's sibling Get_SumariosGrupo, but returns
        ''' a single DTO rather than a list.
        ''' </summary>
        Public Function Get_SumarioAlunosGrupo(FK_Professor As Integer, FK_Disciplina As Integer, FK_HorarioAlunosDisciplinaProfessor As Integer, Dia As DateTime, ByVal HoraInicio As String, horaTermo As String) As DALDTOs.DTOSumarios
            Dim _UtilService As New TalroZo.GLOBAL_.UtilService
            Dim sumariosCount As New TalroZo.EnsinoBasico.Vocacional.SumarioService.Contagem

            Dim squery As String = DALENSINOBASICO.DB.Select.From(ProfessorSumario.Schema).BuildSqlStatement() & " WHERE " & _UtilService.SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@Dia") & " AND " & ProfessorSumario.Columns.HoraInicio & " = @HoraInicio" _
                  & " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @FK_Disciplina" _
                  & " AND " & ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor & " = @FK_HorarioAlunosDisciplinaProfessor"
            Dim p1 As SqlParameter = SQL.Parameter(Of DateTime)("Dia", Dia.Date)
            Dim p2 As SqlParameter = SQL.Parameter(Of String)("HoraInicio", HoraInicio)
            Dim p3 As SqlParameter = SQL.Parameter(Of Integer)("FK_Disciplina", FK_Disciplina)
            Dim p4 As SqlParameter = SQL.Parameter(Of Integer)("FK_HorarioAlunosDisciplinaProfessor", FK_HorarioAlunosDisciplinaProfessor)
            Using data As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.AULAS, squery, p1, p2, p3, p4)
                If data.Rows.Count = 0 Then
                    ' In this placeholder the group-schedule key is the last of 22 arguments, one
                    ' position later than in Get_SumariosGrupo.
                    Return New TalroZo.DALDTOs.DTOSumarios(0, FK_Professor, Dia, 0, FK_Disciplina, "", Now, 0, True, 0, 0, 0, "", HoraInicio, horaTermo, 0, 0, 0, 0, 0, 0, FK_HorarioAlunosDisciplinaProfessor)
                Else
                    ' Only the first matching row is used. The query has no ORDER BY, so if
                    ' several summaries match, which one is returned depends on the database.
                    Dim rowResult As DataRow = data.Rows(0)
                    Dim pk As Integer = DataRows.Try(rowResult, ProfessorSumario.Columns.Pk_ProfessorSumario, 0)
                    Dim DTO As New TalroZo.DALDTOs.DTOSumarios(pk,
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Professor, FK_Professor),
                                                                       DataRows.Try(Of Date)(rowResult, ProfessorSumario.Columns.DataSumario, Dia),
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Turma, 0),
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_Disciplina, FK_Disciplina),
                                                                       DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.DescricaoSumario, ""),
                                                                       DataRows.Try(Of DateTime)(rowResult, ProfessorSumario.Columns.DataGravacao, Now),
                                                                       0, DataRows.Try(Of Boolean)(rowResult, ProfessorSumario.Columns.MateriaDaDisciplina, True),
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido, 0),
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida, 0),
                                                                       DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida, 0),
                                                                       DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.SumarioAulasConjuntas, ""),
                                                                       DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.HoraInicio, HoraInicio),
                                                                       DataRows.Try(Of String)(rowResult, ProfessorSumario.Columns.HoraTermo, horaTermo),
                                                                       0, DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0), 0, 0, 0, 0, DataRows.Try(rowResult, ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor, FK_HorarioAlunosDisciplinaProfessor))


                    ' Fills FKs_Professor for the returned summary in the same way
                    ' Get_SumariosGrupo does for each of its rows.
                    Using dt As DataTable = DALENSINOBASICO.DB.Select(ProfessorPresenteSumario.Columns.Fk_Professor & " FK_Professor").From(ProfessorPresenteSumario.Schema).Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).IsEqualTo(DTO.PK_ProfessorSumario).ExecuteDataSet().Tables(0)
                        DTO.FKs_Professor = DataTables.Distinct(dt, "FK_Professor")
                    End Using

                    Return DTO
                End If
            End Using

        End Function

        ''' <summary>
        ''' Lists summaries in a date range. When aulaConjunta is set, the joint-lesson query is
        ''' used; otherwise the non-joint query from ProfessorServiceNovoLayout runs. Each summary
        ''' then gets its professor list, and the result is filtered by what pkProfessorQueVe may
        ''' see.
        ''' </summary>
        Public Function DaListaSumariosGrupo(dataInicio As DateTime, dataTermo As DateTime, pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer, pksOfertaTurnos As List(Of Integer), aulaConjunta As Boolean, comtodosturnos As Boolean, disciplinaconjunta As Boolean, Optional pkProfessorQueVe As Integer = 0) As System.Collections.Generic.List(Of TalroZo.DALDTOs.DTOSumarios)

            Dim dtosSumariosProfessorGrupos As List(Of DALDTOs.DTOSumarios)
            Dim result As List(Of DALDTOs.DTOSumarios)
            If aulaConjunta Then
                dtosSumariosProfessorGrupos = DaSumariosAulasConjuntasGrupo(dataInicio, dataTermo, pksTurmas, pkDisciplina, pkProf, pksOfertaTurnos, aulaConjunta)
            Else
                Dim SumariosService As New ProfessorServiceNovoLayout()
                ' Only pksTurmas(0) reaches the non-joint query, so pksTurmas must hold at least
                ' one element in this branch.
                dtosSumariosProfessorGrupos = SumariosService.DaSumariosAulasNaoConjuntas(dataInicio, dataTermo, pksTurmas(0), pksOfertaTurnos, pkDisciplina, pkProf, comtodosturnos)
            End If
            'Criamos a listaFKs_Professor onde vão aparecer os outros professores a quem também foi destinado o sumário
            Dim presentes As ProfessorPresenteSumarioCollection = DALENSINOBASICO.DB.Select().From(ProfessorPresenteSumario.Schema).Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(From x As DALDTOs.DTOSumarios In dtosSumariosProfessorGrupos Select x.PK_ProfessorSumario).ExecuteAsCollection(Of ProfessorPresenteSumarioCollection)()
            ' The present-professor rows for all summaries were fetched in one query above, and
            ' here they are matched to each summary in memory.
            For Each sumario As DALDTOs.DTOSumarios In dtosSumariosProfessorGrupos
                Dim sumarioid As Integer = sumario.PK_ProfessorSumario
                Dim profPresent As IEnumerable(Of ProfessorPresenteSumario) = presentes.Where(Function(x) x.Fk_ProfessorSumario = sumarioid)
                ' A summary with no present-professor rows gets its own FK_Professor appended to
                ' the existing FKs_Professor list. For example, summary 10 by professor 7 with no
                ' rows ends with a list containing 7.
                If profPresent.Count = 0 Then
                    sumario.FKs_Professor.Add(sumario.FK_Professor)
                Else
                    ' When rows exist they replace the list entirely. For rows with professors 3
                    ' and 7, FKs_Professor becomes {3, 7}, and a repeated professor stays
                    ' repeated.
                    sumario.FKs_Professor = profPresent.Select(Function(x) x.Fk_Professor).ToList()
                End If
            Next
            ' Visibility filtering is delegated to ProfessorServiceNovoLayout. When the caller
            ' omits pkProfessorQueVe, the value 0 is passed.
            result = ProfessorServiceNovoLayout.SoSumariosVisiveisAoProfessor(dtosSumariosProfessorGrupos, pkProfessorQueVe)
            Return result

        End Function

    End Class
End Namespace
