' Reads, merges, saves and backfills yearly evaluation criteria records (AnosCriteriosAvaliacao)
' through sessions opened on GLOBAL_.DBSiso. Get merges stored records with the curriculum
' defaults from Service, and Save persists a batch by inserting or updating each record. The
' UpdateAplicacaoCriterios methods set AplicacaoOrigem to AppItem.E360 where it is missing and
' store completion flags in PreferenceService under the "_ALL" key and under per-year keys.
' HasUpdatedAplicacaoCriterios reads those flags so the backfill runs only once. Because the
' Obsolete attribute passes True, any reference to this class is a compile error.
Imports MilaLia.Core.Shared
Imports TalroZo.CriteriosDeAvaliacao
Imports TalroZo.CriteriosDeAvaliacao.Models

Namespace CriteriosDeAvaliacaoSybenia

    <Obsolete("Usar os services dos critérios dos semestres", True)>
    Public Class CriteriosDeAvaliacaoHelperSybenia
        ''' <summary>
        ''' ToList runs the query before the Using block disposes the session, so the returned list
        ''' stays usable by the caller.
        ''' </summary>
        Private Shared Function GetSavedConfig(idCurriculo As Integer, AplicacaoOrigem As AppItem) As List(Of AnosCriteriosAvaliacao)
            Using session = GLOBAL_.DBSiso.GetSession()
                Return session.Query(Of AnosCriteriosAvaliacao).Where(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AplicacaoOrigem = AplicacaoOrigem).ToList()
            End Using
        End Function

        Public Shared Sub ApagaCriteriosDoDominio(idDominio As Integer)
            Using session = GLOBAL_.DBSiso.GetSession()
                ' Every record is loaded, and the domain filter runs in memory over Dominios.
                Dim anosCriterios As IList(Of AnosCriteriosAvaliacao) = session.Query(Of AnosCriteriosAvaliacao).ToList()

                For Each AnoCriteriosAvaliacao As AnosCriteriosAvaliacao In anosCriterios.Where(Function(x) x.Dominios.Where(Function(d) d.IDDominio = idDominio).Count > 0)
                    ' Removes every entry for the domain, including duplicates, and then only the
                    ' records that held it are updated.
                    AnoCriteriosAvaliacao.Dominios.RemoveAll(Function(x) x.IDDominio = idDominio)
                    session.Update(AnoCriteriosAvaliacao)
                Next

            End Using
        End Sub

        Public Shared Sub Save(anosCriterios As IEnumerable(Of Models.AnosCriteriosAvaliacao))
            For Each AnoCriteriosAvaliacao In anosCriterios
                ' Each record gets its own session, so a failure partway through leaves the
                ' earlier records already written.
                Using session = GLOBAL_.DBSiso.GetSession()
                    ' Id 0 marks a record that has never been stored.
                    If AnoCriteriosAvaliacao.Id = 0 Then
                        session.Insert(AnoCriteriosAvaliacao)
                    Else
                        session.Update(AnoCriteriosAvaliacao)
                    End If
                End Using
            Next
        End Sub

        Public Shared Function [Get](idCurriculo As Integer, anoletivo As Integer, numeroDePeriodos As Integer, AplicacaoOrigem As AppItem) As List(Of AnosCriteriosAvaliacao)
            Dim savedCriterios = GetSavedConfig(idCurriculo, AplicacaoOrigem)
            ' This projection is deferred, so each FirstOrDefault re-reads savedCriterios and also
            ' sees the defaults added earlier in the loop. If two defaults share the same six key
            ' values and neither is stored, only the first is appended.
            Dim savedCriteriosByKey = savedCriterios.Select(Function(x) New With {Key x.IDDisciplina, Key x.IDAno, Key x.IDTipoDisciplina, Key x.IDGrupoOpcaoDisciplinar, Key x.IDModulo, Key x.AplicacaoOrigem})

            Dim defaultToCreate = Service.GetCriteriosCurriculoDefault(idCurriculo, anoletivo, numeroDePeriodos, AplicacaoOrigem)
            For Each defaultCrit In defaultToCreate
                ' A default counts as already present only when all six key fields match a stored
                ' record.
                Dim saved = savedCriteriosByKey.FirstOrDefault(Function(x) x.IDDisciplina = defaultCrit.IDDisciplina AndAlso x.IDAno = defaultCrit.IDAno AndAlso x.IDGrupoOpcaoDisciplinar = defaultCrit.IDGrupoOpcaoDisciplinar AndAlso x.IDTipoDisciplina = defaultCrit.IDTipoDisciplina AndAlso x.IDModulo = defaultCrit.IDModulo AndAlso x.AplicacaoOrigem = defaultCrit.AplicacaoOrigem)
                If saved IsNot Nothing Then
                    'Ja existe
                Else
                    savedCriterios.Add(defaultCrit)
                End If
            Next

            ' Stored records come first and are followed by the defaults that had no match.
            Return savedCriterios
        End Function

        Public Shared Function GetDominios(idCurriculo As Integer, anoletivo As Integer, AplicacaoOrigem As AppItem) As Dictionary(Of Integer, String)
            Return DominiosHelper.GetDominios(idCurriculo, anoletivo, AplicacaoOrigem)
        End Function


        Public Shared Function GetCriteriosCurriculoDefault(idCurriculo As Integer, anoletivo As Integer, numeroDePeriodos As Integer, AplicacaoOrigem As AppItem) As List(Of AnosCriteriosAvaliacao)
            Return Service.GetCriteriosCurriculoDefault(idCurriculo, anoletivo, numeroDePeriodos, AplicacaoOrigem)
        End Function

        Public Shared Sub UpdateAplicacaoCriterios()
            Dim keyAll As String = "CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios_ALL"

            ' A missing preference gives Nothing, which the If treats as False.
            Dim hasUpdated = PreferenceService.Get(Of Boolean?)(keyAll)

            If hasUpdated Then Exit Sub

            Using session = GLOBAL_.DBSiso.GetSession()
                Try

                    session.Db.Maintenance.RegenerateQueryIndexesFor(Of AnosCriteriosAvaliacao)()
                    ' HasUpdatedAplicacaoCriterios checks this key first, so once it is True, the
                    ' per-year method returns True at once for every year.
                    PreferenceService.Save(Of Boolean?)(keyAll, True)
                Catch ex As Exception
                    Dim clsLog As New EnsinoBasico.LogService("CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios", "")
                    clsLog.SetLog("CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios", ex.ToString(), Nothing, "")
                    ' On failure the flag is saved as False so the next call tries again.
                    PreferenceService.Save(Of Boolean?)(keyAll, False)
                End Try
            End Using
        End Sub
        ''' <summary>
        ''' Corrige os critérios ao preencher com um valor em AplicacaoOrigem
        ''' </summary>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        Public Shared Function UpdateAplicacaoCriterios(anoLectivo As Integer) As Boolean
            Dim key As String = "CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios_" & anoLectivo

            If HasUpdatedAplicacaoCriterios(anoLectivo) Then Return True

            Using session = GLOBAL_.DBSiso.GetSession()
                ' allCrit is a deferred Where, so each later Count, Contains or loop enumerates it
                ' again.
                Dim allCrit = session.Query(Of AnosCriteriosAvaliacao).ToEnumerable().Where(Function(x) x.AnoLetivo = anoLectivo)

                Dim critEmpty = allCrit.Where(Function(x) IsNothing(x.AplicacaoOrigem) OrElse x.AplicacaoOrigem = 0)

                ' A year with no unset origins is marked done without any writes.
                If critEmpty.Count = 0 Then
                    PreferenceService.Save(key, True)
                    Return True
                End If

                Dim lstIds = critEmpty.Select(Function(x) x.Id).Distinct

                'Fica a aguardar pelo update. Podia-se colocar numa task mas não garante que estaria atualizado quando o utilizador fosse usar a aplicação

                Parallel.ForEach(allCrit.Where(Function(x) lstIds.Contains(x.Id)),
                                     Sub(criterio As AnosCriteriosAvaliacao)
                                         ' The check is repeated per record, so only unset origins
                                         ' are overwritten and every record in lstIds is still
                                         ' updated.
                                         If IsNothing(criterio.AplicacaoOrigem) OrElse criterio.AplicacaoOrigem = 0 Then
                                             criterio.AplicacaoOrigem = AppItem.E360
                                         End If

                                         session.Update(criterio)
                                     End Sub)

                ' The query is run again so that the flag reflects what is stored after the
                ' updates, not the objects changed in memory.
                allCrit = session.Query(Of AnosCriteriosAvaliacao).ToEnumerable().Where(Function(x) x.AnoLetivo = anoLectivo)

                ' The stored flag and the return value are True only when the recount finds no
                ' record without an origin.
                Dim num As Boolean? = Not allCrit.Any(Function(x) IsNothing(x.AplicacaoOrigem) OrElse x.AplicacaoOrigem = 0)

                ' Saving False keeps the year unmarked, so the next call tries again.
                PreferenceService.Save(key, num)
                Return num
            End Using
        End Function

        Public Shared Function HasUpdatedAplicacaoCriterios(anoLectivo As Integer) As Boolean
            Dim keyAll As String = "CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios_ALL"
            Dim hasUpdatedAll = PreferenceService.Get(Of Boolean?)(keyAll)
            ' A True "_ALL" flag covers every year.
            If hasUpdatedAll Then Return True

            Dim key As String = "CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios_" & anoLectivo

            Dim hasUpdated = PreferenceService.Get(Of Boolean?)(key)

            ' When neither flag is True, execution reaches End Function and returns False, the
            ' Boolean default.
            If hasUpdated Then Return True

        End Function

        Public Shared Sub UpdateAplicacaoCriteriosAll()
            Dim key As String = "CriteriosAvaliacaoHelper.UpdateAplicacaoCriterios_ALL"

            Using session = GLOBAL_.DBSiso.GetSession()
                ' Runs the per-year backfill across all years in a sequential loop.
                Dim allCrit = session.Query(Of AnosCriteriosAvaliacao).ToEnumerable()

                Dim critEmpty = allCrit.Where(Function(x) IsNothing(x.AplicacaoOrigem) OrElse x.AplicacaoOrigem = 0)

                ' With no unset origins, the "_ALL" flag is set and nothing is written.
                If critEmpty.Count = 0 Then
                    PreferenceService.Save(Of Boolean?)(key, True)
                    Exit Sub
                End If

                Dim lstIds = critEmpty.Select(Function(x) x.Id).Distinct

                'Fica a aguardar pelo update. Podia-se colocar numa task mas não garante que estaria atualizado quando o utilizador fosse usar a aplicação

                For Each criterio As AnosCriteriosAvaliacao In allCrit.Where(Function(x) lstIds.Contains(x.Id))
                    If IsNothing(criterio.AplicacaoOrigem) OrElse criterio.AplicacaoOrigem = 0 Then
                        ' Example: a record with AplicacaoOrigem 0 becomes AppItem.E360, while one
                        ' that already has a non-zero origin is rewritten unchanged.
                        criterio.AplicacaoOrigem = AppItem.E360
                    End If

                    session.Update(criterio)
                Next

                ' The flag is set to True after the loop without a recount, unlike the per-year
                ' method.
                PreferenceService.Save(Of Boolean?)(key, True)
            End Using
        End Sub

    End Class

End Namespace
