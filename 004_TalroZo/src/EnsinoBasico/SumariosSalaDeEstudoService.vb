' Reads and maintains lesson summaries for study rooms, where each summary belongs to a room, to a
' discipline in that room and to a professor-discipline link. One method groups a room's summaries
' by its disciplines, while others save or delete a single summary and check for a time clash in
' the same room on the same day. Further methods list or test a professor's rooms for a school
' year and report whether related rows exist. The existence checks let callers decide before
' deleting, because DeleteSumarioSalaDeEsctudo removes by key without checking for summaries or
' absences itself.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
Public Class SumariosSalaDeEstudoService

    Public Function [GetSumariosSalaDeEstudoPorDisciplina](idSalaDeEstudo As Int32) As Dictionary(Of Int32, List(Of DTOSumarioSalaDeEstudo))
        Dim sdes = New DisciplinasSalaDeEstudoCollection().Where(
           GalmelioDal.DALENSINOBASICO.DisciplinasSalaDeEstudo.Columns.Fk_SalaDeEstudo, idSalaDeEstudo
       ).Load()

        Dim sum = New SumariosSalaDeEstudoCollection().Where(
            GalmelioDal.DALENSINOBASICO.SumariosSalaDeEstudo.Columns.Fk_SalaDeEstudo, idSalaDeEstudo
        ).OrderByDesc(DALENSINOBASICO.SumariosFaltaSalaDeEstudo.Columns.DataSumario).Load()

        ' Every discipline of the room gets a list up front, even an empty one, so disciplines
        ' with no summaries still appear as keys; Distinct keeps ToDictionary from failing on
        ' repeated keys.
        Dim dicSumarios = (From s In sdes
                           Select s.Pk_DisciplinasSalaDeEstudo).Distinct().ToDictionary(Function(k) k, Function(v) New List(Of DTOSumarioSalaDeEstudo))

        Dim salaDeEstudoService = New SalaDeEstudoService()
        Dim dici = salaDeEstudoService.GetDicDisciplinasSalaDeEstudo((From d In sdes
                                                                      Select d.Fk_Disciplina).Distinct().ToList())

        ' A summary whose Fk_DisciplinaSalaDeEstudo is not among the room's discipline keys makes
        ' the dictionary indexer throw instead of being skipped.
        For Each s In sum
            dicSumarios(s.Fk_DisciplinaSalaDeEstudo).Add(
                New DTOSumarioSalaDeEstudo(s.Pk_SumariosSalaDeEstudo, s.Fk_DisciplinaSalaDeEstudo, s.Fk_SalaDeEstudo,
                                           s.Fk_ProfessorDisciplinasSalaDeEstudo, s.Texto, s.DataSumario,
                                           s.HoraInicio, s.HoraFim, s.DataGravacao, s.Observacoes,
                                           dici(s.Fk_DisciplinaSalaDeEstudo))
            )
        Next

        Return dicSumarios
    End Function

    Public Function [SavaSumariosSalaDeEstudo](d As DTOSumarioSalaDeEstudo) As DTOSumarioSalaDeEstudo

        Dim sum = New SumariosSalaDeEstudo(d.PK_SumarioSalaDeEstudo)

        sum.DataSumario = d.Data
        sum.Fk_ProfessorDisciplinasSalaDeEstudo = d.FK_ProfessorDisciplinasSalaDeEstudo
        sum.Fk_SalaDeEstudo = d.FK_SalaDeEstudo
        sum.Fk_DisciplinaSalaDeEstudo = d.FK_DisciplinaSalaDeEstudo
        sum.Texto = d.Texto
        sum.HoraInicio = d.HoraInicio
        sum.HoraFim = d.HoraTermo
        sum.DataGravacao = d.DataGravacao
        sum.Observacoes = d.Obs

        ' Only a changed record is written, so saving an unchanged DTO makes no write to the
        ' database.
        If sum.IsDirty Then sum.Save()

        ' The key is copied back so that a DTO for a new summary leaves with the key of the stored
        ' row.
        d.PK_SumarioSalaDeEstudo = sum.Pk_SumariosSalaDeEstudo

        Return d
    End Function

    Public Sub DeleteSumarioSalaDeEsctudo(idSumarioSalaDeEstudo As Integer)
        SumariosSalaDeEstudo.Delete(idSumarioSalaDeEstudo)
    End Sub

    Public Function ExistsSumarioSalaDeEstudoOutroProfessor(d As DTOSumarioSalaDeEstudo) As Boolean

        Dim horaMaiorQue = "CAST(" & SumariosSalaDeEstudo.Columns.HoraInicio & " AS TIME)"
        Dim HoraMenorQue = "CAST(" & SumariosSalaDeEstudo.Columns.HoraFim & " AS TIME)"

        ' Counts summaries in the same room on the same date, whatever the professor, whose times
        ' overlap the given ones: the stored interval holds the new start, holds the new end, or
        ' lies inside the new interval. Bounds are inclusive, so a stored 10:00-11:00 clashes with
        ' a new 11:00-12:00 through the first test. The row carrying the DTO's own key is excluded
        ' so an edited summary does not clash with itself, and @Data is read with style 105,
        ' day-month-year.
        Dim qry = New GalmelioDal.DALENSINOBASICO.DB().Select("COUNT(*)").From(
            GalmelioDal.DALENSINOBASICO.SumariosSalaDeEstudo.Schema).BuildSqlStatement() & " WHERE " & GalmelioDal.DALENSINOBASICO.SumariosSalaDeEstudo.Columns.Fk_SalaDeEstudo & " = @FK_SalaDeEstudo " &
                " AND " & GalmelioDal.DALENSINOBASICO.SumariosSalaDeEstudo.Columns.DataSumario & " = CONVERT(DATETIME, @Data,105) " &
                " AND (" &
                "( " & horaMaiorQue & " < =  CAST(@HoraInicio AS TIME)  AND " & HoraMenorQue & "  > = CAST(@HoraInicio AS TIME))  " &
                " OR  (" & horaMaiorQue & "  < =  CAST(@HoraTermo AS TIME)  AND " & HoraMenorQue & "  > = CAST(@HoraTermo AS TIME))  " &
                " OR  (" & horaMaiorQue & "  > =  CAST(@HoraInicio AS TIME)  AND " & HoraMenorQue & "  < = CAST(@HoraTermo AS TIME))) " &
                " AND " & GalmelioDal.DALENSINOBASICO.SumariosSalaDeEstudo.Columns.Pk_SumariosSalaDeEstudo & " <> @PK_SumarioSalaDeEstudo "

        Dim cnt = MilaLia.Core.SQL.Q(
            GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qry,
            MilaLia.Core.SQL.Parameter("FK_SalaDeEstudo", d.FK_SalaDeEstudo),
            MilaLia.Core.SQL.Parameter("Data", d.Data),
            MilaLia.Core.SQL.Parameter("HoraInicio", d.HoraInicio),
            MilaLia.Core.SQL.Parameter("HoraTermo", d.HoraTermo),
            MilaLia.Core.SQL.Parameter("PK_SumarioSalaDeEstudo", d.PK_SumarioSalaDeEstudo)
        ).FirstCell(Of Integer)(0)
        Return cnt > 0
    End Function

    Public Function GetSalaDeEstudoProfessor(idProfessor As Int32, anoLetivo As Int32) As List(Of DTOSalaDeEstudo)
        Dim l = New List(Of DTOSalaDeEstudo)
        ' The inner joins through disciplines and professor links give one row per link, so a room
        ' where the professor has several disciplines appears once per discipline in the result.
        Dim tbl = New DALENSINOBASICO.DB().Select("*").From(
        SalaDeEstudo.Schema).InnerJoin(DisciplinasSalaDeEstudo.Fk_SalaDeEstudoColumn, SalaDeEstudo.Pk_SalaDeEstudoColumn).InnerJoin(ProfessorDisciplinasSalaDeEstudo.Fk_DisciplinasSalaDeEstudoColumn, DisciplinasSalaDeEstudo.Pk_DisciplinasSalaDeEstudoColumn
        ).Where(SalaDeEstudo.Columns.AnoLetivo).IsEqualTo(anoLetivo
        ).And(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_Professor).IsEqualTo(idProfessor
        ).ExecuteDataSet().Tables(0)

        For Each row As DataRow In tbl.Rows
            ' The discipline list is left empty, and a missing room key or class becomes 0.
            l.Add(New DTOSalaDeEstudo(row.Try(Of Int32)(SalaDeEstudo.Columns.Pk_SalaDeEstudo, 0), row.Try(Of String)(SalaDeEstudo.Columns.Nome), New List(Of DTODisciplinaSalaDeEstudo), anoLetivo, row.Try(Of Int32)(SalaDeEstudo.Columns.Fk_Turma, 0)))
        Next

        Return l
    End Function

    Public Function HasSalaDeEstudo(idProfessor As Int32, anoLetivo As Int32) As Boolean
        Dim tbl = New DALENSINOBASICO.DB().Select(SalaDeEstudo.Columns.Pk_SalaDeEstudo).From(
        SalaDeEstudo.Schema).InnerJoin(DisciplinasSalaDeEstudo.Fk_SalaDeEstudoColumn, SalaDeEstudo.Pk_SalaDeEstudoColumn).InnerJoin(ProfessorDisciplinasSalaDeEstudo.Fk_DisciplinasSalaDeEstudoColumn, DisciplinasSalaDeEstudo.Pk_DisciplinasSalaDeEstudoColumn
        ).Where(SalaDeEstudo.Columns.AnoLetivo).IsEqualTo(anoLetivo
        ).And(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_Professor).IsEqualTo(idProfessor
        ).ExecuteDataSet().Tables(0)

        ' Uses the same joins as GetSalaDeEstudoProfessor, but reads only the key column and looks
        ' only at whether any row came back.
        Return tbl.Rows.Count > 0
    End Function

    Public Function DisciplinasHasSumaros(idDisciplinaSalaDeEstudo As Integer) As Boolean
        ' The COUNT(*) result is read as Boolean, so any nonzero count gives True and zero gives
        ' False.
        Return New DALENSINOBASICO.DB().Select("Count(*)").From(
            SumariosSalaDeEstudo.Schema
        ).Where(SumariosSalaDeEstudo.Columns.Fk_DisciplinaSalaDeEstudo
        ).IsEqualTo(idDisciplinaSalaDeEstudo
        ).ExecuteScalar(Of Boolean)()
    End Function

    ''' <summary>
    ''' Reports whether any absence rows point to the summary, which a caller can check before
    ''' DeleteSumarioSalaDeEsctudo.
    ''' </summary>
    Public Function SumariosHasFaltas(idSumarioSalaDeEstudo As Integer) As Boolean
        Return New DALENSINOBASICO.DB().Select("Count(*)").From(
            SumariosFaltaSalaDeEstudo.Schema
        ).Where(SumariosFaltaSalaDeEstudo.Columns.Fk_SumariosSalaDeEstudo
        ).IsEqualTo(idSumarioSalaDeEstudo
        ).ExecuteScalar(Of Boolean)()
    End Function

    ''' <summary>
    ''' Reports whether any summary uses this professor-discipline link, counted in the same Boolean
    ''' way.
    ''' </summary>
    Public Function ProfessorHasSumarios(idProfessorDisciplinaSalaDeEstudo As Integer) As Boolean
        Return New DALENSINOBASICO.DB().Select("Count(*)").From(
            SumariosSalaDeEstudo.Schema
        ).Where(SumariosSalaDeEstudo.Columns.Fk_ProfessorDisciplinasSalaDeEstudo
        ).IsEqualTo(idProfessorDisciplinaSalaDeEstudo
        ).ExecuteScalar(Of Boolean)()
    End Function

        ''' <summary>
        ''' Reports whether the room has any summary at all, counted across every discipline of the
        ''' room.
        ''' </summary>
        Public Function SalaDeEstudoHasSumarios(idSalaDeEstudo As Integer) As Boolean
            Return New DALENSINOBASICO.DB().Select("Count(*)").From(
                SumariosSalaDeEstudo.Schema
            ).Where(SumariosSalaDeEstudo.Columns.Fk_SalaDeEstudo
            ).IsEqualTo(idSalaDeEstudo
            ).ExecuteScalar(Of Boolean)()
        End Function

    End Class
End Namespace
