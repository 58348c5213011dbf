' Reads, maps, creates, updates and deletes absence justification reasons
' (MotivoJustificacaoFaltum rows) through SubSonic, handing them out as DTOMotivoJustificacaoFalta
' objects. Lookups by key or by reason text split their input with UtilService.GetSplittedList at
' 2000 and run one IN query per piece, combining the results. Every creation path goes through
' AdicionaMotivosCommon into GravaMotivos, which updates rows with a non-zero PK and inserts rows
' with PK 0 in one SaveAll call. ApagaMotivo and VerificaSePodeApagarMotivo both refuse rows
' flagged Galmelio, and the latter also counts references in other tables before allowing
' deletion.
Imports System.Web
Imports System.Linq
Imports InovarDal.DALIDENT
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace GLOBAL_
    Public Class MotivoJustificacaoFaltasService
        ''' <summary>
        ''' Keys the DTOs by PK_Motivo, with key 0 pre-seeded to an empty DTO so a lookup for an
        ''' unset reason finds an entry. For pks {3, 8}, both found, the result has keys 0, 3 and 8;
        ''' keys with no row in the database are absent.
        ''' </summary>
        Public Shared Function HashMotivos(ByVal pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DTOMotivoJustificacaoFalta)
            Dim hash = New Dictionary(Of Integer, DTOMotivoJustificacaoFalta)
            hash(0) = New DTOMotivoJustificacaoFalta()


            Dim dados = DaListaMotivos(pks)
            If dados.HasItems Then
                For Each dado In dados
                    hash(dado.PK_Motivo) = dado

                Next
            End If

            Return hash
        End Function
        ''' <summary>
        ''' Maps reason text to its primary key, querying only distinct texts; a row with Motivo "A"
        ''' and key 4 gives hash("A") = 4. Empty or missing input returns an empty dictionary
        ''' without querying, and texts with no row are absent.
        ''' </summary>
        Public Shared Function HashIdsMotivos(ByVal motivos As IEnumerable(Of String)) As Dictionary(Of String, Integer)
            Dim hash = New Dictionary(Of String, Integer)

            If motivos.HasItems Then
                Dim service = New UtilService()
                Dim dados = New DataTable()
                ' Each chunk's rows are merged into one DataTable so the loop below sees every
                ' match in a single pass.
                For Each lista As List(Of String) In service.GetSplittedList(Of String)(motivos.Distinct(), 2000)
                    dados.Merge(DB.Select(MotivoJustificacaoFaltum.Columns.Pk_MotivoJustificacaoFalta,
                                          MotivoJustificacaoFaltum.Columns.Motivo).From(MotivoJustificacaoFaltum.Schema).Where(MotivoJustificacaoFaltum.Columns.Motivo).In(lista).ExecuteDataSet().Tables(0))
                Next

                If dados.Rows.Count > 0 Then
                    For Each d As DataRow In dados.Rows
                        ' Assigning through the indexer means two rows with the same text leave
                        ' the later key instead of raising an error.
                        hash(d.Try(Of String)(MotivoJustificacaoFaltum.Columns.Motivo, "")) = d.Try(Of Integer)(MotivoJustificacaoFaltum.Columns.Pk_MotivoJustificacaoFalta, 0)

                    Next
                End If
            End If

            Return hash
        End Function
        ''' <summary>
        ''' Empty or missing keys return an empty list with no database call; otherwise results come
        ''' back ordered by PK_Motivo via ConverteDBparaDTO.
        ''' </summary>
        Public Shared Function DaListaMotivos(ByVal pks As IEnumerable(Of Integer)) As IEnumerable(Of DTOMotivoJustificacaoFalta)
            If pks.HasItems Then
                Return ConverteDBparaDTO(DaListaMotivosBD(pks))
            Else
                Return New List(Of DTOMotivoJustificacaoFalta)()
            End If

        End Function
        ''' <summary>
        ''' Returns the entity collection rather than DTOs so GravaMotivos can modify and save the
        ''' loaded rows; duplicate keys are removed before chunking.
        ''' </summary>
        Private Shared Function DaListaMotivosBD(ByVal pks As IEnumerable(Of Integer)) As MotivoJustificacaoFaltumCollection
            Dim dados As MotivoJustificacaoFaltumCollection = New MotivoJustificacaoFaltumCollection()
            If pks.HasItems Then
                Dim service = New UtilService()
                For Each lista As List(Of Integer) In service.GetSplittedList(Of Integer)(pks.Distinct(), 2000)
                    dados.AddRange(DB.[Select]().From(MotivoJustificacaoFaltum.Schema).Where(MotivoJustificacaoFaltum.Columns.Pk_MotivoJustificacaoFalta).In(lista).ExecuteAsCollection(Of MotivoJustificacaoFaltumCollection)())
                Next

            End If

            Return dados
        End Function
        ''' <summary>
        ''' With soActivos False there is no filter and every reason is returned; with True only
        ''' rows whose Activo equals True, so rows with a null Activo are left out.
        ''' </summary>
        Public Shared Function DaListaMotivos(ByVal soActivos As Boolean) As IEnumerable(Of DTOMotivoJustificacaoFalta)
            Dim query = DB.[Select]().From(MotivoJustificacaoFaltum.Schema)
            If soActivos Then
                query.Where(MotivoJustificacaoFaltum.Columns.Activo).IsEqualTo(True)
            End If

            Return ConverteDBparaDTO(query.ExecuteAsCollection(Of MotivoJustificacaoFaltumCollection)())
        End Function
        ''' <summary>
        ''' The four public Adiciona methods differ only in wrapping a single text into a
        ''' one-element array and in the Galmelio flag they pass on: False here and in
        ''' AdicionaMotivos, True in the GALMELIO variants.
        ''' </summary>
        Public Function AdicionaMotivo(ByVal motivo As String, ByVal activo As Boolean, ByVal user As String, ByVal IP As String) As Boolean
            Return AdicionaMotivosCommon(New String() {motivo}, activo, False, user, IP)
        End Function
        Public Function AdicionaMotivos(ByVal motivos As IEnumerable(Of String), ByVal activo As Boolean, ByVal user As String, ByVal IP As String) As Boolean
            Return AdicionaMotivosCommon(motivos, activo, False, user, IP)
        End Function
        Public Function AdicionaMotivoGALMELIO(ByVal motivo As String, ByVal activo As Boolean, ByVal user As String, ByVal IP As String) As Boolean
            Return AdicionaMotivosCommon(New String() {motivo}, activo, True, user, IP)
        End Function
        Public Function AdicionaMotivosGALMELIO(ByVal motivos As IEnumerable(Of String), ByVal activo As Boolean, ByVal user As String, ByVal IP As String) As Boolean
            Return AdicionaMotivosCommon(motivos, activo, True, user, IP)
        End Function
        Private Function AdicionaMotivosCommon(ByVal motivos As IEnumerable(Of String), ByVal activo As Boolean, ByVal Galmelio As Boolean, ByVal user As String, ByVal IP As String) As Boolean
            ' Returns False when the list is empty, when every entry is blank, or when at least
            ' one text already exists; for {"A", "B"} with "B" already stored, nothing is saved,
            ' not even "A".
            If motivos.HasItems AndAlso Not motivos.All(Function(x) String.IsNullOrWhiteSpace(x)) AndAlso Not VerificaSeJaExisteMotivos(motivos) Then
                Dim bag = New System.Collections.Concurrent.ConcurrentBag(Of DTOMotivoJustificacaoFalta)()
                'propriedades partilhadas com o "For each" seguinte, porque é executado em paralelo
                Threading.Tasks.Parallel.ForEach(motivos, Sub(motivo)
                                                              ' PK 0 marks each DTO as new, which is what makes
                                                              ' GravaMotivos insert it; the bag does not keep the
                                                              ' input order.
                                                              bag.Add(New DTOMotivoJustificacaoFalta(0, motivo, activo, Galmelio))
                                                          End Sub)

                Return GravaMotivos(bag, user, IP)
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Updates existing rows and inserts new ones in one SaveAll. For DTOs {PK 5 text "X", PK 0
        ''' text "Y"}, row 5 is loaded and gets Motivo "X" and the DTO's Activo, and a new row "Y"
        ''' is added with Activo and Galmelio from its DTO. Returns True whenever motivos has items,
        ''' False otherwise.
        ''' </summary>
        Public Function GravaMotivos(ByVal motivos As IEnumerable(Of DTOMotivoJustificacaoFalta), ByVal user As String, ByVal IP As String) As Boolean
            If motivos.HasItems Then
                Dim dados = DaListaMotivosBD(motivos.Select(Function(x) x.PK_Motivo))
                For Each d As MotivoJustificacaoFaltum In dados

                    Dim pkMotivo = d.Pk_MotivoJustificacaoFalta
                    Dim motivo = motivos.FirstOrDefault(Function(x) x.PK_Motivo = pkMotivo)
                    If IsNothing(motivo) OrElse Not (motivo.PK_Motivo = pkMotivo) Then
                        Continue For
                    End If

                    ' Only Motivo and Activo change on existing rows; their stored Galmelio value
                    ' is kept.
                    d.Motivo = motivo.Motivo
                    d.Activo = motivo.Activo
                Next
                For Each m In motivos.Where(Function(x) x.PK_Motivo = 0)
                    Dim dto = New MotivoJustificacaoFaltum()
                    dto.Motivo = m.Motivo
                    dto.Activo = m.Activo
                    dto.Galmelio = m.Galmelio

                    dados.Add(dto)
                Next
                dados.SaveAll(EnsinoBasico.UtilService.BuildBySubSonic(user, IP, 50))
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns False without deleting when no row has this key (IsNew after the load) or when
        ''' the row is flagged Galmelio. The loaded record is kept so it can be written to the log
        ''' after a successful delete.
        ''' </summary>
        Public Function ApagaMotivo(ByVal pkMotivo As Integer, ByVal user As String, ByVal IP As String) As Boolean
            Dim motivo = New MotivoJustificacaoFaltum(pkMotivo)
            If motivo.IsNew OrElse (motivo.GalmelioHasValue AndAlso motivo.Galmelio) Then
                'não se pode apagar
                Return False
            End If

            ' Success means the delete affected at least one row, and only then is the log entry
            ' written.
            Dim res = ActiveRecord(Of MotivoJustificacaoFaltum).Delete(pkMotivo) > 0
            If res Then
                Dim log = New EnsinoBasico.LogService(user, IP)
                log.SetLog("C0C3CCD1-BDA2-418F-850A-D6C2B0D67F7A", motivo)
            End If

            Return res
        End Function
        ''' <summary>
        ''' True as soon as any one of the texts already exists, not only when all of them do.
        ''' </summary>
        Public Shared Function VerificaSeJaExisteMotivos(ByVal motivos As IEnumerable(Of String)) As Boolean
            Dim dados = HashIdsMotivos(motivos)
            Return dados.Count > 0
        End Function
        ''' <summary>
        ''' Key 0 is always allowed, a Galmelio-flagged reason never is, and otherwise each
        ''' referencing table is counted in turn, stopping at the first non-zero count. For key 12
        ''' with no rows in MatriculaFaltum but three in MatriculaFaltasApagada, it returns False
        ''' after the second query and the remaining tables are not queried.
        ''' </summary>
        Public Shared Function VerificaSePodeApagarMotivo(ByVal pkMotivo As Integer) As Boolean
            If pkMotivo = 0 Then
                Return True
            End If

            Dim motivo = New MotivoJustificacaoFaltum(pkMotivo)
            If motivo.GalmelioHasValue AndAlso motivo.Galmelio Then
                Return False
            End If
            Dim total = 0
            'MatriculaFaltasApagada
            'MatriculaFalta
            'motivo GALMELIO

            total = GalmelioDal.DALENSINOBASICO.DB.[Select](GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Pk_MatriculaFaltaColumn.Count("tot")).From(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Schema).Where(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
            If total > 0 Then
                Return False
            End If

            total = GalmelioDal.DALENSINOBASICO.DB.[Select](GalmelioDal.DALENSINOBASICO.MatriculaFaltasApagada.Pk_MatriculaFaltasApagadasColumn.Count("tot")).From(GalmelioDal.DALENSINOBASICO.MatriculaFaltasApagada.Schema).Where(GalmelioDal.DALENSINOBASICO.MatriculaFaltasApagada.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
            If total > 0 Then
                Return False
            End If

            total = GalmelioDal.DALENSINOBASICO.DB.[Select](GalmelioDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Pk_SumarioFaltaApoioIndividualColumn.Count("tot")).From(GalmelioDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema).Where(GalmelioDal.DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
            If total > 0 Then
                Return False
            End If

            total = GalmelioDal.DALENSINOBASICO.DB.[Select](GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectivasFalta.Pk_SumariosActividadesNaoLectivasFaltasColumn.Count("tot")).From(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectivasFalta.Schema).Where(GalmelioDal.DALENSINOBASICO.SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
            If total > 0 Then
                Return False
            End If

            ' The three BriteRix tables are counted only when SubSistema.TemProfissional(False) is
            ' true; otherwise they cannot block deletion.
            If SubSistema.TemProfissional(False) Then
                total = BriteRix.DAL.DB.[Select](BriteRix.DAL.TempoTipoFaltum.Pk_TempoTipoFaltaColumn.Count("tot")).From(BriteRix.DAL.TempoTipoFaltum.Schema).Where(BriteRix.DAL.TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
                If total > 0 Then
                    Return False
                End If

                total = BriteRix.DAL.DB.[Select](BriteRix.DAL.ApagouFaltaAluno.Pk_ApagouFaltaAlunoColumn.Count("tot")).From(BriteRix.DAL.ApagouFaltaAluno.Schema).Where(BriteRix.DAL.ApagouFaltaAluno.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
                If total > 0 Then
                    Return False
                End If
                total = BriteRix.DAL.DB.[Select](BriteRix.DAL.SumarioFaltaApoioIndividual.Pk_SumarioFaltaApoioIndividualColumn.Count("tot")).From(BriteRix.DAL.SumarioFaltaApoioIndividual.Schema).Where(BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta).IsEqualTo(pkMotivo).ExecuteScalar(Of Integer)()
                If total > 0 Then
                    Return False
                End If
            End If

            Return True
        End Function
        Private Shared Function ConverteDBparaDTO(ByVal dados As MotivoJustificacaoFaltumCollection) As IEnumerable(Of DTOMotivoJustificacaoFalta)
            Return ConverteDBparaDTO(dados.ToList())
        End Function
        ''' <summary>
        ''' Converts in parallel into a ConcurrentBag, so order is restored by sorting on PK_Motivo:
        ''' rows 9, 2 and 5 come out as 2, 5, 9. The returned sequence is a LINQ query over the bag,
        ''' evaluated each time it is enumerated.
        ''' </summary>
        Private Shared Function ConverteDBparaDTO(ByVal dados As IEnumerable(Of MotivoJustificacaoFaltum)) As IEnumerable(Of DTOMotivoJustificacaoFalta)
            If dados.HasItems Then
                Dim dadosDTO As IEnumerable(Of DTOMotivoJustificacaoFalta)
                Dim bag = New System.Collections.Concurrent.ConcurrentBag(Of DTOMotivoJustificacaoFalta)()
                Threading.Tasks.Parallel.ForEach(dados, Sub(motivo)
                                                            ' A null Activo or Galmelio becomes False.
                                                            bag.Add(New DTOMotivoJustificacaoFalta(motivo.Pk_MotivoJustificacaoFalta, motivo.Motivo, If(motivo.ActivoHasValue, motivo.Activo, False), If(motivo.GalmelioHasValue, motivo.Galmelio, False)))
                                                        End Sub)
                dadosDTO = From a In bag
                           Order By a.PK_Motivo
                Return dadosDTO
            Else
                Return New List(Of DTOMotivoJustificacaoFalta)()
            End If
        End Function
        ''' <summary>
        ''' Wraps the entity in a one-element array and takes the single DTO back.
        ''' </summary>
        Private Shared Function ConverteDBparaDTO(ByVal motivo As MotivoJustificacaoFaltum) As DTOMotivoJustificacaoFalta
            Return ConverteDBparaDTO(New MotivoJustificacaoFaltum() {motivo}).FirstOrDefault()
        End Function
    End Class
End Namespace
