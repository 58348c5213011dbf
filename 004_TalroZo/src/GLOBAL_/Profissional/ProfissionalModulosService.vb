Imports BriteRix.DAL
Imports SubSonic
Imports ServiceStack
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' The modules of the vocational track's subjects (BriteRix's DistribuicaoModulo of a class's subject offer).
    ''' </summary>
    Partial Public Class ProfissionalModulosService

        ''' <summary>
        ''' The modules of the subject in the class (PK_DistribuicaoModulo, Descricao "number - designation",
        ''' Ordem), by module number with ordemNaturalModulos, else by the offer's order. With a shift and a
        ''' teacher, the modules the teacher's shift marks as not taught (ProfessorTurno.ModulosNaoLecionados)
        ''' are left out. idEscola and numeroTurno only name the school and shift the caller shows.
        ''' </summary>
        Public Shared Function DaModulosDaDisciplinaDaTurma(ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal ordemNaturalModulos As Boolean, ByVal idEscola As Integer,
                                                            ByVal idOfertaTurno As Integer, ByVal idProfessor As Integer, ByVal numeroTurno As Integer) As DataTable
            ' The modules of the subject's offers in the class, reached through offer,
            ' distribution and matrix. No shift is filtered here. Pk_ModuloCurricular is read only
            ' to apply the not-taught filter below.
            Dim dt As DataTable = DB.Select(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, DistribuicaoModulo.OrdemColumn, ModuloCurricular.NumeroColumn,
                                            ModuloCurricular.DesignacaoColumn, ModuloCurricular.Pk_ModuloCurricularColumn) _
                .From(DistribuicaoModulo.Schema) _
                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma) _
                .And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina) _
                .ExecuteDataSet().Tables(0)

            Dim naoLecionados As New List(Of Integer)
            ' Both a shift and a teacher are needed. With either one 0, nothing is excluded.
            If idOfertaTurno <> 0 AndAlso idProfessor <> 0 Then
                ' Every ProfessorTurno row of that shift and teacher adds its own list, so the
                ' exclusions of all such rows are joined.
                For Each r As DataRow In DB.Select(ProfessorTurno.ModulosNaoLecionadosColumn).From(ProfessorTurno.Schema) _
                        .Where(ProfessorTurno.Fk_OfertaTurnoColumn).IsEqualTo(idOfertaTurno) _
                        .And(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
                        .ExecuteDataSet().Tables(0).Rows
                    Dim json As String = r.Try(Of String)(ProfessorTurno.Columns.ModulosNaoLecionados, "")
                    ' A row with no JSON excludes nothing.
                    If String.IsNullOrWhiteSpace(json) Then Continue For
                    ' ServiceStack's FromJson parses the column. A result of Nothing is skipped.
                    Dim lista = json.FromJson(Of List(Of ModuloNaoLecionadoService.ModuloNaoLecionado))()
                    ' Only entries flagged NaoLecionado are excluded. IdModulo is compared with
                    ' the curricular module key, not the distribution key. Repeated ids do no
                    ' harm, since only Contains is used.
                    If lista IsNot Nothing Then naoLecionados.AddRange(lista.Where(Function(m) m.NaoLecionado).Select(Function(m) m.IdModulo))
                Next
            End If

            ' The table is built fresh with the three columns the summary holds. The joined
            ' columns of dt do not reach the caller.
            Dim res As New DataTable
            res.Columns.Add("PK_DistribuicaoModulo", GetType(Integer))
            res.Columns.Add("Descricao", GetType(String))
            res.Columns.Add("Ordem", GetType(Integer))
            ' The filter and ordering stay deferred until the loop below reads them.
            Dim linhas = dt.Rows.Cast(Of DataRow)().Where(Function(r) Not naoLecionados.Contains(r.Try(ModuloCurricular.Columns.Pk_ModuloCurricular, 0)))
            If ordemNaturalModulos Then
                ' Ordered by module number only, so Ordem is ignored.
                linhas = linhas.OrderBy(Function(r) r.Try(ModuloCurricular.Columns.Numero, 0))
            Else
                ' Ordered by the offer's Ordem, with the module number breaking ties. With modules
                ' 1, 2 and 3 all at Ordem 0, the result falls back to 1, 2, 3.
                linhas = linhas.OrderBy(Function(r) r.Try(DistribuicaoModulo.Columns.Ordem, 0)).ThenBy(Function(r) r.Try(ModuloCurricular.Columns.Numero, 0))
            End If
            For Each r In linhas
                ' For example, module number 4 with designation X gives Descricao "4 - X".
                res.Rows.Add(r.Try(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo, 0),
                             r.Try(ModuloCurricular.Columns.Numero, 0) & " - " & r.Try(Of String)(ModuloCurricular.Columns.Designacao, ""),
                             r.Try(DistribuicaoModulo.Columns.Ordem, 0))
            Next
            ' Empty when the subject has no modules in the class or every module was excluded.
            Return res
        End Function

    End Class
End Namespace
