' Reads the evaluation catalogue (categories in Avaliaco, their items in ItemsAvaliacao) for one
' school year and teaching level, and reads a student's monitoring records against it. Two
' catalogue readers run the same join twice. The first pass collects non-default items grouped per
' category. The second adds a category's default item only when that category got no non-default
' item. GetAvaliacoesByMounth uses GetHashMapAvaliacoesSub to turn stored evaluation ids into
' siglas, while the other methods are single queries on Recurso and monitoring data or a save on
' Recurso.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports ICSharpCode.SharpZipLib.Zip
Imports Ionic.Zip
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Auxilio
Imports MilaLia.Avaliacoes.Common
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Types
Imports MilaLia.Types.Enums
Imports MilaLia.Utilizadores
Imports MilaLia.Utilizadores.DAL
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Linq

Namespace CadernetaDoAluno
    Partial Public Class CadernetaService

        ''' <summary>
        ''' Returns one flat list per year and level in which each category appears through its
        ''' non-default items or, failing those, through a single default item. Results are grouped
        ''' by category key, so all items of one category stay next to each other in the list.
        ''' </summary>
        Public Function FetchCategoriasSubCategoriasAvaliacoesByNivelEnsino(idNivelEnsino As Integer, anolectivo As Integer) As List(Of DtoCategoriasSubCategoriasAvaliacoes)
            Dim dictonaryCatsSubs As New Dictionary(Of Integer, List(Of DtoCategoriasSubCategoriasAvaliacoes))
            Dim dicToReturn As New List(Of DtoCategoriasSubCategoriasAvaliacoes)

            ' Non-default items are those whose SubAvaliacaoDefault is anything but 1, NULL
            ' included. The year and level are written into this SQL text as integer literals.
            Dim queryDef As String = DB.Select(Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.Columns.Pk_ItemAvaliacao,
                                      Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.SiglaColumn.QualifiedName & " SiglaSubCategoria",
                                      Avaliaco.SiglaColumn.QualifiedName & " SiglaCategoria ", Avaliaco.TextoColumn.QualifiedName & " TextoCategoria ",
                                      ItemsAvaliacao.TextoColumn.QualifiedName & " TextoSubCategoria ").From(Avaliaco.Schema).InnerJoin(ItemsAvaliacao.Fk_AvaliacaoColumn, Avaliaco.Pk_AvaliacaoColumn).BuildSqlStatement() & " Where " & Avaliaco.Columns.AnoLectivo & " = " & anolectivo & " AND " & Avaliaco.Columns.Fk_NivelDeEnsino & " =  " & idNivelEnsino & " And (" & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " <> 1  OR " & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " IS NULL )"

            ' Only default items (SubAvaliacaoDefault = 1) are selected here, with the year and
            ' level left as @anolectivo and @idNivelEnsino placeholders for the parameters bound
            ' when it runs.
            Dim queryCat As String = DB.Select(Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.Columns.Pk_ItemAvaliacao,
                                      Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.SiglaColumn.QualifiedName & " SiglaSubCategoria",
                                      Avaliaco.SiglaColumn.QualifiedName & " SiglaCategoria ", Avaliaco.TextoColumn.QualifiedName & " TextoCategoria ",
                                      ItemsAvaliacao.TextoColumn.QualifiedName & " TextoSubCategoria ").From(Avaliaco.Schema).InnerJoin(ItemsAvaliacao.Fk_AvaliacaoColumn, Avaliaco.Pk_AvaliacaoColumn).BuildSqlStatement() & " Where " & Avaliaco.Columns.AnoLectivo & " = @anolectivo AND " & Avaliaco.Columns.Fk_NivelDeEnsino & " =  @idNivelEnsino And " & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " = 1 "

            Dim _dtAvaliacoesSubs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryDef, SQL.Parameter(Of Integer)("anolectivo", anolectivo), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("idNivelEnsino", idNivelEnsino)})
            For Each r As DataRow In _dtAvaliacoesSubs.Rows

                ' Rows are grouped by category key. A row whose Pk_Avaliacao is missing reads as 0
                ' through Try, so such rows all land under key 0.
                If Not dictonaryCatsSubs.ContainsKey(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) Then

                    Dim toadd As New List(Of DtoCategoriasSubCategoriasAvaliacoes)
                    Dim NewDto As New DtoCategoriasSubCategoriasAvaliacoes(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try("SiglaSubCategoria"), r.Try("SiglaCategoria"), r.Try("TextoCategoria"), r.Try("TextoSubCategoria"))
                    toadd.Add(NewDto)
                    dictonaryCatsSubs(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) = toadd
                Else
                    Dim newDti As New DtoCategoriasSubCategoriasAvaliacoes(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try("SiglaSubCategoria"), r.Try("SiglaCategoria"), r.Try("TextoCategoria"), r.Try("TextoSubCategoria"))
                    dictonaryCatsSubs(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)).Add(newDti)

                End If

            Next


            ' This pass must run after the non-default pass, because the ContainsKey test below
            ' relies on the dictionary that pass filled.
            Dim _dtAvaliacoesCats As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryCat, SQL.Parameter(Of Integer)("anolectivo", anolectivo), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("idNivelEnsino", idNivelEnsino)})

            For Each r As DataRow In _dtAvaliacoesCats.Rows
                Dim NewDto As New DtoCategoriasSubCategoriasAvaliacoes(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try("SiglaSubCategoria"), r.Try("SiglaCategoria"), r.Try("TextoCategoria"), r.Try("TextoSubCategoria"))

                ' A default item is kept only for a category with no non-default items. Only the
                ' first default row of a category is kept, because after it the key already
                ' exists. Example: category 7 with items 70 (default) and 71 yields only 71, while
                ' category 8 with only item 80 (default) yields 80.
                If Not dictonaryCatsSubs.ContainsKey(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) Then
                    Dim toadd As New List(Of DtoCategoriasSubCategoriasAvaliacoes)
                    toadd.Add(NewDto)

                    dictonaryCatsSubs(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) = toadd
                End If

            Next

            ' Flattens the per-category lists into the returned list.
            For Each element As List(Of DtoCategoriasSubCategoriasAvaliacoes) In dictonaryCatsSubs.Values
                dicToReturn.AddRange(element)
            Next

            Return (dicToReturn)
        End Function


        ''' <summary>
        ''' Existence is taken from ExecuteScalar over every column of the matching Recurso rows,
        ''' read as a Boolean from the first column of the first row.
        ''' </summary>
        Public Function EsteRecursoJaExiste(nome As String) As Boolean
            Return DB.Select().From(Recurso.Schema).Where(Recurso.Columns.DescricaoRecurso).IsEqualTo(nome).ExecuteScalar(Of Boolean)()
        End Function


        ''' <summary>
        ''' Loads the Recurso with the given key, replaces its description and returns its key.
        ''' </summary>
        Public Function GravaRecurso(idRecurso As Integer, descricao As String) As Integer
            Dim toSave As New GalmelioDal.DALENSINOBASICO.Recurso(idRecurso)
            toSave.DescricaoRecurso = descricao
            ' Save runs only when the new description changed the record, so passing the current
            ' description causes no write.
            If toSave.IsDirty Then toSave.Save()

            Return toSave.Pk_Recurso
        End Function

        ''' <summary>
        ''' Maps every category of the year and level by its primary key. Add would throw on a
        ''' repeated key, so uniqueness rests on Pk_Avaliacao.
        ''' </summary>
        Public Function GetHashMapAvaliacoes(idNivel As Integer, anolectivo As Integer) As Dictionary(Of Integer, DtoAvaliacoes)

            Dim avs As AvaliacoCollection = DB.Select().From(Avaliaco.Schema).Where(Avaliaco.Columns.AnoLectivo).IsEqualTo(anolectivo).And(Avaliaco.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of AvaliacoCollection)()

            Dim hashMapAvs As Dictionary(Of Integer, DtoAvaliacoes) =
                       New Dictionary(Of Integer, DtoAvaliacoes)()

            For Each av As Avaliaco In avs

                Dim dto As DtoAvaliacoes =
                    New DtoAvaliacoes(av.Pk_Avaliacao, av.Sigla, av.Texto, av.Fk_NivelDeEnsino, av.AnoLectivo)
                hashMapAvs.Add(av.Pk_Avaliacao, dto)
            Next
            Return hashMapAvs

        End Function

        ''' <summary>
        ''' Builds a lookup of evaluation items by IdAvaliacaoSubCatgoria, using the same two-pass
        ''' rule as FetchCategoriasSubCategoriasAvaliacoesByNivelEnsino. The difference lies in how
        ''' each item's sigla is formed.
        ''' </summary>
        Public Function GetHashMapAvaliacoesSub(idNivel As Integer, anolectivo As Integer) As Dictionary(Of Integer, DtoAvaliacoesSubCategorias)

            Dim subAvaliacoesDefault As New Dictionary(Of Integer, List(Of DtoAvaliacoesSubCategorias))
            ' The item text is aliased to the Texto column name so that
            ' r.Try(ItemsAvaliacao.Columns.Texto) reads it back below.
            Dim queryDef As String = DB.Select(Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.Columns.Pk_ItemAvaliacao,
                                      Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.SiglaColumn.QualifiedName & " SiglaSubCategoria",
                                      Avaliaco.SiglaColumn.QualifiedName & " SiglaCategoria ",
                                      ItemsAvaliacao.TextoColumn.QualifiedName & " " & ItemsAvaliacao.Columns.Texto).From(Avaliaco.Schema).InnerJoin(ItemsAvaliacao.Fk_AvaliacaoColumn, Avaliaco.Pk_AvaliacaoColumn).BuildSqlStatement() & " Where " & Avaliaco.Columns.AnoLectivo & " = " & anolectivo & " AND " & Avaliaco.Columns.Fk_NivelDeEnsino & " =  " & idNivel & " And (" & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " <> 1  OR " & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " IS NULL )"


            Dim queryCat As String = DB.Select(Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.Columns.Pk_ItemAvaliacao,
                                       Avaliaco.Columns.Pk_Avaliacao, ItemsAvaliacao.SiglaColumn.QualifiedName & " SiglaSubCategoria",
                                       Avaliaco.SiglaColumn.QualifiedName & " SiglaCategoria ", ItemsAvaliacao.TextoColumn.QualifiedName & " " & ItemsAvaliacao.Columns.Texto).From(Avaliaco.Schema) _
            .InnerJoin(ItemsAvaliacao.Fk_AvaliacaoColumn, Avaliaco.Pk_AvaliacaoColumn).BuildSqlStatement() & " Where " & Avaliaco.Columns.AnoLectivo & " = @anolectivo AND " & Avaliaco.Columns.Fk_NivelDeEnsino & " =  @idNivel And " & ItemsAvaliacao.Columns.SubAvaliacaoDefault & " = 1 "

            Dim _dtAvaliacoesSubs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryDef, SQL.Parameter(Of Integer)("anolectivo", anolectivo), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("idNivel", idNivel)})

            Dim hashMapAvsSubs As Dictionary(Of Integer, DtoAvaliacoesSubCategorias) =
                      New Dictionary(Of Integer, DtoAvaliacoesSubCategorias)()

            For Each r As DataRow In _dtAvaliacoesSubs.Rows

                If Not subAvaliacoesDefault.ContainsKey(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) Then

                    Dim toadd As New List(Of DtoAvaliacoesSubCategorias)
                    ' Non-default items get a composite sigla of category and item sigla joined by
                    ' a hyphen. Example: category "L" with item "2" gives "L-2".
                    Dim NewDto As New DtoAvaliacoesSubCategorias(r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try("SiglaCategoria") & "-" & r.Try("SiglaSubCategoria"), r.Try(ItemsAvaliacao.Columns.Texto))
                    toadd.Add(NewDto)
                    subAvaliacoesDefault(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) = toadd

                Else
                    Dim NewDto As New DtoAvaliacoesSubCategorias(r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try("SiglaCategoria") & "-" & r.Try("SiglaSubCategoria"), r.Try(ItemsAvaliacao.Columns.Texto))
                    subAvaliacoesDefault(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)).Add(NewDto)
                End If

            Next

            Dim _dtAvaliacoesCats As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryCat, SQL.Parameter(Of Integer)("anolectivo", anolectivo), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("idNivel", idNivel)})

            For Each r As DataRow In _dtAvaliacoesCats.Rows
                ' A default item carries only the category sigla, with no hyphen, since it stands
                ' for the whole category.
                Dim NewDto As New DtoAvaliacoesSubCategorias(r.Try(ItemsAvaliacao.Columns.Pk_ItemAvaliacao, 0), r.Try(Avaliaco.Columns.Pk_Avaliacao, 0), r.Try("SiglaCategoria"), r.Try(ItemsAvaliacao.Columns.Texto))
                If Not subAvaliacoesDefault.ContainsKey(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) Then
                    Dim toadd As New List(Of DtoAvaliacoesSubCategorias)
                    toadd.Add(NewDto)
                    subAvaliacoesDefault(r.Try(Avaliaco.Columns.Pk_Avaliacao, 0)) = toadd
                End If
            Next

            For Each element As List(Of DtoAvaliacoesSubCategorias) In subAvaliacoesDefault.Values
                For Each de As DtoAvaliacoesSubCategorias In element
                    ' If two items share the same IdAvaliacaoSubCatgoria, the first one met keeps
                    ' its place and later ones are ignored.
                    If Not hashMapAvsSubs.ContainsKey(de.IdAvaliacaoSubCatgoria) Then
                        hashMapAvsSubs(de.IdAvaliacaoSubCatgoria) = de
                    End If
                Next
            Next
            Return hashMapAvsSubs

        End Function

        ''' <summary>
        ''' Returns one student's daily evaluations for one descriptor and month, plus the month's
        ''' overall evaluation. When no monitoring record matches, the result is an empty
        ''' DtoAvaliacaoDoMes.
        ''' </summary>
        Public Function GetAvaliacoesByMounth(idNivel As Integer, mes As Integer, idAluno As Integer, idDescritor As Integer, ano As Integer) As DtoAvaliacaoDoMes

            Dim hashMapAvsSubs As Dictionary(Of Integer, DtoAvaliacoesSubCategorias) = GetHashMapAvaliacoesSub(idNivel, ano)
            ' An entry with key 0 and empty sigla is added so that days stored with no evaluation
            ' (id 0) still resolve to an empty sigla.
            hashMapAvsSubs(0) = New DtoAvaliacoesSubCategorias(0, 0, "", "")

            ' ExecuteSingle picks one Monitorizacao matching year, descriptor, month and student.
            Dim newMon As GalmelioDal.DALENSINOBASICO.Monitorizacao = DB.Select().From(Monitorizacao.Schema).Where(Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).And(Monitorizacao.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(Monitorizacao.Columns.Mes).IsEqualTo(mes).And(Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.Monitorizacao)()

            If newMon Is Nothing Then Return New DtoAvaliacaoDoMes()

            ' Daily records are sorted by date ascending. The loop below depends on this order to
            ' pick the month's evaluation.
            Dim _dtMonsDiaisDoMes As MonitorizacaoDiumCollection = DB.Select().From(MonitorizacaoDium.Schema).Where(MonitorizacaoDium.Columns.Fk_Monitorizacao).IsEqualTo(newMon.Pk_Monitorizacao).OrderAsc(MonitorizacaoDium.Columns.Data).ExecuteAsCollection(Of MonitorizacaoDiumCollection)()

            Dim listAvs As New List(Of DtoAvalicoesDias)
            Dim AvMes As Integer = 0
            For Each _MonDiumInDB As MonitorizacaoDium In _dtMonsDiaisDoMes
                Dim sigla As String = ""
                ' An evaluation id missing from the lookup leaves the day's sigla empty rather
                ' than failing.
                If hashMapAvsSubs.ContainsKey(_MonDiumInDB.Fk_Avaliacao) Then sigla = hashMapAvsSubs(_MonDiumInDB.Fk_Avaliacao).Sigla
                ' Only the day of the month is taken from the stored date, and the month comes
                ' from the parent record.
                listAvs.Add(New DtoAvalicoesDias(_MonDiumInDB.Fk_Avaliacao, DatePart(DateInterval.Day, UtilService.CDateMinha(_MonDiumInDB.Data)), newMon.Mes, sigla))
                ' After the loop this holds the evaluation of the latest dated day. Example: days
                ' 3 (id 5) and 17 (id 8) give a month evaluation of 8.
                AvMes = _MonDiumInDB.Fk_Avaliacao
            Next

            Dim dtoavmewm As New DtoAvaliacaoDoMes()
            dtoavmewm.IdAvalicaoMes = AvMes
            ' A month evaluation of 0, or one missing from the lookup, yields an empty sigla.
            dtoavmewm.SiglaAvaliacaoMes = If(AvMes = 0 OrElse Not hashMapAvsSubs.ContainsKey(AvMes), "", hashMapAvsSubs(AvMes).Sigla)
            dtoavmewm.ListDtosAvaliacaoDias = listAvs

            Return dtoavmewm

        End Function

        ''' <summary>
        ''' Returns, as strings, the descriptor ids of a student's monitoring days in a year that
        ''' carry an evaluation.
        ''' </summary>
        Public Function GetAvaliacoesDescritoresAlunoComAvaliacao(idAluno As Integer, ano As Integer) As List(Of String)

            Dim stRetorno As New List(Of String)
            ' Joins each monthly record to its daily records, so the table has one row per
            ' evaluated day rather than one per descriptor.
            Dim _dtmap As DataTable = DB.Select(Monitorizacao.Columns.Mes, Monitorizacao.Columns.Fk_Descritor, MonitorizacaoDium.Columns.Fk_Avaliacao, Monitorizacao.Columns.Pk_Monitorizacao, MonitorizacaoDium.Columns.Data).From(Monitorizacao.Schema).InnerJoin(MonitorizacaoDium.Fk_MonitorizacaoColumn, Monitorizacao.Pk_MonitorizacaoColumn).Where(Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).And(Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteDataSet().Tables(0)
            _dtmap.UnNullify(False)

            For Each dataRow As DataRow In _dtmap.Rows

                Dim idAval As Integer = dataRow.Try(MonitorizacaoDium.Columns.Fk_Avaliacao, 0)
                Dim idDesc As Integer = dataRow.Try(Monitorizacao.Columns.Fk_Descritor, 0)
                ' An evaluation read as 0, which includes missing values through Try, is skipped.
                ' Every other row adds its descriptor again, so one descriptor can appear as many
                ' times as it has evaluated days.
                If idAval = 0 Then
                Else
                    stRetorno.Add(idDesc.ToString())
                End If

            Next

            Return stRetorno

        End Function


    End Class
End Namespace
