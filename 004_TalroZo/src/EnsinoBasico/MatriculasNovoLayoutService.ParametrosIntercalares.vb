Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The interim report rows of basic education, as DaListaParametrosParaRelatorios builds the
    ''' term ones and EnsinoSecundario.ProfessorService's DaListaParametrosIntercalaresParaRelatoriosSecundario
    ''' the secondary interim ones: one per (interim note line, parameter of the school year idAno)
    ''' with the parameter's grade and its domain's grade, in the order of the note lines given,
    ''' then of the areas and the parameters. A blank description shows the value; "--" prints blank.
    ''' </summary>
    Public Function DaListaParametrosIntercalaresParaRelatorios(idAno As Integer, pksLinhasMatriculaNotas As List(Of Integer), periodo As Integer) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        ' The result list is created first so that every early exit returns an empty list and
        ' never Nothing.
        Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        ' A null or empty key list returns at once, so neither query runs with an empty IN filter.
        If pksLinhasMatriculaNotas Is Nothing OrElse pksLinhasMatriculaNotas.Count = 0 Then Return listaRet

        ' One row per interim parameter grade of the given note lines, period and basic-education
        ' AppItem. The join to ParametroCurriculoDisciplinaAnoEscolar keeps only parameters linked
        ' to idAno. The left join on the area keeps parameters that have no area, with null area
        ' columns. OrdemArea is grouped under an empty alias and is not read by name; the
        ' area-then-parameter sort uses it.
        Dim tabelaNotas As DataTable = DB.Select(Group(ProfessorSintesesAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn, "Fk_LinhaMatriculaNota"), Group(AreaParametroCurriculoDisciplina.DescricaoAreaColumn, "DescricaoArea"),
                                                 Group(ProfessorSintesesAvaliacaoIntercalar.NotaDescricaoColumn, "Descricao"), Group(ProfessorSintesesAvaliacaoIntercalar.NotaColumn, "Valor"),
                                                 Group(ParametroCurriculoDisciplina.ParametroColumn, "Parametro"), Group(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, "Pk_ParametroCurriculoDisciplina"),
                                                 Group(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, "PK_Area"), Group(ParametroCurriculoDisciplina.OrdemParametroColumn, "Ordem"), Group(AreaParametroCurriculoDisciplina.OrdemAreaColumn, "")).
            From(ProfessorSintesesAvaliacaoIntercalar.Schema).InnerJoin(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, ProfessorSintesesAvaliacaoIntercalar.Fk_ParametroCurriculoDisciplinaColumn).
            InnerJoin(ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).
            LeftOuterJoin(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, ParametroCurriculoDisciplina.Fk_AreaParametroCurriculoDisciplinaColumn).
            Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).
            And(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(pksLinhasMatriculaNotas).
            And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).
            And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.EnsinoBasico).
            OrderAsc(AreaParametroCurriculoDisciplina.Columns.OrdemArea, ParametroCurriculoDisciplina.Columns.OrdemParametro).ExecuteDataSet.Tables(0)

        ' Domain grades of the same note lines, period and AppItem, keyed by area and note line.
        ' This query has no year filter, so each parameter row can take the grade of its area's
        ' domain for its own note line.
        Dim tabelaDominiosNotas As DataTable = DB.Select(Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_AreaParametroCurriculoDisciplinaColumn, "FK_Area"), Group(ProfessorSintesesDominiosAvaliacaoIntercalar.NotaDescricaoColumn, "Nota"),
                                                         Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn, "FK_LinhaMatriculaNota")).From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).
            Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(pksLinhasMatriculaNotas).
            And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.EnsinoBasico).
            ExecuteDataSet.Tables(0)

        ' The original key list is passed along so the combined rows can follow the order of the
        ' note lines given.
        Return ListaParametrosAvaliacao(pksLinhasMatriculaNotas, tabelaNotas, tabelaDominiosNotas)
    End Function

End Class

End Namespace
