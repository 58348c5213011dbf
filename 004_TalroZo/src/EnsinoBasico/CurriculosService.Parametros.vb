Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core

Namespace EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The parameters of a curricular matrix in a school year, of every offer number and
        ''' application, by OrdemParametro, each with its domain's name.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOParametroCurriculoDisciplina)
            ' Filtered only by matrix and school year, so every offer number and application comes
            ' back; ToList lets it be enumerated twice, once for the area keys and once for the
            ' DTOs.
            Dim parametros = DB.Select.From(ParametroCurriculoDisciplina.Schema) _
                               .Where(ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                               .And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo) _
                               .OrderAsc(ParametroCurriculoDisciplina.Columns.OrdemParametro) _
                               .ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().ToList()
            ' One query loads the areas of all parameters, keyed by area key; the keys passed are
            ' distinct and match the primary key, so ToDictionary meets no duplicate.
            Dim areas = DaAreas(parametros.Select(Function(x) x.Fk_AreaParametroCurriculoDisciplina)).ToDictionary(Function(x) x.Pk_AreaParametroCurriculoDisciplina)

            ' A parameter whose area is not found gets an empty domain name instead of failing;
            ' App is the stored AppItem cast to Shared.AppItem.
            Return parametros.Select(Function(p) New DALDTOs.DTOParametroCurriculoDisciplina(p.Pk_ParametroCurriculoDisciplina, p.Fk_MatrizCurricular, p.NumeroOfertaCurso, p.Parametro, p.Fk_AreaParametroCurriculoDisciplina,
                                                                                            If(areas.ContainsKey(p.Fk_AreaParametroCurriculoDisciplina), areas(p.Fk_AreaParametroCurriculoDisciplina).DescricaoArea, ""),
                                                                                            anoLectivo, p.OrdemParametro) With {.App = CType(p.AppItem, [Shared].AppItem)}).ToList()
        End Function

        ''' <summary>
        ''' The domains (areas) of the parameters of a curricular matrix in a school year, by OrdemArea.
        ''' </summary>
        Public Function DaListaAreasParametrosDisciplinaCurriculo(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOAreasParametrosCurriculos)
            ' Example: parameters in areas 4, 4 and 7 give the ids 4, 4, 7, which DaAreas reduces
            ' to two areas, then sorted by OrdemArea; building the full parameter list also runs
            ' its own area query.
            Return DaListaAreasParametrosDisciplinaCurriculoByIds(DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular, anoLectivo).Select(Function(x) x.FK_AreaParametroCurriculoDisciplina).ToList())
        End Function

        ''' <summary>
        ''' The domains (areas) with these keys, by OrdemArea; unknown keys are left out.
        ''' </summary>
        Public Function DaListaAreasParametrosDisciplinaCurriculoByIds(lIdArea As List(Of Integer)) As List(Of DALDTOs.DTOAreasParametrosCurriculos)
            ' The load has no order, so sorting by OrdemArea happens here in memory.
            Return DaAreas(lIdArea).OrderBy(Function(x) x.OrdemArea) _
                                   .Select(Function(a) New DALDTOs.DTOAreasParametrosCurriculos() With {
                                               .Pk_AreaParametroCurriculoDisciplina = a.Pk_AreaParametroCurriculoDisciplina,
                                               .Codigo = a.Codigo,
                                               .AbreviaturaArea = a.AbreviaturaArea,
                                               .DescricaoArea = a.DescricaoArea,
                                               .Fk_NivelEnsino = a.Fk_NivelEnsino,
                                               .AnoLectivoAreaParametro = a.AnoLectivoAreaParametro,
                                               .OrdemArea = a.OrdemArea}).ToList()
        End Function

        ''' <summary>
        ''' Shared by both list methods; the areas come back in no set order.
        ''' </summary>
        Private Shared Function DaAreas(ids As IEnumerable(Of Integer)) As List(Of AreaParametroCurriculoDisciplina)
            Dim distintos = ids.Distinct().ToList()
            ' An empty key list returns at once without querying, so a matrix with no parameters
            ' in the year gives no areas.
            If distintos.Count = 0 Then Return New List(Of AreaParametroCurriculoDisciplina)
            ' Keys without an area row simply yield nothing, which is how unknown keys drop out.
            Return New AreaParametroCurriculoDisciplinaCollection().Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina, Comparison.In, distintos).Load().ToList()
        End Function

    End Class

End Namespace
