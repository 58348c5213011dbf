Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' The teacher's recorded summaries between the two dates (both days included) as timetable entries: the lesson
        ''' summaries (ProfessorSumario) and the summaries of non-teaching activities (SumariosActividadesNaoLectiva),
        ''' each with its class's school year as FK_CicloAnoLetivo (0 when the class is not found).
        ''' </summary>
        Private Function GetSumarios(pkDocente As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioDocente)
            Dim resultado As New List(Of DTOHorarioDocente)
            ' A start or end equal to the default Date value returns an empty list before any
            ' query runs.
            If dataInicio = Nothing OrElse dataTermo = Nothing Then Return resultado

            ' Caches each class's school year so a class that appears in many rows, in either
            ' query, is loaded only once; a class that is not found is cached as 0 and not looked
            ' up again.
            Dim anoPorTurma As New Dictionary(Of Integer, Integer)
            Dim anoDaTurma = Function(pkTurma As Integer) As Integer
                                 ' Keys of 0 or below give 0 at once and are never cached or
                                 ' loaded.
                                 If pkTurma <= 0 Then Return 0
                                 If Not anoPorTurma.ContainsKey(pkTurma) Then
                                     Dim t As New Turma(pkTurma)
                                     ' A Turma whose Pk_Turma is not above 0 counts as not found,
                                     ' so its year becomes 0.
                                     anoPorTurma(pkTurma) = If(t.Pk_Turma > 0, t.AnoLectivo, 0)
                                 End If
                                 Return anoPorTurma(pkTurma)
                             End Function

            ' Both bounds are passed with .Date and the BETWEEN includes both ends, so any time
            ' part of the arguments does not narrow the range.
            Using dt As DataTable = DB.Select().From(ProfessorSumario.Schema).
                                    Where(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(pkDocente).
                                    And(ProfessorSumario.DataSumarioColumn).IsBetweenAnd(dataInicio.Date, dataTermo.Date).
                                    ExecuteDataSet().Tables(0)
                For Each r As DataRow In dt.Rows
                    ' A missing class reads as 0, which anoDaTurma turns into a school year of 0.
                    Dim pkTurma As Integer = DataRows.Try(r, ProfessorSumario.Columns.Fk_Turma, 0)
                    ' FK_Professor is set from pkDocente rather than read from the row, and a
                    ' missing date falls back to dataInicio before its time part is dropped.
                    resultado.Add(New DTOHorarioDocente With {
                        .Dia = DataRows.Try(Of Date)(r, ProfessorSumario.Columns.DataSumario, dataInicio).Date,
                        .HoraInicio = DataRows.Try(r, ProfessorSumario.Columns.HoraInicio, ""),
                        .HoraTermo = DataRows.Try(r, ProfessorSumario.Columns.HoraTermo, ""),
                        .GrupoApoio = "",
                        .FK_Professor = pkDocente,
                        .FK_Turma = pkTurma,
                        .FK_Disciplina = DataRows.Try(r, ProfessorSumario.Columns.Fk_Disciplina, 0),
                        .FK_OfertaTurno = DataRows.Try(r, ProfessorSumario.Columns.Fk_OfertaTurno, 0),
                        .FK_CicloAnoLetivo = anoDaTurma(pkTurma),
                        .AplicacaoOrigem = MilaLia.Core.Shared.AppItem.EnsinoBasico})
                Next
            End Using

            ' Activity summaries are appended after all the lesson summaries, and nothing sorts
            ' the combined list afterwards.
            Using dt As DataTable = DB.Select().From(SumariosActividadesNaoLectiva.Schema).
                                    Where(SumariosActividadesNaoLectiva.Columns.FK_Professor).IsEqualTo(pkDocente).
                                    And(SumariosActividadesNaoLectiva.DataSumarioColumn).IsBetweenAnd(dataInicio.Date, dataTermo.Date).
                                    ExecuteDataSet().Tables(0)
                For Each r As DataRow In dt.Rows
                    Dim pkTurma As Integer = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.Fk_Turma, 0)
                    ' A missing or zero origin is later mapped to EnsinoBasico, while any positive
                    ' value is cast to AppItem as it stands.
                    Dim app As Integer = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem, 0)
                    ' Without a class, the school year comes from the summary's date instead; for
                    ' example, pkTurma 0 takes the first year GetSchoolYears returns for that
                    ' date, or 0 if it returns none.
                    resultado.Add(New DTOHorarioDocente With {
                        .Dia = DataRows.Try(Of Date)(r, SumariosActividadesNaoLectiva.Columns.DataSumario, dataInicio).Date,
                        .HoraInicio = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.HoraInicio, ""),
                        .HoraTermo = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.HoraTermo, ""),
                        .GrupoApoio = "",
                        .FK_Professor = pkDocente,
                        .FK_Turma = pkTurma,
                        .FK_ActividadeNaoLectiva = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.FK_ActividadeNaoLectiva, 0),
                        .FK_ProfessorActividadeNaoLectiva = DataRows.Try(r, SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New, 0),
                        .FK_CicloAnoLetivo = If(pkTurma > 0, anoDaTurma(pkTurma), UtilService.GetSchoolYears({DataRows.Try(Of Date)(r, SumariosActividadesNaoLectiva.Columns.DataSumario, dataInicio)}).FirstOrDefault()),
                        .AplicacaoOrigem = If(app > 0, CType(app, MilaLia.Core.Shared.AppItem), MilaLia.Core.Shared.AppItem.EnsinoBasico)})
                Next
            End Using

            ' Both queries may find nothing, so the list can be empty.
            Return resultado
        End Function

    End Class
End Namespace
