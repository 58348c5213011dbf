Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The term report rows of basic education, as EnsinoSecundario.ProfessorService's
    ''' DaListaParametrosParaRelatoriosSecundario builds them for secondary: one per (note line,
    ''' parameter) with the parameter's grade and its domain's grade, in the order of the note lines
    ''' given, then of the areas and the parameters. A blank description shows the value; "--" prints
    ''' blank.
    ''' </summary>
    Public Function DaListaParametrosParaRelatorios(pksLinhasMatriculaNotas As IEnumerable(Of Integer), periodo As Integer) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        ' The keys are read into a list once, so the empty check and both IN filters below use the
        ' same values; an empty list returns the empty result before any query runs.
        Dim pks = pksLinhasMatriculaNotas.ToList()
        Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        If pks.Count = 0 Then Return listaRet

        ' Every column is wrapped in Group, so rows that agree in all selected columns collapse
        ' into one; the rows come back sorted by area order, then parameter order, and
        ' ListaParametrosAvaliacao keeps that order within each note line.
        Dim tabelaNotas As DataTable = DB.Select(Group(ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn, "Fk_LinhaMatriculaNota"), Group(AreaParametroCurriculoDisciplina.DescricaoAreaColumn, "DescricaoArea"),
                                                 Group(ProfessorSintesesAvaliacao.NotaDescricaoColumn, "Descricao"), Group(ProfessorSintesesAvaliacao.NotaColumn, "Valor"),
                                                 Group(ParametroCurriculoDisciplina.ParametroColumn, "Parametro"), Group(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, "Pk_ParametroCurriculoDisciplina"),
                                                 Group(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, "PK_Area"), Group(ParametroCurriculoDisciplina.OrdemParametroColumn, "Ordem"), Group(AreaParametroCurriculoDisciplina.OrdemAreaColumn, ""),
                                                 Group(ParametroCurriculoDisciplina.Fk_MatrizCurricularColumn, "Fk_MatrizCurricular")).
            From(ProfessorSintesesAvaliacao.Schema).InnerJoin(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn).
            LeftOuterJoin(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, ParametroCurriculoDisciplina.Fk_AreaParametroCurriculoDisciplinaColumn).
            Where(ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(periodo).
            And(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).In(pks).
            OrderAsc(AreaParametroCurriculoDisciplina.Columns.OrdemArea, ParametroCurriculoDisciplina.Columns.OrdemParametro).ExecuteDataSet.Tables(0)

        ' Domain marks are filtered by term and by the basic education app item; they are later
        ' matched to each parameter row by its area and its note line.
        Dim tabelaDominiosNotas As DataTable = DB.Select(Group(ProfessorSintesesDominiosAvaliacao.Fk_AreaParametroCurriculoDisciplinaColumn, "FK_Area"), Group(ProfessorSintesesDominiosAvaliacao.NotaDescricaoColumn, "Nota"),
                                                         Group(ProfessorSintesesDominiosAvaliacao.Fk_LinhaMatriculaNotaColumn, "FK_LinhaMatriculaNota")).From(ProfessorSintesesDominiosAvaliacao.Schema).
            Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).In(pks).
            And(ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.EnsinoBasico).
            ExecuteDataSet.Tables(0)

        ' The note line keys are passed along so that the output follows the callers' order of
        ' note lines rather than the order in which the query returned the rows.
        Return ListaParametrosAvaliacao(pks, tabelaNotas, tabelaDominiosNotas)
    End Function

    ''' <summary>One row per parameter of each enrolment grade line (the first in area and parameter order), with its
    ''' assessment (the description, else the value) and its area's domain mark; "--" reads as none.</summary>
    Private Shared Function ListaParametrosAvaliacao(pks As IEnumerable(Of Integer), tabelaNotas As DataTable, tabelaDominiosNotas As DataTable) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)
        ' Caches each curriculum matrix by id, so that parameters sharing a matrix create only one
        ' MatrizCurricular object per call.
        Dim matrizes As New Dictionary(Of Integer, InovarDal.DALENSINOBASICO.MatrizCurricular)
        ' Distinct stops a note line that is given twice from producing its rows twice.
        For Each pk As Integer In pks.Distinct()
            ' Tracks the parameters already emitted for this note line, because the grouped query
            ' can return the same parameter in more than one row.
            Dim parametrosVistos As New HashSet(Of Integer)
            For Each row As DataRow In tabelaNotas.Select("Fk_LinhaMatriculaNota = " & pk)
                ' The first row of a parameter wins, which is the first one in area and parameter
                ' order.
                If Not parametrosVistos.Add(CInt(row("Pk_ParametroCurriculoDisciplina"))) Then Continue For

                Dim descricao = DataRows.Try(Of String)(row, "Descricao", "")
                ' A description that holds only whitespace counts as blank: Descricao " " with
                ' Valor "4" gives "4".
                Dim avaliacao As String = If(Trim(descricao) = "", DataRows.Try(Of String)(row, "Valor", ""), descricao)
                Dim dominio As String = ""
                ' The filter matches on the area of this parameter row and on the current note
                ' line; when PK_Area cannot be read, it matches only marks stored under area 0.
                Dim filtroDominio = tabelaDominiosNotas.Select("FK_Area = " & DataRows.Try(row, "PK_Area", 0) & " AND FK_LinhaMatriculaNota = " & pk)
                ' If several domain marks exist for the same area and note line, only the first
                ' returned row is used.
                If filtroDominio.Length > 0 Then dominio = DataRows.Try(Of String)(filtroDominio(0), "Nota", "")
                ' "--" stands for no mark, and the comparison is made after trimming, so " -- "
                ' also prints blank.
                If dominio.Trim = "--" Then dominio = ""
                ' This check runs after the description fallback, so a "--" that came from Valor
                ' is cleared as well.
                If avaliacao.Trim = "--" Then avaliacao = ""

                Dim dto = New DTOParametroCurriculoDisciplinaAvaliacao(pk, DataRows.Try(Of String)(row, "DescricaoArea", ""),
                                                                       DataRows.Try(Of String)(row, "Parametro", ""), avaliacao, dominio)
                ' The parameter's subject and option group, from its matrix (where the query read it).
                Dim idMatriz = If(row.Table.Columns.Contains("Fk_MatrizCurricular"), DataRows.Try(row, "Fk_MatrizCurricular", 0), 0)
                ' A zero matrix id, whether from a missing column or an unreadable value, leaves
                ' the subject and group at the DTO's own values.
                If idMatriz <> 0 Then
                    ' Each matrix is loaded on the first use of its id and is reused for the rest
                    ' of the call.
                    If Not matrizes.ContainsKey(idMatriz) Then matrizes(idMatriz) = New InovarDal.DALENSINOBASICO.MatrizCurricular(idMatriz)
                    dto.Fk_Disciplina = matrizes(idMatriz).Fk_Disciplina
                    dto.Fk_GrupoOpcaoDisciplinar = matrizes(idMatriz).Fk_GrupoOpcaoDisciplinar
                End If
                listaRet.Add(dto)
            Next
        Next
        ' One DTO per distinct note line and parameter pair; the list is empty when no assessment
        ' row matches.
        Return listaRet
    End Function

End Class

End Namespace
