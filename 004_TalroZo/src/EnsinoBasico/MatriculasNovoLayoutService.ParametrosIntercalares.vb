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
        Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        If pksLinhasMatriculaNotas Is Nothing OrElse pksLinhasMatriculaNotas.Count = 0 Then Return listaRet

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

        Dim tabelaDominiosNotas As DataTable = DB.Select(Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_AreaParametroCurriculoDisciplinaColumn, "FK_Area"), Group(ProfessorSintesesDominiosAvaliacaoIntercalar.NotaDescricaoColumn, "Nota"),
                                                         Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn, "FK_LinhaMatriculaNota")).From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).
            Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(pksLinhasMatriculaNotas).
            And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.EnsinoBasico).
            ExecuteDataSet.Tables(0)

        For Each pk As Integer In pksLinhasMatriculaNotas.Distinct()
            Dim parametrosVistos As New HashSet(Of Integer)
            For Each row As DataRow In tabelaNotas.Select("Fk_LinhaMatriculaNota = " & pk)
                If Not parametrosVistos.Add(CInt(row("Pk_ParametroCurriculoDisciplina"))) Then Continue For

                Dim descricao = DataRows.Try(Of String)(row, "Descricao", "")
                Dim avaliacao As String = If(Trim(descricao) = "", DataRows.Try(Of String)(row, "Valor", ""), descricao)
                Dim dominio As String = ""
                Dim filtroDominio = tabelaDominiosNotas.Select("FK_Area = " & DataRows.Try(row, "PK_Area", 0) & " AND FK_LinhaMatriculaNota = " & pk)
                If filtroDominio.Length > 0 Then dominio = DataRows.Try(Of String)(filtroDominio(0), "Nota", "")
                If dominio.Trim = "--" Then dominio = ""
                If avaliacao.Trim = "--" Then avaliacao = ""

                listaRet.Add(New DTOParametroCurriculoDisciplinaAvaliacao(pk, DataRows.Try(Of String)(row, "DescricaoArea", ""),
                                                                          DataRows.Try(Of String)(row, "Parametro", ""), avaliacao, dominio))
            Next
        Next
        Return listaRet
    End Function

End Class

End Namespace
