Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Partial Public Class InstrumentosDeAvaliacao

    ''' <summary>
    ''' The term grades of a class's students in a subject, one Periodos per term (Modelo.Id 1 to 3,
    ''' dated at the term's end): a professional class (AppItem.Profissional or Inovar_Profissional)
    ''' has its module's single grade (DaNotasModuloProfissional); any other class the grades of
    ''' its students' grade lines (LinhaMatriculaNota.Nota1P to Nota3P).
    ''' </summary>
    Public Shared Function DaNotasPeriodos(pkTurma As Integer, pkDisciplina As Integer, pkModulo As Integer, pkGrupoOpcaoDisciplinar As Integer,
                                           pksOfertaTurno As IEnumerable(Of Integer), anoLetivo As Integer, app As AppItem) As List(Of Periodos)
        ' Professional classes take their grades from the module, so the rest of the method runs
        ' only for other classes and builds its three terms from the grade lines.
        If app = AppItem.Profissional OrElse app = AppItem.Inovar_Profissional Then
            Return DaNotasModuloProfissional(pkTurma, pkDisciplina, pkModulo, pkGrupoOpcaoDisciplinar, pksOfertaTurno, anoLetivo)
        End If

        ' The joins give one row per grade line of the class in this subject. A student with more
        ' than one such line gives more than one row, and so more than one result in each term.
        Dim q = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                          DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
                                          DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P,
                                          DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P,
                                          DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P) _
            .From(DALENSINOBASICO.LinhaMatriculaNota.Schema) _
            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
        ' A zero option group adds no filter. Any other value keeps only the curriculum rows of
        ' that group.
        If pkGrupoOpcaoDisciplinar <> 0 Then q = q.And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcaoDisciplinar)
        ' The shift filter is added only when the list is non-empty and its first item is not
        ' zero. For example, {0, 5} adds no filter, while {5, 0} filters by both 5 and 0.
        If pksOfertaTurno IsNot Nothing AndAlso pksOfertaTurno.Any() AndAlso pksOfertaTurno.FirstOrDefault() <> 0 Then
            q = q.And(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        End If
        Dim dt = q.ExecuteDataSet().Tables(0)

        ' The school year is looked up by its year number. Its three term end dates become the
        ' Data of terms 1 to 3, in that order.
        Dim al As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLetivo)
        Dim fins = {al.P1DataFim, al.P2DataFim, al.P3DataFim}
        ' Term p reads its grade from colunas(p - 1) and its end date from fins(p - 1), so both
        ' arrays must stay in term order.
        Dim colunas = {DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P}
        ' Student identities are fetched once, for the distinct student keys of the result rows.
        Dim alunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno))

        Dim lista As New List(Of Periodos)
        ' Every term walks the same rows and reads only its own grade column. The list therefore
        ' holds term p at index p - 1.
        For p = 1 To 3
            ' For p = 2 the name is "2.ºP", and Modelo.Id, ID and the date index all follow p.
            Dim periodo As New Periodos With {
                .Modelo = New ModelosDeInstrumentosDeAvaliacao.Instrumento With {.Id = p, .Nome = p & ".ºP", .CodigoInstrumento = 0},
                .Data = fins(p - 1),
                .IDDisciplina = pkDisciplina,
                .IDModulo = pkModulo,
                .ID = p}
            For Each r As DataRow In dt.Rows
                Dim idAluno = r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                ' Rows whose student has no identity record add no result, so a term can hold
                ' fewer results than there are rows.
                If Not alunos.ContainsKey(idAluno) Then Continue For
                ' The class order number fills both Numero and Ordem.
                Dim ordem = r.Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)
                periodo.Notas.Add(New Resultados With {
                    .IDAluno = idAluno,
                    .Nota = r.Try(Of String)(colunas(p - 1), ""),
                    .Nome = alunos(idAluno).Nome,
                    .Numero = ordem,
                    .Ordem = ordem,
                    .Processo = alunos(idAluno).NumeroProcesso})
            Next
            ' A term is added even with no results, so this path returns exactly three items.
            lista.Add(periodo)
        Next
        Return lista
    End Function

End Class

''' <summary>The grades of semester classes by assessment moment.</summary>
Public Class InstrumentosSemestres

    ''' <summary>
    ''' One Periodos per moment (ID the moment's id) with the grades (activity Avaliacao) the
    ''' class's students have in the subject, its option group and type, in the assessments store.
    ''' </summary>
    Public Shared Function DaNotasPeriodosAlunos(pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer,
                                                 pksOfertaTurno As IEnumerable(Of Integer), anoLetivo As Integer, pkTipoDisciplina As Integer) As List(Of InstrumentosDeAvaliacao.Periodos)
        Dim api As New MilaLia.Avaliacoes.V3.API("", AppItem.BasicoSecundario)
        ' Only Avaliacao activities are fetched. Records with an empty Disciplina are dropped
        ' before deserializing; the rest must match subject, option group and type through
        ' IsEqual.
        Dim avaliacoes = api.ListarAvaliacoesDaTurmaEActividades(CStr(pkTurma), {Semestres.TiposDeAvaliacaoAPI.Avaliacao.ToString()}) _
            .Where(Function(a) Not String.IsNullOrEmpty(a.Disciplina) AndAlso
                               ServiceStack.Text.JsonSerializer.DeserializeFromString(Of Semestres.DTODisciplina)(a.Disciplina).IsEqual(pkDisciplina, pkGrupoOpcaoDisciplinar, pkTipoDisciplina)) _
            .ToList()

        Dim lista As New List(Of InstrumentosDeAvaliacao.Periodos)
        ' Each distinct Momento gives one Periodos. A moment key that is not an integer drops its
        ' whole group, while "2" becomes ID 2.
        For Each grupo In avaliacoes.GroupBy(Function(a) a.Momento)
            Dim idMomento As Integer
            If Not Integer.TryParse(grupo.Key, idMomento) Then Continue For
            Dim periodo As New InstrumentosDeAvaliacao.Periodos With {.ID = idMomento, .IDDisciplina = pkDisciplina}
            For Each a In grupo
                Dim idAluno As Integer
                ' A record whose Aluno is not an integer is skipped, but its moment is still
                ' added, even if that leaves it empty.
                If Not Integer.TryParse(a.Aluno, idAluno) Then Continue For
                ' A null NotaValor becomes "". ID keeps the record's own id.
                periodo.Notas.Add(New InstrumentosDeAvaliacao.Resultados With {.IDAluno = idAluno, .Nota = If(a.NotaValor, ""), .ID = a.Id})
            Next
            lista.Add(periodo)
        Next
        ' GroupBy keeps moments in the order they first appear, not in numeric order, so the list
        ' is unsorted.
        Return lista
    End Function

End Class
