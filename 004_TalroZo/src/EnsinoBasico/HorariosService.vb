' Builds a teacher's schedule for a date range by merging regular schedule entries with entries
' taken from lesson summaries, then grouping entries that share a slot. Summary entries are
' filtered, and their class name and year label are filled in according to the application they
' came from. Grouping uses a composite string key in a dictionary, where each key produces one
' DTOHorarioDocenteConjunto. The other two methods call the filtered Get_HorarioDocente overload,
' one with no extra filter and one restricted to non-lesson activities or support groups.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class HorariosService

#Region "Get"
    ''' <summary>
    ''' The result is the dictionary's values, so it has one entry per distinct grouping key; every
    ''' ungroupable entry gets its own key.
    ''' </summary>
    Public Function Get_HorarioDocenteConjuntoAgrupado(pkDocente As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioDocenteConjunto)
        Dim resultado As New List(Of DTOHorarioDocenteConjunto)
        Dim tempDictionary As New Dictionary(Of String, DTOHorarioDocenteConjunto)
        Dim cleanList As List(Of DTOHorarioDocente) = Get_HorarioDocente(pkDocente, dataInicio, dataTermo)

        ' Summary entries are cleaned and enriched in place before being appended to cleanList.
        Dim listaComSumarios As List(Of DTOHorarioDocente) = GetSumarios(pkDocente, dataInicio, dataTermo)

        'Limpar aulas que podiam existir no Inovar antigo
        listaComSumarios.RemoveAll(Function(x) x.FK_OfertaTurno <= 0)
        listaComSumarios.RemoveAll(Function(x) x.FK_CicloAnoLetivo <= 0)

        'Limpar actividades lectivas e não lectivas lançadas neste lado
        listaComSumarios.RemoveAll(Function(x) x.FK_Turma > 0 AndAlso x.FK_Disciplina > 0)
        listaComSumarios.RemoveAll(Function(x) x.FK_Turma <= 0 AndAlso x.FK_ActividadeNaoLectiva <= 0)

        ' Once any entry matches, every entry in the list is renamed, not only the matching ones.
        If (listaComSumarios.Any(Function(x) x.FK_ProfessorActividadeNaoLectiva > 0 AndAlso x.FK_Turma > 0)) Then
            For Each item In listaComSumarios
                If item.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.GestaoDeSumarios Then
                    item.Turma = New BriteRix.DAL.TurmaService().DaNomeDaTurma(item.FK_Turma, False)
                    item.Ano = ""
                Else
                    Dim turma As New Turma(item.FK_Turma)
                    item.Turma = turma.Designacao
                    item.Ano = New NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma
                End If
            Next

        End If

        If (listaComSumarios.Any(Function(x) x.FK_ActividadeNaoLectiva > 0 AndAlso x.FK_Turma > 0 AndAlso x.FK_ProfessorActividadeNaoLectiva <= 0)) Then

            ' These id sets bound the lookup so it only covers activities and classes present in
            ' the list.
            Dim idsActNaoLectivasDoBuggedDocente As IEnumerable(Of Integer) = listaComSumarios.Distinct(Function(x) x.FK_ActividadeNaoLectiva)
            Dim idsTurmas As IEnumerable(Of Integer) = listaComSumarios.Distinct(Function(x) x.FK_Turma)

            'Obter as Actividades Não Lectivas que estão lançadas no Gestao de Horários
            Dim daoPNL As New Dictionary(Of String, Integer) 'key fk_actiavidadenaolectiva and fk_turma, Value=AppItem
            ' Keys are built as activity id, an underscore, then class id, for example activity 12
            ' with class 7 gives "12_7"; the value is the origin application code.
            daoPNL = (New ProfessorService).Get_AppItem_ActividadesNaoLectivas(pkDocente, idsActNaoLectivasDoBuggedDocente, idsTurmas)

            'Actualizar as actividades Não Lectivas que estão a nulo
            For Each item In listaComSumarios
                ' Entries with no matching key keep their current origin and names.
                Dim key As String = item.FK_ActividadeNaoLectiva & "_" & item.FK_Turma
                If daoPNL.ContainsKey(key) Then
                    Dim appOrigem As Integer = daoPNL(key)
                    item.AplicacaoOrigem = appOrigem

                    If item.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.GestaoDeSumarios Then
                        item.Turma = New BriteRix.DAL.TurmaService().DaNomeDaTurma(item.FK_Turma, False)
                        item.Ano = ""
                    Else
                        Dim turma As New Turma(item.FK_Turma)
                        item.Turma = turma.Designacao
                        item.Ano = New NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma
                    End If

                End If
            Next

        End If


        cleanList.AddRange(listaComSumarios)

        Dim servUtil As New UtilService
        Dim pksAnosVocacionais As List(Of Integer)
        Dim pksAnosCEF As List(Of Integer)


        pksAnosVocacionais = servUtil.GetPKsAnosNiveisEscolares(NivelEnsino.Vocacional)
        pksAnosCEF = servUtil.GetPKsAnosNiveisEscolares(NivelEnsino.CEF)

        ' The set gives fast membership tests in the loop, while the vocational list is searched
        ' linearly.
        Dim hsPKsCEF As New HashSet(Of Integer)(pksAnosCEF)

        For Each item In cleanList
            Dim key As String = ""
            ' For these years the class is part of the key, so the same slot and subject in two
            ' classes stays separate; in other years those entries merge.
            If hsPKsCEF.Contains(item.FKAno) Then
                key = String.Join("##", item.DataInicio().ToString(), item.FK_Turma, item.FK_Disciplina, item.FK_GrupoOpcaoDisciplinar)
            Else
                key = String.Join("##", item.DataInicio().ToString(), item.FK_Disciplina, item.FK_GrupoOpcaoDisciplinar)
            End If
            Dim isVoc As Boolean = pksAnosVocacionais.Contains(item.FKAno)

            ' AndAlso binds tighter than OrElse, so this reads as (no support group and no
            ' activity and not vocational) or origin is AgrupamentoComedoria; a fresh GUID key
            ' keeps such entries from ever merging.
            If item.GrupoApoio = "" AndAlso item.FK_ActividadeNaoLectiva <= 0 AndAlso Not isVoc OrElse item.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.AgrupamentoComedoria Then
                key = Guid.NewGuid().ToString()
            End If

            ' A repeated key adds the entry's class, schedule, offer, year, shift and support
            ' group to the existing group instead of creating a new one.
            If tempDictionary.ContainsKey(key) Then
                tempDictionary(key).AddAll(item.FK_Turma, item.Turma, item.PK_Horario, item.FK_OfertaTurno, item.FK_OfertaCurricular, item.Ano, item.NumeroTurno, item.GrupoApoio)
            Else
                tempDictionary(key) = New DTOHorarioDocenteConjunto(item)
            End If
        Next

        resultado = tempDictionary.Values.ToList()

        Return resultado
    End Function

    ''' <summary>
    ''' Passing an empty filter list applies no extra condition.
    ''' </summary>
    Public Function Get_HorarioDocente(pkDocente As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioDocente)
        Return Get_HorarioDocente(New List(Of String), pkDocente, dataInicio, dataTermo)
    End Function

    Public Function Get_HorarioDocenteCargosOuApoios(pkDocente As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioDocente)
        Dim filtroExtra As New List(Of String)
        ' The parentheses keep the OR as one condition when combined with other conditions, so
        ' only entries with a non-lesson activity or a non-empty support group are returned.
        filtroExtra.Add("(" & Horario.Columns.Fk_ActividadeNaoLectiva & " > 0 OR " & Horario.Columns.GrupoApoio & " <> '')")
        Return Get_HorarioDocente(filtroExtra, pkDocente, dataInicio, dataTermo)
    End Function

#End Region


End Class
End Namespace
