Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class ProfessorService

    ''' <summary>
    ''' The domains of the grade line's subject (its curricular matrix) with their grades in the
    ''' period, each followed by its parameters of the school year and year (idAno) with their
    ''' grades: basic education's counterpart of EnsinoSecundario.ProfessorService's
    ''' DaListaParametrosDominiosAvaliacaoSinteses, on the tables Semestres.SintesesService reads.
    ''' </summary>
    Public Function DaListaParametrosDominiosAvaliacaoSintesesPeriodo(pkLinhaMatriculaNota As Integer, periodo As Integer, anoLectivo As Integer, idAno As Integer) As List(Of DTOSintesesParametrosDominiosAvaliacao)
        ' The matrix key found from the grade line decides which domains and parameters are
        ' listed. If it is 0, ListaDominiosParametros returns an empty list.
        Dim idMatriz = New MatriculaService().DaIDMatrizCurricularPelaLinhaMatriculaNota(pkLinhaMatriculaNota)
        ' Domain grades of this line and period. Chave holds the area key, so each domain can be
        ' matched to its grade later.
        Dim dominiosNotas = New ProfessorSintesesDominiosAvaliacaoCollection().
            Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota, pkLinhaMatriculaNota).
            Where(ProfessorSintesesDominiosAvaliacao.Columns.Periodo, periodo).Load().
            Select(Function(x) New NotaSintese(x.Fk_AreaParametroCurriculoDisciplina, x.Pk_ProfessorSinteseDominioAvaliacao, x.Nota, x.NotaDescricao, x.NotaPositiva, x.Sintese)).ToList()
        ' Parameter grades are keyed by parameter. FirstOrDefault later takes the first match, so
        ' the descending sort by NotaDescricao decides which grade is used when one parameter has
        ' several in the period.
        Dim parametrosNotas = New ProfessorSintesesAvaliacaoCollection().
            Where(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota, pkLinhaMatriculaNota).
            Where(ProfessorSintesesAvaliacao.Columns.Periodo, periodo).Load().
            OrderByDescending(Function(x) x.NotaDescricao).
            Select(Function(x) New NotaSintese(x.Fk_ParametroCurriculoDisciplina, x.Pk_ProfessorSinteseAvaliacao, x.Nota, x.NotaDescricao, x.NotaPositiva, x.Sintese)).ToList()
        ' Both the period method and the interim method finish in the same shared builder.
        Return ListaDominiosParametros(pkLinhaMatriculaNota, idMatriz, anoLectivo, idAno, dominiosNotas, parametrosNotas)
    End Function

    ''' <summary>The same for an interim grade line (LinhaMatriculaNotasIntercalares) and the interim grades.</summary>
    Public Function DaListaParametrosDominiosAvaliacaoSintesesIntercalres(pkLinhaMatriculaNotaIntercalar As Integer, periodo As Integer, anoLectivo As Integer, idAno As Integer) As List(Of DTOSintesesParametrosDominiosAvaliacao)
        ' Same steps as the period version, but on the interim line and the interim tables.
        Dim idMatriz = New MatriculaService().DaIDMatrizCurricularPelaLinhaMatriculaNotaIntercalar(pkLinhaMatriculaNotaIntercalar)
        Dim dominiosNotas = New ProfessorSintesesDominiosAvaliacaoIntercalarCollection().
            Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, pkLinhaMatriculaNotaIntercalar).
            Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo, periodo).Load().
            Select(Function(x) New NotaSintese(x.Fk_AreaParametroCurriculoDisciplina, x.Pk_ProfessorSinteseDominioAvaliacaoIntercalar, x.Nota, x.NotaDescricao, x.NotaPositiva, x.Sintese)).ToList()
        ' The same descending sort settles which interim grade is used when a parameter has more
        ' than one.
        Dim parametrosNotas = New ProfessorSintesesAvaliacaoIntercalarCollection().
            Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, pkLinhaMatriculaNotaIntercalar).
            Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo, periodo).Load().
            OrderByDescending(Function(x) x.NotaDescricao).
            Select(Function(x) New NotaSintese(x.Fk_ParametroCurriculoDisciplina, x.Pk_ProfessorSinteseAvaliacaoIntercalar, x.Nota, x.NotaDescricao, x.NotaPositiva, x.Sintese)).ToList()
        Return ListaDominiosParametros(pkLinhaMatriculaNotaIntercalar, idMatriz, anoLectivo, idAno, dominiosNotas, parametrosNotas)
    End Function

    ''' <summary>
    ''' Read-only holder that lets the period and interim grade entities, which are different types,
    ''' feed one builder. Chave is the area or parameter key used for matching, and Pk is the grade
    ''' row's own key.
    ''' </summary>
    Private Class NotaSintese
        Public ReadOnly Chave As Integer, Pk As Integer, Valor As String, Descricao As String, Positiva As Boolean, Sintese As String
        Public Sub New(chave As Integer, pk As Integer, valor As String, descricao As String, positiva As Boolean, sintese As String)
            ' Nothing in any text field becomes "", so the row DTOs always get strings. A
            ' placeholder for an ungraded item holds the same values as a grade left blank.
            Me.Chave = chave : Me.Pk = pk : Me.Valor = If(valor, "") : Me.Descricao = If(descricao, "") : Me.Positiva = positiva : Me.Sintese = If(sintese, "")
        End Sub
    End Class

    ''' <summary>
    ''' A header row per domain (True, order of the area), then its parameter rows (False,
    ''' prefixed "  » ", in parameter order), as Semestres.SintesesService lists them.
    ''' </summary>
    Private Function ListaDominiosParametros(pkLinha As Integer, idMatriz As Integer, anoLectivo As Integer, idAno As Integer,
                                             dominiosNotas As List(Of NotaSintese), parametrosNotas As List(Of NotaSintese)) As List(Of DTOSintesesParametrosDominiosAvaliacao)
        Dim res As New List(Of DTOSintesesParametrosDominiosAvaliacao)
        ' 0 means no matrix was found for the line, so nothing is queried.
        If idMatriz = 0 Then Return res
        Dim dominios = New CurriculosService().DaListaDominiosDisciplina(idMatriz, anoLectivo, idAno)
        ' Without domains there are no keys for the IN filter below, so the list stays empty.
        If dominios.Count = 0 Then Return res
        Dim idsDominios = dominios.Select(Function(x) x.Pk_AreaParametroCurriculoDisciplina).Distinct().ToList()
        ' A parameter is kept only if it belongs to the matrix, one of the listed domains, the
        ' school year and this app item, and is marked available for year idAno. The join on the
        ' year table can return a parameter more than once, so the loop removes repeats.
        Dim parametros = DB.Select().From(ParametroCurriculoDisciplina.Schema).
            InnerJoin(ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn, ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).
            Where(ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).
            And(ParametroCurriculoDisciplina.Columns.Fk_AreaParametroCurriculoDisciplina).In(idsDominios).
            And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).
            And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).
            And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).
            And(ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.MilaLia).
            OrderAsc(ParametroCurriculoDisciplina.Columns.OrdemParametro).
            ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().GetList()

        ' Domains come in OrdemArea order, and each header row is followed at once by its own
        ' parameters. Example: a domain with two parameters gives three rows: the header (True),
        ' then two rows (False) prefixed "  » ".
        For Each area In dominios.OrderBy(Function(x) x.OrdemArea)
            Dim idArea = area.Pk_AreaParametroCurriculoDisciplina
            ' A domain with no grade gets a placeholder with Pk 0 and empty values, so every
            ' domain still has a header row.
            Dim nd = If(dominiosNotas.FirstOrDefault(Function(x) x.Chave = idArea), New NotaSintese(idArea, 0, "", "", False, ""))
            ' An empty description is shown as "Sem Domínio". The raw DescricaoArea is still
            ' passed as a separate argument.
            Dim descricao As String = If(area.DescricaoArea = "", "Sem Domínio", area.DescricaoArea)
            res.Add(New DTOSintesesParametrosDominiosAvaliacao(nd.Pk, pkLinha, idArea, descricao, nd.Descricao, True, area.DescricaoArea, nd.Valor, nd.Positiva, nd.Descricao, area.OrdemArea) With {.Sintese = nd.Sintese})
            ' GroupBy keeps groups in order of first appearance, and First takes that first row,
            ' so duplicates are dropped and the OrdemParametro order stays.
            For Each p As ParametroCurriculoDisciplina In parametros.Where(Function(x) x.Fk_AreaParametroCurriculoDisciplina = idArea).GroupBy(Function(x) x.Pk_ParametroCurriculoDisciplina).Select(Function(g) g.First())
                Dim idParametro = p.Pk_ParametroCurriculoDisciplina
                ' A parameter with no grade gets a placeholder with Pk 0, in the same way as a
                ' domain.
                Dim np = If(parametrosNotas.FirstOrDefault(Function(x) x.Chave = idParametro), New NotaSintese(idParametro, 0, "", "", False, ""))
                ' Each parameter row takes the displayed domain text as its domain name, and also
                ' carries the domain's grade description (nd.Descricao).
                res.Add(New DTOSintesesParametrosDominiosAvaliacao(np.Pk, pkLinha, idParametro, "  » " & p.Parametro, np.Descricao, False, descricao, np.Valor, np.Positiva, nd.Descricao, p.OrdemParametro) With {.Sintese = np.Sintese})
            Next
        Next
        ' The list is empty when the line has no matrix or the matrix has no domains.
        Return res
    End Function

End Class
End Namespace
