' Resolves evaluation-criteria domain ids to names and abbreviations. It reads from one of two
' sources depending on the application: professional domains through a service when that subsystem
' is present, and curriculum area parameters from the basic-education database otherwise.
' GetListaDominios builds the DTO list that the two curriculum-based dictionary functions group by
' id, while the id-based GetDominios queries directly by primary key. DominiosQueDominios reports
' which given ids have no matching row. ExecutaMigracaoDeDominios copies last year's parameters
' into the given year, choosing the secondary or general copy from the course's teaching level.
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.Profissional.Profissional
Imports MilaLia.Core.Extensions.Data
Namespace CriteriosDeAvaliacao

    Public Class DominiosHelper
        ''' <summary>
        ''' Returns the description of a single domain, and any application other than Profissional
        ''' is looked up as an area parameter.
        ''' </summary>
        Public Shared Function GetNomeDominio(idDominio As Integer, app As MilaLia.Core.Shared.AppItem) As String
            '## Prof
            If app = MilaLia.Core.Shared.AppItem.Profissional Then
                Return New DominiosParaCriteriosProfissional(idDominio).Descricao
            End If

            '## Bas & Sec
            Return New AreaParametroCurriculoDisciplina(idDominio).DescricaoArea

        End Function

        Public Shared Function GetDominios(lIds As List(Of Integer), AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)
            ' An empty id list returns an empty dictionary before any query runs.
            If Not lIds.Any Then Return New Dictionary(Of Integer, String)()

            '## Prof
            If AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Profissional Then
                ' When the professional subsystem is absent, professional requests give an empty
                ' dictionary rather than reaching the service.
                If SubSistema.TemProfissional(False) Then
                    Dim dominios = (New TalroZo.Profissional.DominiosService).GetDominios(lIds)
                    Return dominios.ToDictionary(Function(x) x.Pk_DominiosParaCriteriosProfissional, Function(f) f.Descricao)
                Else
                    Return New Dictionary(Of Integer, String)
                End If

                '## Bas & Sec
            Else
                ' Fetches only rows whose primary key is in lIds, so ids without a row are simply
                ' absent from the resulting dictionary.
                Dim dominios As AreaParametroCurriculoDisciplinaCollection = InovarDal.DALENSINOBASICO.DB.Select().From(AreaParametroCurriculoDisciplina.Schema) _
                    .Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(lIds) _
                    .ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)()
                Dim d As Dictionary(Of Integer, String) = dominios.ToDictionary(Function(x) x.Pk_AreaParametroCurriculoDisciplina, Function(v) v.DescricaoArea)
                Return d
            End If

        End Function

        Public Shared Function GetDominios(idCurriculo As Integer, anoletivo As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)

            Dim dominios = GetListaDominios(idCurriculo, anoletivo, AplicacaoOrigem)
            ' Grouping by id keeps the first description when the list repeats an id, so
            ' ToDictionary never meets a duplicate key; for example, two DTOs with id 5 give one
            ' entry taken from the earlier one.
            Dim dic = dominios.
                GroupBy(Function(x) x.Pk_AreaParametroCurriculoDisciplina).
                ToDictionary(Function(y) y.Key, Function(z) z.FirstOrDefault.DescricaoArea)
            Return If(dic.Any, dic, New Dictionary(Of Integer, String))
        End Function

        Public Shared Function GetDominiosAbreviaturas(idCurriculo As Integer, anoletivo As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)

            Dim dominios = GetListaDominios(idCurriculo, anoletivo, AplicacaoOrigem)
            Dim dic = dominios.
                GroupBy(Function(x) x.Pk_AreaParametroCurriculoDisciplina).
                ToDictionary(Function(y) y.Key, Function(z) z.FirstOrDefault.AbreviaturaArea)
            Return If(dic.Any, dic, New Dictionary(Of Integer, String))
        End Function
        ''' <summary>
        ''' Builds one DTO per domain, in the argument order id, code, abbreviation, description,
        ''' level, year, order, application. Professional DTOs carry level 0 and the Profissional
        ''' tag, and all others carry the course's level and the EnsinoBasico tag.
        ''' </summary>
        Public Shared Function GetListaDominios(idCurriculo As Integer, anoletivo As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of DTOAreasParametrosCurriculos)
            Dim retorno As New List(Of DTOAreasParametrosCurriculos)

            '## Prof
            If AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Profissional Then
                If SubSistema.TemProfissional(False) Then
                    Dim dominios = (New Profissional.DominiosService).GetDominios(idCurriculo)
                    ' The course offer number fills the code slot of the DTO, and the year is the
                    ' one passed in rather than read from the domain.
                    dominios.ForEach(Sub(x) retorno.Add(New DTOAreasParametrosCurriculos().NewDTO(x.Pk_DominiosParaCriteriosProfissional, x.NumeroOfertaCurso, x.Abreviatura, x.Descricao, 0, anoletivo, x.Ordem, MilaLia.Core.Shared.AppItem.Profissional)))
                Else
                    Return retorno
                End If

            Else 'secundario
                ' Areas are stored per teaching level and school year, not per course, so the
                ' course is used only to find its level.
                Dim nivelEnsino As Integer = (InovarDal.DALENSINOBASICO.DB.Select(Curso.Columns.Fk_NivelEnsino) _
                                                .From(Curso.Schema) _
                                                .Where(Curso.Columns.Pk_Curso).IsEqualTo(idCurriculo).ExecuteScalar(Of Integer)())
                ' Sorting by OrdemArea keeps the returned list in display order, which the
                ' first-wins grouping in the dictionary functions relies on.
                Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select() _
                    .From(AreaParametroCurriculoDisciplina.Schema) _
                    .Where(AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino).IsEqualTo(nivelEnsino).And(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoletivo) _
                    .OrderAsc(AreaParametroCurriculoDisciplina.Columns.OrdemArea) _
                    .ExecuteDataSet().Tables(0)
                For Each dr As DataRow In dt.Rows
                    ' Each column is read with a fallback of 0 or an empty string, which is used
                    ' when the row cannot supply the value.
                    retorno.Add(New DTOAreasParametrosCurriculos().NewDTO(dr.Try(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina, 0), dr.Try(AreaParametroCurriculoDisciplina.Columns.Codigo, ""), dr.Try(AreaParametroCurriculoDisciplina.Columns.AbreviaturaArea, ""), dr.Try(AreaParametroCurriculoDisciplina.Columns.DescricaoArea, ""), nivelEnsino, anoletivo, dr.Try(AreaParametroCurriculoDisciplina.Columns.OrdemArea, 0), MilaLia.Core.Shared.AppItem.EnsinoBasico))
                Next

            End If

            Return retorno
        End Function

        ''' <summary>
        ''' Returns the given ids that have no row in the matching table; for example, ids 1, 2 and
        ''' 3 with rows only for 1 and 3 give 2. Except also drops repeated input ids.
        ''' </summary>
        Public Shared Function DominiosQueDominios(idsDominios As IEnumerable(Of Integer), app As MilaLia.Core.Shared.AppItem) As IEnumerable(Of Integer)
            ' Unlike the other methods, only EnsinoBasico checks area parameters here, and every
            ' other application checks the professional domain table.
            If app = MilaLia.Core.Shared.AppItem.EnsinoBasico Then
                Dim dominiosRetornol = InovarDal.DALENSINOBASICO.DB.Select(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina) _
                    .From(AreaParametroCurriculoDisciplina.Schema) _
                    .Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(idsDominios).
                    ExecuteDataSet().Tables(0).Distinct(Of Integer)(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina)
                Return idsDominios.Except(dominiosRetornol)
            Else
                Dim dominiosRetorno = InovarDal.DALIDENT.DB.Select() _
                    .From(DominiosParaCriteriosProfissional.Schema) _
                    .Where(DominiosParaCriteriosProfissional.Columns.Pk_DominiosParaCriteriosProfissional).In(idsDominios).ExecuteDataSet().Tables(0).Distinct(Of Integer)(DominiosParaCriteriosProfissional.Columns.Pk_DominiosParaCriteriosProfissional)
                Return idsDominios.Except(dominiosRetorno)

            End If
        End Function

        Public Shared Sub ExecutaMigracaoDeDominios(idCurriculo As Integer, anoletivo As Integer, user As String, ip As String)
            Dim servNovalayout As New EnsinoBasico.CurriculosServiceNovoLayout()
            Dim currServ As New EnsinoBasico.CurriculosService()
            Dim idNivel As Integer = currServ.DaIDNivelEnsinoPeloCurso(idCurriculo)
            Dim isSec As Boolean
            ' The course counts as secondary when its level is one of the levels mapped to
            ' Secundario.
            isSec = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.Secundario.NiveisMisicorrespondentes.Contains(idNivel)
            If isSec Then
                ' Secondary courses use the separate secondary copy, and every other level falls
                ' through to the general copy of last year's parameters.
                servNovalayout.CopiaParametrosSecundarioAnoPassadoParaAnoActual(anoletivo, user, ip)
            Else
                servNovalayout.CopiaParametrosAnoPassadoParaAnoActual(anoletivo, user, ip)
            End If
        End Sub
    End Class
End Namespace
