Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The teacher's non-teaching activities of the school year (P_ProfessorActividadesNaoLectivas),
        ''' with the activity's name and the class's year and designation ("7/A"); with soAbertas only
        ''' those open to every student.
        ''' </summary>
        Public Function DaListaActividadesNaoLectivasProfessor(pkProfessor As Integer, anoLectivo As Integer, soAbertas As Boolean) As List(Of DTOProfessorActivNaoLectiva)
            Dim lista As New List(Of DTOProfessorActivNaoLectiva)
            ' The table rows are read only for their primary keys, and each activity is then
            ' reloaded by key below, so there is one extra load per row.
            Dim dt As DataTable = DB.Select().From(ProfessorActividadesNaoLectiva.Schema) _
                                    .Where(ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                    .And(ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                Dim a As New ProfessorActividadesNaoLectiva(r.Try(ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva, 0))
                ' The open-only filter runs after the record is loaded, so with soAbertas closed
                ' activities are still fetched before being skipped.
                If soAbertas AndAlso Not a.AtividadeAberta Then Continue For
                Dim anoTurma As String = ""
                ' A class id of zero or less means the activity has no class, and the text stays
                ' empty. Otherwise the year's short name and the designation are joined, so "7"
                ' and "A" give "7/A".
                If a.Fk_Turma > 0 Then
                    Dim turma As New DALENSINOBASICO.Turma(a.Fk_Turma)
                    anoTurma = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma & "/" & turma.Designacao
                End If
                ' The activity name is fetched per row with no caching, so activities of the same
                ' kind are looked up again each time.
                Dim nome As String = New ActividadesNaoLectiva(a.Fk_ActividadeNaoLectiva).Actividade
                ' A start or end date without a value becomes an empty string rather than a
                ' formatted date. Stored origin values are cast straight to AppItem.
                lista.Add(New DTOProfessorActivNaoLectiva(a.Pk_ProfessorActividadeNaoLectiva, a.Fk_Professor, a.AnoLectivo, a.Fk_Turma, a.Fk_ActividadeNaoLectiva,
                                                          If(a.InicioHasValue, a.Inicio.To_ddmmyyyy_ZeroPadded(), ""), If(a.TermoHasValue, a.Termo.To_ddmmyyyy_ZeroPadded(), ""),
                                                          nome, anoTurma, a.AlunosInscritos, a.AtividadeAberta, CType(a.AplicacaoOrigem, MilaLia.Core.Shared.AppItem)))
            Next
            ' Sorting is by text, so class labels compare character by character: "10/A" comes
            ' before "7/A" because '1' precedes '7'.
            Return lista.OrderBy(Function(x) x.Nome_Actividade).ThenBy(Function(x) x.Ano_Turma).ToList()
        End Function

        ''' <summary>
        ''' The summaries of a teacher's non-teaching activity between two days (both included), by
        ''' date and start: those linked to it, and the older ones without the link of the same
        ''' teacher, activity and class (as Get_SumarioCargo matches them).
        ''' </summary>
        Public Function DaSumariosActividadesNaoLectivas(dataInicio As Date, dataTermo As Date, pkProfessorActividadeNaoLectiva As Integer) As List(Of DTOSumariosActividadesNaoLectivas)
            Dim lista As New List(Of DTOSumariosActividadesNaoLectivas)
            Dim atividade As New ProfessorActividadesNaoLectiva(pkProfessorActividadeNaoLectiva)
            ' The query values below come from this record, so an unknown id returns an empty list
            ' before any query runs.
            If atividade.IsNew Then Return lista

            ' A row matches when it is linked to this activity. A row with a null or 0 link
            ' matches instead when its activity, teacher and class all equal the record's. ISNULL
            ' on the class lets an activity with Fk_Turma 0 pick up unlinked summaries whose class
            ' is null or 0.
            Dim squery As String = DB.Select().From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement() &
                $" WHERE {SumariosActividadesNaoLectiva.Columns.DataSumario} BETWEEN @de AND @ate" &
                $" AND ({SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New} = @pkPA" &
                $" OR (ISNULL({SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New}, 0) = 0" &
                $" AND {SumariosActividadesNaoLectiva.Columns.FK_ActividadeNaoLectiva} = @fkA AND {SumariosActividadesNaoLectiva.Columns.FK_Professor} = @fkP" &
                $" AND ISNULL({SumariosActividadesNaoLectiva.Columns.Fk_Turma}, 0) = @fkT))" &
                $" ORDER BY {SumariosActividadesNaoLectiva.Columns.DataSumario}, {SumariosActividadesNaoLectiva.Columns.HoraInicio}"
            ' Both bounds are reduced to their day, so the time parts of dataInicio and dataTermo
            ' play no role.
            Using dt As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Inovar, squery,
                                          SQL.Parameter("de", dataInicio.Date), SQL.Parameter("ate", dataTermo.Date),
                                          SQL.Parameter("pkPA", pkProfessorActividadeNaoLectiva), SQL.Parameter("fkA", atividade.Fk_ActividadeNaoLectiva),
                                          SQL.Parameter("fkP", atividade.Fk_Professor), SQL.Parameter("fkT", atividade.Fk_Turma))
                For Each r As DataRow In dt.Rows
                    ' A null date gives Date.MinValue, and its formatted text is then passed on as
                    ' it stands.
                    Dim data As Date = r.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataSumario, Date.MinValue)
                    Dim dto As New DTOSumariosActividadesNaoLectivas(r.Try(SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva, 0),
                                                                     data, data.To_ddmmyyyy_ZeroPadded(),
                                                                     r.Try(SumariosActividadesNaoLectiva.Columns.NumeroSumario, 0),
                                                                     r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.DescricaoSumario, ""),
                                                                     r.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataGravacao, Nothing),
                                                                     r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraInicio, ""),
                                                                     r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraTermo, ""),
                                                                     r.Try(SumariosActividadesNaoLectiva.Columns.FK_ActividadeNaoLectiva, 0),
                                                                     r.Try(SumariosActividadesNaoLectiva.Columns.FK_Professor, 0),
                                                                     r.Try(SumariosActividadesNaoLectiva.Columns.Fk_Turma, 0),
                                                                     r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.AlunosInscritos, ""),
                                                                     r.Try(SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New, 0),
                                                                     r.Try(Of MilaLia.Core.[Shared].AppItem)(SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem, MilaLia.Core.[Shared].AppItem.Inovar))
                    ' Both numbering flags read as False when the column is null, so such
                    ' summaries count as numbered.
                    dto.sumarioSemNumeracao = r.Try(Of Boolean)(SumariosActividadesNaoLectiva.Columns.SemNumeracao, False)
                    dto.sumarioSemNumeracaoPelaGestao = r.Try(Of Boolean)(SumariosActividadesNaoLectiva.Columns.NumeracaoCanceladaPelaGestao, False)
                    ' Openness comes from the activity record, not the summary row, so every entry
                    ' in the list carries the same value.
                    dto.AtividadeAberta = atividade.AtividadeAberta
                    lista.Add(dto)
                Next
            End Using
            Return lista
        End Function

    End Class
End Namespace
