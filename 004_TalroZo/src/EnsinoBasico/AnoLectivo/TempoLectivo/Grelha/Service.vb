' Reads and writes the timetable grids kept in the AnoLectivoGrelha table, where a grid is the set
' of rows that share a grid name and a school year, one row per period with its start and end
' times, and with the automatic flag and minutes per period repeated on every row. GetGrids and
' DaListaTemposGrelha do the reading, and the other methods build on them. Renaming, copying and
' copying into the per-school AnoLectivoTempoLectivo table all walk DaListaTemposGrelha, so
' periods with no stored row are filled in up to the configured period count and are saved too.
' Writes either collect entities and save them with a single BatchSave, or run one set-based
' update or delete. The class keeps no state between calls.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO

Namespace EnsinoBasico.AnoLectivo.TempoLectivo.Grelha
    Public Class Service

#Region " Methods DAL "

        ''' <summary>
        ''' The attribute's second argument is True, so any code that calls this method fails to
        ''' compile; GetGrids returns the same per-grid flag together with the minutes per period.
        ''' </summary>
        <Obsolete("Usar a função GetGrids", True)> _
        Public Function GetList(ByVal anolectivo As Integer) As Dictionary(Of String, Boolean)

            Dim coll As DALIDENT.AnoLectivoGrelhaCollection =
                New DALIDENT.AnoLectivoGrelhaCollection().
                    Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo, anolectivo).
                    Load()

            Dim dic As New Dictionary(Of String, Boolean)
            For Each at As DALIDENT.AnoLectivoGrelha In coll.OrderByAsc(DALIDENT.AnoLectivoGrelha.Columns.Grelha)
                dic.Add(at.Grelha, at.AutomatismoActivado)
            Next

            Return dic

        End Function

        Public Function GetGrids(anoLectivo As Integer) As IEnumerable(Of DTO.Grelha)

            ' DISTINCT covers all three columns, so one grid comes back more than once when its
            ' rows disagree on the flag or on the minutes.
            Dim grids As List(Of DTO.Grelha) =
                DALIDENT.DB.
                Select("DISTINCT " & DALIDENT.AnoLectivoGrelha.Columns.Grelha,
                       DALIDENT.AnoLectivoGrelha.Columns.AutomatismoActivado,
                       DALIDENT.AnoLectivoGrelha.Columns.MinutosPorTempo).
                From(DALIDENT.AnoLectivoGrelha.Schema).
                Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                ExecuteTypedList(Of DTO.Grelha)()

            ' A null or empty result becomes an empty list, so callers such as
            ' VerificaSeGrelhaExiste can use Any without a null check.
            If IsNothing(grids) OrElse
               Not grids.Any Then Return New List(Of DTO.Grelha)

            ' Collapses the duplicates to one entry per grid, taking Max of each field separately,
            ' so True wins over False. For example, rows (A, False, 0) and (A, True, 45) give A
            ' with True and 45.
            Dim groupGrid As IEnumerable(Of DTO.Grelha) =
                grids.
                GroupBy(Function(k) k.Grelha).
                Select(Function(x) New DTO.Grelha() With
                {
                    .Grelha = x.Key,
                    .AnoLectivo = anoLectivo,
                    .AutomatismoActivado = x.Max(Function(y) y.AutomatismoActivado),
                    .MinutosPorTempo = x.Max(Function(y) y.MinutosPorTempo)
                })

            Dim sortedGrids As List(Of DTO.Grelha) =
                groupGrid.
                OrderBy(Function(x) x.Grelha).
                ToList

            Return sortedGrids

        End Function

        Public Function GetNameOfLastOne(anoLectivo As Integer) As String

            ' Searches the given year and the ten years before it. For anoLectivo 15 that is years
            ' 5 through 15, and the newest year wins, then the highest key, so the result is the
            ' most recently inserted grid name in that window.
            Using dt As DataTable =
                DALIDENT.DB.
                    Select("TOP 1 " & DALIDENT.AnoLectivoGrelha.Columns.Grelha).
                    From(DALIDENT.AnoLectivoGrelha.Schema).
                    Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsBetweenAnd(anoLectivo - 10, anoLectivo).
                    OrderDesc(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).
                    OrderDesc(DALIDENT.AnoLectivoGrelha.Columns.Pk_AnoLectivoGrelha).
                    ExecuteDataSet.
                    Tables(0)

                Return dt.FirstCell("")
            End Using

        End Function

        ''' <summary>
        ''' Returns every period of a grid, adding a blank placeholder for each number from 1 to the
        ''' configured period count that has no stored row. Stored periods above that count are
        ''' kept.
        ''' </summary>
        Public Function DaListaTemposGrelha(grelha As String,
                                            anolectivo As Integer) As List(Of DTO.TempoGrelha)

            Dim list As List(Of DTO.TempoGrelha) =
                DALIDENT.DB.Select().
                From(DALIDENT.AnoLectivoGrelha.Schema).
                Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anolectivo).
                And(DALIDENT.AnoLectivoGrelha.Columns.Grelha).IsEqualTo(grelha).
                ExecuteTypedList(Of DTO.TempoGrelha)()

            ' For example, with stored periods 1 and 3 and a count of 4, placeholders for 2 and 4
            ' are added, and the sorted result is 1, 2, 3, 4.
            For i As Integer = 1 To New UtilService().NumeroTemposLectivos()
                If list.Any(Function(x) x.Tempo = i) Then Continue For
                list.Add(New DTO.TempoGrelha(0, anolectivo, i, "", "", grelha))
            Next

            Return list.OrderBy(Function(x) x.Tempo).ToList

        End Function
#End Region


        ''' <summary>
        ''' Convenience overload that takes the name, year, flag and minutes from the DTO and saves
        ''' them under the name antiga.
        ''' </summary>
        Public Sub GravaNovaGrelha(antiga As String,
                                   grelha As DTO.Grelha)

            GravaNovaGrelha(antiga, grelha.Grelha, grelha.AnoLectivo, grelha.AutomatismoActivado, grelha.MinutosPorTempo)

        End Sub

        ''' <summary>
        ''' Rewrites every period of grid antiga under the name nova with the given flag and
        ''' minutes. Each entity is created from the period's key, so placeholder periods are saved
        ''' along with the stored ones.
        ''' </summary>
        Public Sub GravaNovaGrelha(antiga As String,
                                   nova As String,
                                   anolectivo As Integer,
                                   auto As Boolean,
                                   minutosPorTempo As Integer)

            Dim col As New DALIDENT.AnoLectivoGrelhaCollection

            ' Minutes are only kept when automation is on and the value is not negative. For
            ' example, auto False with 45 stores 0, and auto True with -5 stores 0.
            If Not auto OrElse minutosPorTempo < 0 Then
                minutosPorTempo = 0
            End If

            For Each t As DTO.TempoGrelha In DaListaTemposGrelha(antiga, anolectivo)
                Dim i As New DALIDENT.AnoLectivoGrelha(t.PK_AnoLectivoGrelha)
                i.Tempo = t.Tempo

                i.HoraInicio = t.HoraInicio
                i.HoraTermo = t.HoraTermo
                i.Grelha = nova
                i.AnoLectivo = t.AnoLectivo
                i.AutomatismoActivado = auto
                i.MinutosPorTempo = minutosPorTempo

                col.Add(i)
            Next

            col.BatchSave()
        End Sub

        ''' <summary>
        ''' Unlike GravaNovaGrelha, builds entities with no key, so the periods are added under nova
        ''' and antiga stays as it is. The flag is always set to True, and minutosPorTempo is stored
        ''' without being clamped.
        ''' </summary>
        Public Sub CopiaGrelha(antiga As String,
                               nova As String,
                               anolectivo As Integer,
                               minutosPorTempo As Integer)

            Dim col As New DALIDENT.AnoLectivoGrelhaCollection
            For Each t As DTO.TempoGrelha In DaListaTemposGrelha(antiga, anolectivo)
                Dim i As New DALIDENT.AnoLectivoGrelha()
                i.Tempo = t.Tempo

                i.HoraInicio = t.HoraInicio
                i.HoraTermo = t.HoraTermo
                i.Grelha = nova
                i.AnoLectivo = t.AnoLectivo
                i.AutomatismoActivado = True

                i.MinutosPorTempo = minutosPorTempo

                col.Add(i)
            Next

            col.BatchSave()
        End Sub

        Public Function VerificaSeGrelhaExiste(grelha As String,
                                               anolectivo As Integer) As Boolean

            ' The name check ignores case, and a grid counts as existing if any row for that year
            ' carries the name.
            Return GetGrids(anolectivo).
                Any(Function(x) x.Grelha.ToLower() = grelha.ToLower())

        End Function

        ''' <summary>
        ''' Updates the start and end times of the listed periods. All entries are taken to belong
        ''' to the year and grid of the first one.
        ''' </summary>
        Public Sub GravaTempos(tempos As List(Of DTO.TempoGrelha),
                               user As String,
                               ip As String)

            ' The early exit on an empty list also keeps tempos(0) from being read out of range.
            If tempos.Count = 0 Then Exit Sub

            Dim anolectivo As Integer = tempos(0).AnoLectivo
            Dim grelha As String = tempos(0).Grelha

            Dim existing As DALIDENT.AnoLectivoGrelhaCollection =
                DALIDENT.DB.
                Select().
                From(DALIDENT.AnoLectivoGrelha.Schema).
                Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anolectivo).
                And(DALIDENT.AnoLectivoGrelha.Columns.Grelha).IsEqualTo(grelha).
                And(DALIDENT.AnoLectivoGrelha.Columns.Tempo).
                    In(tempos.Select(Function(x) x.Tempo)).
                ExecuteAsCollection(Of DALIDENT.AnoLectivoGrelhaCollection)()

            Dim toSave As New DALIDENT.AnoLectivoGrelhaCollection
            Dim uService As New UtilService
            For Each t As DTO.TempoGrelha In tempos
                Dim tempo As New DALIDENT.AnoLectivoGrelha()
                ' Reuses the stored row for this period when there is one. Otherwise the entity
                ' stays new, with key 0, which is what the key check below tests.
                With existing.Where(Function(x) x.Tempo = t.Tempo)
                    If .Any Then tempo = .First
                End With
                With tempo
                    ' A blank time is stored as an empty string, and a non-blank one is passed
                    ' through ListarHora first.
                    .HoraInicio = If(t.HoraInicio.Trim <> "", uService.ListarHora(t.HoraInicio), "")
                    .HoraTermo = If(t.HoraTermo.Trim <> "", uService.ListarHora(t.HoraTermo), "")
                    ' Year, grid and period number are set only on new rows, because stored rows
                    ' already match the query filter.
                    If tempo.Pk_AnoLectivoGrelha = 0 Then
                        .AnoLectivo = anolectivo
                        .Grelha = grelha
                        .Tempo = t.Tempo
                    End If
                End With

                toSave.Add(tempo)
            Next

            toSave.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        Public Sub EliminaGrelha(grelha As String,
                                 anolectivo As Integer)

            ' Removes every period row of the grid in that year in one statement. The name is
            ' matched by the database, not by the case-insensitive rule in VerificaSeGrelhaExiste.
            DALIDENT.DB.
                Delete().From(DALIDENT.AnoLectivoGrelha.Schema).
                Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anolectivo).
                And(DALIDENT.AnoLectivoGrelha.Columns.Grelha).IsEqualTo(grelha).
                Execute()

        End Sub

        ''' <summary>
        ''' Copies a grid's period times into AnoLectivoTempoLectivo for one school and level,
        ''' updating the row for a period number that already exists and adding the others. Rows for
        ''' periods that are not in the grid are left untouched.
        ''' </summary>
        Public Sub CopiaGrelhaParaEscolaAgrupamentoNivelEnsino(pkescolaagrpnivelensino As Integer,
                                                               grelha As String,
                                                               pkanolectivo As Integer,
                                                               user As String)

            Dim existing As DALIDENT.AnoLectivoTempoLectivoCollection =
                 DALIDENT.DB.Select().
                 From(DALIDENT.AnoLectivoTempoLectivo.Schema).
                 Where(DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).
                     IsEqualTo(pkanolectivo).
                 And(DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino).
                     IsEqualTo(pkescolaagrpnivelensino).
                 ExecuteAsCollection(Of DALIDENT.AnoLectivoTempoLectivoCollection)()

            Dim anolectivo As New DALIDENT.AnoLectivo(pkanolectivo)
            Dim temposLectivos As New DALIDENT.AnoLectivoTempoLectivoCollection
            ' pkanolectivo is a key into the AnoLectivo table, but grid rows are filtered by that
            ' record's Ano value, so the record is loaded first to translate it.
            For Each t As DTO.TempoGrelha In DaListaTemposGrelha(grelha, anolectivo.Ano)
                Dim pk As Integer = 0
                With existing.Where(Function(x) x.Tempo = t.Tempo)
                    If .Count > 0 Then pk = .First.Pk_AnoLectivoTempoLectivo
                End With
                Dim toSave As New DALIDENT.AnoLectivoTempoLectivo(pk)

                toSave.Fk_AnoLectivo = pkanolectivo
                toSave.HoraInicio = t.HoraInicio
                toSave.HoraTermo = t.HoraTermo
                toSave.Tempo = t.Tempo
                toSave.Fk_EscolaAgrupamentoNivelEnsino = pkescolaagrpnivelensino

                temposLectivos.Add(toSave)
            Next
            ' The user name is cut to at most 50 characters before it is passed to the save.
            temposLectivos.BatchSave(Left(user, 50))
        End Sub

        Public Sub GravaAutomatismoActivoOuNaoDaGrelha(grelha As String,
                                                       auto As Boolean,
                                                       anoLectivo As Integer,
                                                       minutosPorTempo As Integer)
            Dim srv As New UtilService
            ' Applies the same minutes clamp as GravaNovaGrelha, so disabled or negative values
            ' are stored as 0.
            If Not auto OrElse minutosPorTempo < 0 Then
                minutosPorTempo = 0
            End If


            ' One update sets the flag and minutes on every period row of the grid in that year.
            DALIDENT.DB.
                Update(Of DALIDENT.AnoLectivoGrelha)().
                Set(DALIDENT.AnoLectivoGrelha.Columns.AutomatismoActivado).EqualTo(auto).
                Set(DALIDENT.AnoLectivoGrelha.Columns.MinutosPorTempo).EqualTo(minutosPorTempo).
                Set(DALIDENT.AnoLectivoGrelha.Columns.Grelha).EqualTo(grelha).
                Where(DALIDENT.AnoLectivoGrelha.Columns.Grelha).IsEqualTo(grelha).
                And(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                Execute()

        End Sub


        Public Sub CopiaGrelhasAnoLectivo(anoLectivoDestino As Integer)

            ' Copies from the previous year, so a destination of 8 copies the grids of year 7.
            CopiaGrelhasAnoLectivo(anoLectivoDestino - 1, anoLectivoDestino)

        End Sub

        ''' <summary>
        ''' Copies every grid row of the origin year into the destination year, skipping any grid
        ''' whose name already exists there, with case ignored.
        ''' </summary>
        Public Sub CopiaGrelhasAnoLectivo(anoLectivoOrigem As Integer,
                                          anoLectivoDestino As Integer)

            Dim grelhasOrigem As DALIDENT.AnoLectivoGrelhaCollection =
                DALIDENT.DB.Select().
                    From(DALIDENT.AnoLectivoGrelha.Schema).
                    Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).
                        IsEqualTo(anoLectivoOrigem).
                    ExecuteAsCollection(Of DALIDENT.AnoLectivoGrelhaCollection)()

            Dim col As New DALIDENT.AnoLectivoGrelhaCollection

            Dim uService As New UtilService
            For Each i As DALIDENT.AnoLectivoGrelha In grelhasOrigem

                ' Rows are only saved after the loop, so this check sees the destination as it was
                ' before the copy. All rows of a grid missing there are therefore copied, not just
                ' its first row.
                If VerificaSeGrelhaExiste(i.Grelha, anoLectivoDestino) Then Continue For

                Dim novaGrelha As New DALIDENT.AnoLectivoGrelha
                uService.CopySubSonicTablesData(i, novaGrelha)
                ' The year is set after the field copy, so the new row gets the destination year
                ' rather than the origin year.
                novaGrelha.AnoLectivo = anoLectivoDestino
                col.Add(novaGrelha)

            Next

            col.BatchSave()

        End Sub

        ''' <summary>
        ''' Returns, as text, the period number of a row in that year whose start time equals
        ''' horaInicio. The match can come from any grid, and when several grids match, the row
        ''' order decides which one is used.
        ''' </summary>
        Public Function DaTempoLetivoGrelhaAnoLetivo(anoLetivo As Integer,
                                                     horaInicio As String) As String

            Dim dt As DataTable =
               DALIDENT.DB.
                    Select(DALIDENT.AnoLectivoGrelha.Columns.Tempo).
                    From(DALIDENT.AnoLectivoGrelha.Schema).
                    Where(DALIDENT.AnoLectivoGrelha.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                    And(DALIDENT.AnoLectivoGrelha.Columns.HoraInicio).IsEqualTo(horaInicio).
                    ExecuteDataSet.Tables(0)

            ' When no row matches, the text "Sem tempo" is returned instead of a number.
            If dt.Rows.Count = 0 Then Return "Sem tempo"

            Return dt.Rows(0).Try(DALIDENT.AnoLectivoGrelha.Columns.Tempo, 0).ToString


        End Function

    End Class

End Namespace
