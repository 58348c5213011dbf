Imports MilaLia.Core.Extensions.Data
Imports DALPROF = BriteRix.DAL

Namespace Semestres.Consulta
    ''' <summary>
    ''' The modules of one subject line of a vocational enrolment with their grades, in the offer's
    ''' module order.
    ''' </summary>
    Public Class ClassificacaoDoModuloLoader

        ''' <summary>
        ''' One module of the enrolment line as LoadFrom reads it from a query row. A column without
        ''' a value takes the fallback that LoadFrom passes to Try: 0, "" or False.
        ''' </summary>
        Public Class ClassificacaoDoModulo
            ''' <summary>
            ''' Key of the enrolment line's module record, which is the table the query starts from;
            ''' 0 when the row gives none.
            ''' </summary>
            Public Property Pk_LinhaMatriculaModulo As Integer
            ''' <summary>The curricular year the module's offer belongs to.</summary>
            Public Property AnoModulo As String
            ''' <summary>
            ''' Built by NomeDoModulo from the module's code and designation, so it is never
            ''' Nothing.
            ''' </summary>
            Public Property NomeModulo As String
            Public Property NotaDoModulo As Double
            ''' <summary>The grade's date as stored; "" when the module has no grade date.</summary>
            Public Property DataNota As String
            ''' <summary>
            ''' False when the row gives no value.
            ''' </summary>
            Public Property NotaPorEquivalencia As Boolean
        End Class

        ''' <param name="idAluno">The student; the enrolment line already names them.</param>
        ''' <param name="todosOsModulos">True lists every module of the offer; False only the graded ones.</param>
        Public Function LoadFrom(idDisciplina As Integer, idLinhaMatricula As Integer, idOfertaCurricular As Integer, idAluno As Integer, todosOsModulos As Boolean) As List(Of ClassificacaoDoModulo)
            ' Starts from the enrolment line's module records and joins through the module
            ' distribution to the module, the offer and the curricular distribution that supplies
            ' Ano. Only the enrolment line and the offer select rows, so a module distributed to
            ' another offer is left out. Ordering by the distribution's Ordem column gives the
            ' result its module order.
            Dim dt As DataTable = DALPROF.DB.Select(DALPROF.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, DALPROF.LinhaMatriculaModulo.Columns.Nota,
                                                    DALPROF.LinhaMatriculaModulo.Columns.DataNota, DALPROF.LinhaMatriculaModulo.Columns.NotaPorEquivalencia,
                                                    DALPROF.ModuloCurricular.Columns.Codigo, DALPROF.ModuloCurricular.Columns.Designacao, DALPROF.DistribuicaoCurricular.Columns.Ano) _
                .From(DALPROF.LinhaMatriculaModulo.Schema) _
                .InnerJoin(DALPROF.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, DALPROF.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                .InnerJoin(DALPROF.ModuloCurricular.Pk_ModuloCurricularColumn, DALPROF.DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .Where(DALPROF.LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).IsEqualTo(idLinhaMatricula) _
                .And(DALPROF.DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(idOfertaCurricular) _
                .OrderAsc(DALPROF.DistribuicaoModulo.OrdemColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)

            ' One entry per query row, in the query's order. DataNota is read directly: DBNull
            ' becomes "", and any other value becomes text through CStr.
            Dim lista = dt.Rows.Cast(Of DataRow).Select(Function(r) New ClassificacaoDoModulo With {
                .Pk_LinhaMatriculaModulo = r.Try(Of Integer)(DALPROF.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, 0),
                .AnoModulo = r.Try(Of String)(DALPROF.DistribuicaoCurricular.Columns.Ano, ""),
                .NomeModulo = NomeDoModulo(r.Try(Of String)(DALPROF.ModuloCurricular.Columns.Codigo, ""), r.Try(Of String)(DALPROF.ModuloCurricular.Columns.Designacao, "")),
                .NotaDoModulo = r.Try(Of Double)(DALPROF.LinhaMatriculaModulo.Columns.Nota, 0),
                .DataNota = If(IsDBNull(r(DALPROF.LinhaMatriculaModulo.Columns.DataNota)), "", CStr(r(DALPROF.LinhaMatriculaModulo.Columns.DataNota))),
                .NotaPorEquivalencia = r.Try(Of Boolean)(DALPROF.LinhaMatriculaModulo.Columns.NotaPorEquivalencia, False)}).ToList()

            ' RemoveAll keeps the remaining entries in their order. For example, grades 14, 0 and
            ' 9.5 leave 14 and 9.5.
            If Not todosOsModulos Then lista.RemoveAll(Function(m) m.NotaDoModulo <= 0)
            Return lista
        End Function

        ''' <summary>"code - name", or whichever of the two is set.</summary>
        Public Shared Function NomeDoModulo(codigo As String, designacao As String) As String
            ' When the code is blank, the result is the trimmed designation. A designation that is
            ' Nothing or only spaces gives "".
            If String.IsNullOrWhiteSpace(codigo) Then Return If(designacao, "").Trim()
            ' A code with a blank designation gives the code alone, with no dash.
            If String.IsNullOrWhiteSpace(designacao) Then Return codigo.Trim()
            ' For example, " M1" and "Algebra " give "M1 - Algebra".
            Return codigo.Trim() & " - " & designacao.Trim()
        End Function

    End Class
End Namespace
