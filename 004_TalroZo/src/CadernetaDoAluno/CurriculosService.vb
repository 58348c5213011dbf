' Maintains a school's qualitative grading scale and a hierarchy of domains, objectives and
' descriptors. Each grade of type 5 is one record, paired with an integer correspondence record
' and tied to teaching levels through a separate link table. Saving writes the grades first, then
' their correspondences, then the level links. Reading joins the three tables back into DTOs
' sorted by Ordem. Deleting removes the level link before the grade and its correspondences. Each
' Save_ method maps one DTO onto one record, saves it under the given user and returns the key,
' which the caller passes as the parent key at the next level.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace CadernetaDoAluno
    Public Class CurriculosService

        ''' <summary>
        ''' Changes the DTOs passed in by writing each saved key back into them. After the call, the
        ''' caller's list holds the keys of any newly inserted grades and correspondences.
        ''' </summary>
        Public Sub GravaNotasAvaliacaoQualitativa(ByVal lTipoAv As List(Of DTOTipoAvaliacaoCorrespondencia), ByVal pkEscola As Integer, ByVal pkNivelEnsino As Integer)
            Dim lAnosPlanificacao As New DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativaCollection
            For Each item In lTipoAv
                ' The grade record is loaded by the key the DTO carries, and its fields are then
                ' overwritten from the DTO.
                Dim objAnoPlanificacao As New DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa(item.PK_TipoAvaliacao)
                objAnoPlanificacao.Valor = item.Valor
                objAnoPlanificacao.Descricao = item.Descricao
                ' The type is always set to 5, the same value DaListaNotasAvaliacaoQualitativa
                ' filters on, so grades saved here are the ones that method returns.
                objAnoPlanificacao.Fk_TipoAvaliacao = 5
                objAnoPlanificacao.Fk_Escola = pkEscola
                objAnoPlanificacao.NotaPositiva = item.NotaPositiva
                objAnoPlanificacao.Ordem = item.Ordem
                objAnoPlanificacao.Activo = item.Activo

                ' A record is written only when a field changed. Its key is still read below, so
                ' records that did not change still get a correspondence and a level link.
                If objAnoPlanificacao.IsDirty Then
                    objAnoPlanificacao.Save()
                End If

                ' The key must be written back before the correspondence is built, because the
                ' correspondence uses it as its foreign key. A newly inserted grade would
                ' otherwise be linked through the stale key the DTO held before saving.
                item.PK_TipoAvaliacao = objAnoPlanificacao.Pk_TabelaAvaliacaoQuantitativaQualitativa

                ' Every grade is collected, saved or not, because the loop that follows gives each
                ' one a level link.
                lAnosPlanificacao.Add(objAnoPlanificacao)


                ' The correspondence is loaded by its own key, held in the DTO, and is handled
                ' apart from the grade's key.
                Dim objCorrespondencia As New DALENSINOBASICO.CorrespondenciaValorAvaliacao(item.PK_CorrespondenciaValorAvaliacao)
                objCorrespondencia.Fk_TabelaAvaliacaoQuantitativaQualitativa = item.PK_TipoAvaliacao
                objCorrespondencia.ValorInteiro = item.ValorCorrespondencia

                If objCorrespondencia.IsDirty Then
                    objCorrespondencia.Save()
                End If
                ' Writing the key back lets a later call with the same DTOs load this
                ' correspondence instead of starting from the old key.
                item.PK_CorrespondenciaValorAvaliacao = objCorrespondencia.Pk_CorrespondenciaValorAvaliacao

            Next

            'vamos buscar os que já existem para o nivel de ensino para os nao apagar
            Dim ListaIdsAv = DALENSINOBASICO.DB.Select(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Pk_AvaliacaoQualitativaNivelEnsino + " AS PK",
                                                       DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa + " AS FK_Av") _
                              .From(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Schema) _
                              .Where(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino) _
                              .And(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa) _
                              .[In](lAnosPlanificacao.Select(Function(x) x.Pk_TabelaAvaliacaoQuantitativaQualitativa)) _
                              .ExecuteDataSet().Tables(0)

            ' When a link for this grade and level already exists, its key is reused so BatchSave
            ' updates that link. A grade with no link gets id 0.
            Dim lTEnsinoAnosPlanificacao As New DALENSINOBASICO.AvaliacaoQualitativaNivelEnsinoCollection
            For Each itemAnoPlanificacao In lAnosPlanificacao
                Dim idRegisto = 0

                ' The filter uses the FK_Av alias given in the query. Example: a grade key of 12
                ' gives the filter "FK_Av = 12", which matches at most the links for that grade
                ' within this level.
                Dim RowRegisto = ListaIdsAv.Select("FK_Av = " & itemAnoPlanificacao.Pk_TabelaAvaliacaoQuantitativaQualitativa)
                If RowRegisto.Length > 0 Then
                    ' Falls back to 0 when the PK cell cannot be read as an Integer.
                    idRegisto = DataRows.Try(Of Integer)(RowRegisto(0), "PK", 0)
                End If

                Dim objAvEnsino As New DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino(idRegisto)
                objAvEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativa = itemAnoPlanificacao.Pk_TabelaAvaliacaoQuantitativaQualitativa
                objAvEnsino.Fk_NivelEnsino = pkNivelEnsino
                lTEnsinoAnosPlanificacao.Add(objAvEnsino)
            Next
            ' All level links are saved together in one batch, after the grades and
            ' correspondences were saved one by one.
            lTEnsinoAnosPlanificacao.BatchSave()
        End Sub

        ''' <summary>
        ''' Uses type 5, the same value GravaNotasAvaliacaoQualitativa assigns to every grade it
        ''' saves.
        ''' </summary>
        Public Function DaListaNotasAvaliacaoQualitativa(ByVal pkEscola As Integer, ByVal pkNivelEnsino As Integer, ByVal todos As Boolean) As List(Of DTOTipoAvaliacaoCorrespondencia)
            Return DaListaNotasAvaliacao(pkEscola, pkNivelEnsino, todos, 5)
        End Function

        ''' <summary>
        ''' The inner join to the level link limits the results to grades linked to pkNivelEnsino.
        ''' The left join keeps grades that have no correspondence, and the defaults below fill in
        ''' for them.
        ''' </summary>
        Public Function DaListaNotasAvaliacao(ByVal pkEscola As Integer, ByVal pkNivelEnsino As Integer, ByVal todos As Boolean, ByVal fktipoav As Integer) As List(Of DTOTipoAvaliacaoCorrespondencia)
            Dim lAnosPlanificacao As New List(Of DTOTipoAvaliacaoCorrespondencia)
            Dim objQr = DALENSINOBASICO.DB.Select(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa + " Pk_TabelaAvaliacaoQuantitativaQualitativa",
                                                  DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor + " Valor",
                                                  DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao + " Descricao",
                                                  DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva + " NotaPositiva",
                                                  DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem + " Ordem",
                                                  DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo + " Activo",
                                                  DALENSINOBASICO.CorrespondenciaValorAvaliacao.Columns.Pk_CorrespondenciaValorAvaliacao,
                                                  DALENSINOBASICO.CorrespondenciaValorAvaliacao.Columns.ValorInteiro) _
                               .From(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                               .InnerJoin(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                               .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaValorAvaliacao.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                               .Where(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(fktipoav) _
                               .And(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                               .And(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino)
            If todos = False Then
                objQr.And(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo).IsNotEqualTo(0)
            End If
            ' Rows are sorted by Ordem in ascending order, so the list follows the order in which
            ' the scale is displayed.
            Dim objResults = objQr.OrderAsc(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet().Tables(0)
            Dim CoreService As New GLOBAL_.UtilService

            For Each row As DataRow In objResults.Rows

                ' Unreadable cells fall back to defaults: NotaPositiva False, Ordem 0, Activo
                ' True, correspondence key 0 and correspondence value 1. A grade with no
                ' correspondence therefore comes back with key 0 and value 1.
                lAnosPlanificacao.Add(New DTOTipoAvaliacaoCorrespondencia(row("Pk_TabelaAvaliacaoQuantitativaQualitativa"), row("Valor"), row("Descricao"),
                                                                              CoreService.TryGetValue(Of Boolean)(row("NotaPositiva"), False),
                                                                              CoreService.TryGetValue(Of Integer)(row("Ordem"), 0),
                                                                              CoreService.TryGetValue(Of Boolean)(row("Activo"), True),
                                                                              CoreService.TryGetValue(Of Integer)(row(DALENSINOBASICO.CorrespondenciaValorAvaliacao.Columns.Pk_CorrespondenciaValorAvaliacao), 0),
                                                                              CoreService.TryGetValue(Of Integer)(row(DALENSINOBASICO.CorrespondenciaValorAvaliacao.Columns.ValorInteiro), 1)))
            Next
            Return lAnosPlanificacao
        End Function

        ''' <summary>
        ''' The link between the grade and this level is deleted first. Then the grade itself is
        ''' deleted, along with every correspondence that points to it.
        ''' </summary>
        Public Sub ApagaNotaAvaliacaoQualitativa(ByVal pkNota As Integer, ByVal pkNivelEnsino As Integer)
            DALENSINOBASICO.DB.Delete.From(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Schema).Where(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa).IsEqualTo(pkNota).And(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino).Execute()
            DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Delete(pkNota)
            DALENSINOBASICO.CorrespondenciaValorAvaliacao.Delete(DALENSINOBASICO.CorrespondenciaValorAvaliacao.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, pkNota)
        End Sub
        ''' <summary>
        ''' Saves a domain of a curricular distribution (id 0 inserts one) and returns its key.
        ''' </summary>
        Public Function Save_DominioDistruicao(ByVal dto As DTODominioDaDistribuicao, ByVal utilizador As String) As Integer
            Dim d As New DALENSINOBASICO.DominioMetum(dto.PK_Dominio)
            d.Designacao = dto.Designacao
            d.AnoLectivo = dto.AnoLectivo
            d.Fk_DistribuicaoCurricular = dto.FK_DistribuicaoCurricular
            ' The record is saved under the user name passed in. The key is read only after the
            ' save, so a newly inserted domain returns its new key.
            d.Save(utilizador)
            Return d.Pk_DominioMeta
        End Function

        ''' <summary>
        ''' Saves an objective of a domain (id 0 inserts one) and returns its key.
        ''' </summary>
        Public Function Save_ObjectivosDominio(ByVal dto As DTOObjectivoDoDominio, ByVal utilizador As String) As Integer
            Dim o As New DALENSINOBASICO.ObjectivoMetum(dto.PK_Objectivo)
            o.Designacao = dto.Designacao
            ' The objective is attached to its domain through the key returned by
            ' Save_DominioDistruicao.
            o.Fk_DominioMeta = dto.FK_Dominio
            o.Save(utilizador)
            Return o.Pk_ObjectivoMeta
        End Function

        ''' <summary>
        ''' Saves a descriptor of an objective (id 0 inserts one) and returns its key.
        ''' </summary>
        Public Function Save_DescritoresObjectivo(ByVal dto As DTODescritorDoObjectivo, ByVal utilizador As String) As Integer
            Dim o As New DALENSINOBASICO.DescritorMetum(dto.PK_Descritor)
            o.Designacao = dto.Designacao
            ' The descriptor is attached to its objective through the key returned by
            ' Save_ObjectivosDominio.
            o.Fk_ObjectivoMeta = dto.FK_Ojectivo
            o.Save(utilizador)
            Return o.Pk_DescritorMeta
        End Function
    End Class

End Namespace
