' Stores and deletes the data behind a student logbook through SubSonic ActiveRecord models. That
' data covers goals, weekly planning entries, resources and activities per lesson slot, assessment
' categories with their sub-items, monitoring records with their daily entries and observations,
' and per-level configuration flags. Most savers follow one pattern: build the model from a key (a
' key with no stored row gives a new record), copy the DTO fields onto it, save when something
' changed, and return or write back the resulting primary key. Several methods look for an
' existing row first, so repeated calls do not add duplicates. Deleting an assessment category
' removes its default sub-item first, and deleting a daily monitoring entry removes the linked
' portfolio before the row.
Imports TalroZo.AlunosOKService.GetAlunosByTurmaResult
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports InovarDal
Imports TalroZo.specs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Namespace CadernetaDoAluno.BusinessLayer


    Public Class CadernetaBll


        ''' <summary>
        ''' Returns 0 without saving when a goal with the same description, level, discipline and
        ''' year already exists. This check also runs when id points at an existing goal, so saving
        ''' that goal again with unchanged values returns 0. Otherwise the goal with key id is
        ''' loaded or created, filled and saved, and its key is returned.
        ''' </summary>
        Public Function GravaMeta(id As Integer, descricao As String, idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer) As Integer
            If MetaExiste(descricao, idNivel, idDisciplina, anoLectivo) Then
                Return 0
            End If
            Dim oMeta As New InovarDal.DALENSINOBASICO.Meta(id)
            oMeta.Descricao = descricao
            oMeta.Fk_Disciplina = idDisciplina
            oMeta.Fk_NivelEnsino = idNivel
            oMeta.AnoLectivo = anoLectivo
            ' When no assigned value differs from the loaded row, nothing is written and the
            ' stored key is still returned.
            If oMeta.IsDirty Then oMeta.Save()
            Return oMeta.Pk_Meta
        End Function

        Public Sub ApagaMeta(idMeta As Integer)
            ActiveRecord(Of InovarDal.DALENSINOBASICO.Meta).Delete(idMeta)
        End Sub

        ''' <summary>
        ''' Builds a SELECT filtered on all four columns and reads its scalar as Boolean; with no
        ''' matching row the scalar is empty and the result is False.
        ''' </summary>
        Public Function MetaExiste(descricao As String, idNivelEnsino As Integer, idDisciplina As Integer, ano As Integer) As Boolean

            Return DB.Select.From(Meta.Schema).Where(Meta.Columns.Descricao).IsEqualTo(descricao).And(Meta.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(Meta.Columns.AnoLectivo).IsEqualTo(ano).And(Meta.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino).ExecuteScalar(Of Boolean)

        End Function
        ''' <summary>
        ''' Each DTO holds the key of a DescritorMetaTempoLetivo row to delete; an empty list
        ''' deletes nothing.
        ''' </summary>
        Public Sub RemovePlanificacaoSemanalMetas(l As List(Of DALDTOs.DtoTemposPlanificacaoDiariaMetas))
            For Each s As DALDTOs.DtoTemposPlanificacaoDiariaMetas In l
                ActiveRecord(Of DescritorMetaTempoLetivo).Delete(s.IdTemposPlanificacaoDiaria)
            Next
        End Sub
        ''' <summary>
        ''' Walks every day of every discipline DTO. A day marked off that has a stored key has its
        ''' weekly planning row deleted, and a day marked off without a key is skipped. A day marked
        ''' on gets a row for the lesson slot that the service finds for that class, discipline,
        ''' level and date between dataInicio and dataFim.
        ''' </summary>
        Public Sub SavePlanificacao(dtos As List(Of DALDTOs.DtoPlanificacaoSemanalNew), pkTurma As Integer, dataInicio As Date, dataFim As Date)
            Dim service As New CadernetaService()
            For Each s In dtos

                Dim idDisciplina = s.IdDisciplina
                Dim idNivelEnsino = s.IdNivelEnsino
                Dim oIdTurma As Integer = pkTurma
                For Each dia In s.ListaDias
                    If dia.Estado = False Then
                        If dia.IdDiasPlanificacaoSemanal = 0 Then
                            Continue For
                        End If

                        RemovePlanificacaoSemanalByID(dia.IdDiasPlanificacaoSemanal)
                    Else
                        Dim tempo = service.GetTempoDisciplinaDia(oIdTurma, CDate(dia.DiaMes), dataInicio, dataFim, idNivelEnsino, idDisciplina)
                        ' A zero slot means the service found no lesson of this discipline on that
                        ' day, so nothing is planned for it.
                        If CInt(tempo) <> 0 Then
                            SavePlanificacaSemanal(dia.DiaMes, dia.IdPlanificacaoMensal, CInt(tempo), oIdTurma)
                        End If
                    End If
                Next
            Next
        End Sub
        Private Sub RemovePlanificacaoSemanalByID(id As Integer)
            ActiveRecord(Of PlanificacaoSemanal).Delete(id)
        End Sub
        ''' <summary>
        ''' Inserts a weekly planning row only when no row has the same monthly plan, day text,
        ''' lesson slot and class, so a second call for the same day does nothing. The day is stored
        ''' and compared as text, so two differently formatted strings for one date count as
        ''' different days.
        ''' </summary>
        Public Sub SavePlanificacaSemanal(dia As String, idMensal As Integer, idTempoLectivo As Integer, idTurma As Integer)

            If EstaPlanificacaoJaExiste(dia, idMensal, idTempoLectivo, idTurma) Then
                Return
            End If

            Dim p As New PlanificacaoSemanal()
            p.Fk_PlanificacaoMensal = idMensal
            p.Fk_Turma = idTurma
            p.Fk_TempoLectivo = idTempoLectivo
            p.DiaDoAno = dia
            ' A model built with the parameterless constructor is new, so every row that passes
            ' the existence check is saved.
            If p.IsNew Then p.Save()

        End Sub
        Private Function EstaPlanificacaoJaExiste(dia As String, idMensal As Integer, idTempoLectivo As Integer, idTurma As Integer) As Boolean
            Return DB.Select.From(PlanificacaoSemanal.Schema).Where(PlanificacaoSemanal.Columns.Fk_PlanificacaoMensal).IsEqualTo(idMensal).And(PlanificacaoSemanal.Columns.DiaDoAno).IsEqualTo(dia).And(PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma).And(PlanificacaoSemanal.Columns.Fk_TempoLectivo).IsEqualTo(idTempoLectivo).ExecuteScalar(Of Boolean)()
        End Function

        ''' <summary>
        ''' Inserts one link row per DTO without a duplicate check, so repeated calls store repeated
        ''' links.
        ''' </summary>
        Public Sub SaveRecursosPorTempoLectivo(l As List(Of DALDTOs.DTORecursoPlanificacao))

            For Each r In l
                Dim oModel = New RecursosDiasTempo()
                oModel.Fk_Recurso = r.IdRecurso
                oModel.Fk_DiasTemposLectivos = r.IdDiasTemposLectivos
                oModel.Save()
            Next

        End Sub
        ''' <summary>
        ''' Same as SaveRecursosPorTempoLectivo for goal-based slots: one new row per DTO and no
        ''' duplicate check.
        ''' </summary>
        Public Sub SaveRecursosPorTempoLectivoMetas(l As List(Of DALDTOs.DtoRecursoDiaMetas))

            For Each r In l
                Dim oModel = New DescritorMetaTempoLetivoRecurso()
                oModel.Fk_Recurso = r.FK_Recurso
                oModel.Fk_Turma = r.FK_Turma
                oModel.HoraInicio = r.HoraInicio
                oModel.HoraTermo = r.HoraTermo
                oModel.DiaDoAno = r.DiaDoAno

                oModel.Save()
            Next

        End Sub
        ''' <summary>
        ''' Loads the activity by PK_AtividadeMeta (a new one when that key has no row), overwrites
        ''' every field from the DTO and returns the key, which is the new key after an insert.
        ''' </summary>
        Public Function SaveActividadesDiaTempoMetas(d As DALDTOs.DTOAtividadesMetas) As Integer

            Dim model As New AtividadesMeta(d.PK_AtividadeMeta)
            model.HoraInicio = d.HoraInicio
            model.HoraTermo = d.HoraTermo
            model.Actividades = d.Atividades
            model.Fk_Sumario = d.FK_Sumario
            model.Fk_Turma = d.FK_Turma
            model.DiaDoAno = d.DiaDoAno
            If model.IsDirty Then model.Save()
            Return model.Pk_AtividadesMetas
        End Function
        ''' <summary>
        ''' Changes only the summary link of the lesson-slot row with key idDiaTempo and returns
        ''' that row's key.
        ''' </summary>
        Public Function SaveIdSumarioEmTempoDia(idDiaTempo As Integer, idSumario As Integer) As Integer

            Dim model As New DiasTemposLectivo(idDiaTempo)
            model.Fk_Sumario = idSumario
            If model.IsDirty Then model.Save()
            Return model.Pk_DiasTemposLectivos
        End Function
        ''' <summary>
        ''' Unlike SaveActividadesDiaTempoMetas, this sets only the summary link and leaves the
        ''' stored times, text and class as they are.
        ''' </summary>
        Public Function SaveIdSumarioEmTempoDiaMetas(d As DALDTOs.DTOAtividadesMetas) As Integer

            Dim model As New AtividadesMeta(d.PK_AtividadeMeta)
            model.Fk_Sumario = d.FK_Sumario
            If model.IsDirty Then model.Save()
            Return model.Pk_AtividadesMetas
        End Function
        ''' <summary>
        ''' Deletes by IdRecursoDia, the key of the link row, not by the resource key.
        ''' </summary>
        Public Sub RemoveRecursosPorTempoLectivo(l As List(Of DALDTOs.DTORecursoPlanificacao))

            For Each r In l
                ActiveRecord(Of RecursosDiasTempo).Delete(r.IdRecursoDia)
            Next

        End Sub
        Public Sub RemoveRecursosPorTempoLectivoMetas(l As List(Of DALDTOs.DtoRecursoDiaMetas))

            For Each r In l
                ActiveRecord(Of DescritorMetaTempoLetivoRecurso).Delete(r.PK_RecursoDia)
            Next

        End Sub
        ''' <summary>
        ''' Saves each assessment category and adds one default sub-item to each category inserted
        ''' by this call.
        ''' </summary>
        Public Sub SaveAvaliacoes(l As List(Of DALDTOs.DtoAvaliacoes))

            For Each avaliacao In l
                ' IdAvaliacao selects the row to update; a key with no row gives a new category.
                Dim model As New Avaliaco(avaliacao.IdAvaliacao)
                model.AnoLectivo = avaliacao.AnoLectivo
                model.Fk_NivelDeEnsino = avaliacao.IdNivel
                model.Sigla = avaliacao.Sigla
                model.Texto = avaliacao.Texto
                ' This flag is read before Save, which clears the new-record state; read
                ' afterwards it would be False and the default sub-item would never be added.
                Dim isNew = model.IsNew
                If model.IsDirty Then model.Save()
                If isNew Then AddSubAvaliacaoDefault(model.Pk_Avaliacao)


            Next

        End Sub
        ''' <summary>
        ''' Creates or updates the sub-item keyed by IdAvaliacaoSubCatgoria. No duplicate check runs
        ''' here; SubAvaliacaoExists is the separate lookup for that.
        ''' </summary>
        Public Sub SaveSubAvaliacao(dto As DALDTOs.DtoAvaliacoesSubCategorias)
            Dim model As New ItemsAvaliacao(dto.IdAvaliacaoSubCatgoria)
            model.Sigla = dto.Sigla
            model.Texto = dto.Texto
            model.MostrarNaPauta = dto.aparecernapauta
            model.Fk_Avaliacao = dto.IdAvaliacao
            If model.IsDirty Then model.Save()

        End Sub
        ''' <summary>
        ''' The default sub-item has empty sigla and text, carries the default flag and is shown on
        ''' the grade sheet; RemoveAvaliacao uses the flag to find and delete it.
        ''' </summary>
        Public Sub AddSubAvaliacaoDefault(idAvaliacao As Integer)
            Dim model As New ItemsAvaliacao(0)
            model.Sigla = ""
            model.Texto = ""
            model.SubAvaliacaoDefault = True
            model.MostrarNaPauta = True
            model.Fk_Avaliacao = idAvaliacao
            If model.IsDirty Then model.Save()

        End Sub
        ''' <summary>
        ''' Returns the key of a sub-item with the same sigla and text in the given category, or 0
        ''' when none matches.
        ''' </summary>
        Public Function SubAvaliacaoExists(sigla As String, texto As String, categeroria As Integer) As Integer
            Return DB.Select(ItemsAvaliacao.Columns.Pk_ItemAvaliacao).From(ItemsAvaliacao.Schema).Where(ItemsAvaliacao.Columns.Sigla).IsEqualTo(sigla).And(ItemsAvaliacao.Columns.Texto).IsEqualTo(texto).And(ItemsAvaliacao.Columns.Fk_Avaliacao).IsEqualTo(categeroria).ExecuteScalar(Of Integer)()
        End Function

        Public Sub RemoveRecurso(idRecurso As Integer)
            ActiveRecord(Of InovarDal.DALENSINOBASICO.Recurso).Delete(idRecurso)
        End Sub
        ''' <summary>
        ''' A category can be removed only when no daily monitoring entry references it.
        ''' </summary>
        Public Function CanRemoveAvaliacao(idAvaliacao As Integer) As Boolean
            Return Not DB.Select.From(MonitorizacaoDium.Schema).Where(MonitorizacaoDium.Columns.Fk_Avaliacao).IsEqualTo(idAvaliacao).ExecuteScalar(Of Boolean)
        End Function
        ''' <summary>
        ''' Deletes the category's flagged default sub-items first, then the category itself.
        ''' Sub-items added through SaveSubAvaliacao are not deleted here.
        ''' </summary>
        Public Sub RemoveAvaliacao(idAvaliacao As Integer)
            DB.Delete().From(ItemsAvaliacao.Schema).Where(ItemsAvaliacao.Columns.Fk_Avaliacao).IsEqualTo(idAvaliacao).And(ItemsAvaliacao.Columns.SubAvaliacaoDefault).IsEqualTo(1).Execute()
            ActiveRecord(Of InovarDal.DALENSINOBASICO.Avaliaco).Delete(idAvaliacao)
        End Sub
        'Savers para monitorizacao
        Public Function SaveMonitorizacao(dto As DALDTOs.DtoMonitorizacao) As DALDTOs.DtoMonitorizacao

            ' Saves the monitoring record and writes its key back into the same DTO, so after an
            ' insert the caller holds the new key.
            Dim model As New Monitorizacao(dto.IdMonitorizacao)
            model.Observacaoes = dto.Obs
            model.Mes = dto.Mes
            model.AnoLectivo = dto.AnoLectivo
            model.Fk_Descritor = dto.IdDescritor
            model.Fk_Aluno = dto.IdAluno
            If model.IsDirty Then model.Save()

            dto.IdMonitorizacao = model.Pk_Monitorizacao
            Return dto
        End Function
        Public Function SaveMonitorizacaoCreche(dto As DALDTOs.DtoMonitorizacao, idDominio As Integer) As DALDTOs.DtoMonitorizacao

            ' Same pattern as SaveMonitorizacao for the creche table, with the domain passed
            ' separately and no observations field.
            Dim model As New MonitorizacaoCreche(dto.IdMonitorizacao)
            model.Fk_Dominio = idDominio
            model.Mes = dto.Mes
            model.AnoLectivo = dto.AnoLectivo
            model.Fk_Descritor = dto.IdDescritor
            model.Fk_Aluno = dto.IdAluno
            If model.IsDirty Then model.Save()

            dto.IdMonitorizacao = model.Pk_MonitorizacaoCreche
            Return dto
        End Function
        Public Function SaveObsMonitorizacao(dto As DALDTOs.DtoDescritoresPorNivelDisciplina) As DALDTOs.DtoDescritoresPorNivelDisciplina


            ' Takes the year and the student from the DTO's nested monitoring object, which
            ' therefore has to be set; SaveObsMonitorizacaoPorMes takes both as arguments instead.
            Dim model As New ObservacoesDescritoresMonitorizacao(dto.IdTextoObs)
            model.Texto = dto.TextoObsPorDominio
            model.TextoDescritor = dto.TextoObsPorDescritor
            model.TextoConteudo = dto.TextoObsPorConteudo
            model.AnoLectivo = dto.ListaMonitorizacaoProDescritor.AnoLectivo
            model.Fk_Dominio = dto.IdDominio
            model.Fk_Descritor = dto.IdDescritor
            model.Fk_Conteudo = dto.IdConteudo
            model.Fk_Aluno = dto.ListaMonitorizacaoProDescritor.IdAluno
            If model.IsDirty Then model.Save()

            dto.IdTextoObs = model.Pk_ObservacoesDescritoresMonitorizacao
            Return dto
        End Function
        Public Function SaveObsMonitorizacaoPorMes(dto As DALDTOs.DtoDescritoresPorNivelDisciplina, idAluno As Integer, anoLectivo As Integer) As DALDTOs.DtoDescritoresPorNivelDisciplina


            Dim model As New ObservacoesDescritoresMonitorizacao(dto.IdTextoObs)
            model.Texto = dto.TextoObsPorDominio
            model.TextoDescritor = dto.TextoObsPorDescritor
            model.TextoConteudo = dto.TextoObsPorConteudo
            model.AnoLectivo = anoLectivo
            model.Fk_Dominio = dto.IdDominio
            model.Fk_Descritor = dto.IdDescritor
            model.Fk_Conteudo = dto.IdConteudo
            model.Fk_Aluno = idAluno
            If model.IsDirty Then model.Save()

            dto.IdTextoObs = model.Pk_ObservacoesDescritoresMonitorizacao
            Return dto
        End Function
        ''' <summary>
        ''' Saves by the DTO's own day key. A key with no stored row always inserts, even when an
        ''' entry for the same monitoring and date already exists; SaveMonitorizacaoDiasNew looks
        ''' that entry up instead.
        ''' </summary>
        Public Function SaveMonitorizacaoDias(d As DALDTOs.DtoMonitorizacaoDias, data As String) As DALDTOs.DtoMonitorizacaoDias
            ' The date text is stored unchanged in both the DTO and the row.
            d.Data = data
            Dim model As New MonitorizacaoDium(d.IdMonitorizacaoDias)
            model.Fk_Monitorizacao = d.IdMonitorizacao
            model.ObsAvaliacao = d.ObsAvaliacao
            model.Data = data
            model.Fk_Avaliacao = d.IdAvaliacao

            If model.IsDirty Then model.Save()
            d.IdMonitorizacaoDias = model.Pk_DiaMonitorizacao

            Return d
        End Function
        Public Sub RemoveMonitorizacaoDiasNew(idMonitorizacaoDia As Integer)
            ActiveRecord(Of MonitorizacaoDium).Delete(idMonitorizacaoDia)
        End Sub
        ''' <summary>
        ''' Ignores IdMonitorizacaoDias and looks for this monitoring record's entry on the same
        ''' date, so a second call for one day updates that entry instead of adding another.
        ''' </summary>
        Public Function SaveMonitorizacaoDiasNew(d As DALDTOs.DtoMonitorizacaoDias, data As String) As DALDTOs.DtoMonitorizacaoDias
            d.Data = data

            ' The date text is parsed by CDateMinha and reformatted by To_ddmmyyyy_ZeroPadded
            ' before the lookup.
            Dim idMonitoriazacao As Integer = ExistsMonitorizacaoDias(d.IdMonitorizacao, Dates.To_ddmmyyyy_ZeroPadded(UtilService.CDateMinha(data)))

            ' When the lookup returns 0, a new entry is created.
            Dim model As New MonitorizacaoDium(idMonitoriazacao)
            model.Fk_Monitorizacao = d.IdMonitorizacao
            model.ObsAvaliacao = d.ObsAvaliacao
            model.Data = data
            model.Fk_Avaliacao = d.IdAvaliacao

            If model.IsDirty Then model.Save()
            d.IdMonitorizacaoDias = model.Pk_DiaMonitorizacao

            Return d
        End Function
        ''' <summary>
        ''' Appends a parameterised WHERE to the SELECT that SubSonic generates. The stored Data
        ''' text and the argument are both converted with SQL Server style 105 (dd-mm-yyyy), so rows
        ''' match by date value rather than by exact text.
        ''' </summary>
        Private Function ExistsMonitorizacaoDias(idMonitoriazacao As Integer, dia As String) As Integer
            Dim suery = DB.Select(MonitorizacaoDium.Columns.Pk_DiaMonitorizacao).From(MonitorizacaoDium.Schema).BuildSqlStatement() & " WHERE " & MonitorizacaoDium.Columns.Fk_Monitorizacao & " = @idMonitoriazacao AND CONVERT(DATETIME," & MonitorizacaoDium.Columns.Data & ", 105) = CONVERT(DATETIME, @dia, 105)"
            Dim uts As New UtilService
            Dim dt As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, suery, SQL.Parameter(Of Integer)("idMonitoriazacao", idMonitoriazacao), SQL.Parameter(Of String)("dia", dia))
            If dt.Rows.Count = 0 Then Return 0
            ' Returns the first matching key, or 0 when the column value cannot be read.
            Return DataRows.Try(dt.Rows(0), MonitorizacaoDium.Columns.Pk_DiaMonitorizacao, 0)
        End Function
        ''' <summary>
        ''' Removes the linked portfolio through PortfoliosService first, then deletes the daily
        ''' monitoring row whose key is idMonitorizacao.
        ''' </summary>
        Public Sub RemoveMonitorizacaoDias(idMonitorizacao As Integer, dtoPortfolio As DALDTOs.DtoPortfolioAluno)

            Dim service = New PortfoliosService
            service.RemovePortfolio(dtoPortfolio)


            ActiveRecord(Of MonitorizacaoDium).Delete(idMonitorizacao)
        End Sub
        ''' <summary>
        ''' Creche counterpart of RemoveMonitorizacaoDias; the row is deleted from
        ''' MonitorizacaoCrecheDium.
        ''' </summary>
        Public Sub RemoveMonitorizacaoDiasCreche(idMonitorizacao As Integer, dtoPortfolio As DALDTOs.DtoPortfolioAluno)

            Dim service = New PortfoliosService
            service.RemovePortfolio(dtoPortfolio)


            ActiveRecord(Of MonitorizacaoCrecheDium).Delete(idMonitorizacao)
        End Sub

        ''' <summary>
        ''' Like SaveMonitorizacaoDias, this saves by the DTO's day key without a date lookup and
        ''' writes the resulting key back.
        ''' </summary>
        Public Function SaveMonitorizacaoDiasCreche(d As DALDTOs.DtoMonitorizacaoDias, data As String) As DALDTOs.DtoMonitorizacaoDias
            d.Data = data
            Dim model As New MonitorizacaoCrecheDium(d.IdMonitorizacaoDias)
            model.Fk_MonitorizacaoCreche = d.IdMonitorizacao
            model.Data = data
            model.Fk_Avaliacao = d.IdAvaliacao
            model.ObsAvaliacao = d.ObsAvaliacao
            If model.IsDirty Then model.Save()
            d.IdMonitorizacaoDias = model.Pk_MonitorizacaoCrecheDia

            Return d
        End Function
        ''' <summary>
        ''' This configuration saver and the ones after it call Save without checking IsDirty.
        ''' </summary>
        Public Sub SavePermitionsState(d As DALDTOs.DtoPermicoesHorarios)
            Dim model As New PermicoesActividadesDia(d.IdPermicao)
            model.Fk_Escola = d.IdEscola
            model.TemActividadesAoSabado = d.Estado
            model.Save()
        End Sub
        Public Sub SaveConfigMetas(d As DALDTOs.DtoConfiguracoesMetas)
            Dim model As New ConfiguracoesMeta(d.IdConfiguracaoMetas)
            model.Fk_NivelDeEnsino = d.IdNivel
            model.AvaliaPorMetas = d.AvaliaPorDescritor

            model.AnoLectivo = d.AnoLectivo
            model.Save()
        End Sub
        Public Sub SaveRelationsResultadosMetas(d As DALDTOs.DtoRelacionamentosResultadosMetas)
            Dim model As New RelacionamentosResultado(d.IdRelacaoResultados)
            model.Fk_NivelEnsino = d.IdNivelEnsino
            model.SoUsaNivelDeEnsino = d.RelacionaSoComNivelEnsino
            model.Save()
        End Sub
        Public Sub SaveRelationsPlanificacoes(d As DALDTOs.DtoConfiguracoesPlanificacao)
            Dim model As New ConfiguracoesPlanificaco(d.IdConfigPlanificacao)
            model.Fk_NivelDeEnsino = d.IdNivelEnsino
            model.PlanificaPorDiaETempo = d.PlanificaPorDiaETempo
            model.Save()
        End Sub
        Public Sub SaveConfigObs(d As DALDTOs.DtoConfiguracoesMonitorizacao)
            Dim model As New ConfiguracoesObsMonitorizacao(d.IdConfiguracaoMonitorizacao)
            model.Fk_NivelDeEnsino = d.IdNivel
            model.RelacionaComDescritor = d.ObsPorDescritor
            model.RelacionaComConteudo = d.ObsPorConteudo
            model.RelacionaComDominio = d.ObsPorDominio
            model.AnoLectivo = d.AnoLectivo
            model.Save()
        End Sub

    End Class
End Namespace
