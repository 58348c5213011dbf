Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij

    Partial Public Class MatriculasService

        ''' <summary>
        ''' The term report rows of the modules, as MatriculasNovoLayoutService.DaListaParametrosParaRelatorios gives
        ''' them for the subjects, from the module tables: one per (module grade line, parameter) of the module's
        ''' curriculum (ProfessorSintesesAvaliacaoModulo with ParametroCurriculoModulo) with the parameter's grade (the
        ''' description, else the value; "--" prints blank) and its area's mark (ProfessorSintesesDominiosAvaliacaoModulo),
        ''' the module and its option group from the parameter's modular matrix. The areas are read from the one areas
        ''' table the DAL holds (AreaParametroCurriculoDisciplina).
        ''' </summary>
        Public Function DaListaParametrosParaRelatoriosModulos(pksLinhasMatriculaNotas As IEnumerable(Of Integer), periodo As Integer) As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao)
            ' Each line's entries are appended to this list in the order of the distinct keys, so
            ' the result is grouped by module grade line.
            Dim listaRet As New List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao)
            ' Duplicate keys are removed so that the loop below visits each line once; a key given
            ' twice would otherwise repeat all of its rows.
            Dim pks = pksLinhasMatriculaNotas.Distinct().ToList()
            ' With no lines there is nothing to report, so the method returns before running
            ' either query.
            If pks.Count = 0 Then Return listaRet

            ' The inner join drops grade rows whose parameter is missing. The left joins keep a
            ' parameter that has no matrix or no area, and those columns are then read as 0 or ""
            ' below. Rows are ordered by parameter key, and DataTable.Select with no sort returns
            ' them in that insertion order.
            Dim tabelaNotas As DataTable = DB.Select(ProfessorSintesesAvaliacaoModulo.Fk_LinhaMatriculaNotaColumn.QualifiedName & " AS Fk_LinhaMatriculaNota",
                                                     ProfessorSintesesAvaliacaoModulo.NotaDescricaoColumn.QualifiedName & " AS Descricao",
                                                     ProfessorSintesesAvaliacaoModulo.NotaColumn.QualifiedName & " AS Valor",
                                                     ParametroCurriculoModulo.ParametroColumn.QualifiedName & " AS Parametro",
                                                     ParametroCurriculoModulo.Pk_ParametroCurriculoModuloColumn.QualifiedName & " AS Pk_Parametro",
                                                     ParametroCurriculoModulo.Fk_AreaParametroCurriculoModuloColumn.QualifiedName & " AS PK_Area",
                                                     AreaParametroCurriculoDisciplina.DescricaoAreaColumn.QualifiedName & " AS DescricaoArea",
                                                     MatrizModular.Fk_ModuloColumn.QualifiedName & " AS Fk_Modulo",
                                                     MatrizModular.Fk_GrupoOpcaoModularColumn.QualifiedName & " AS Fk_GrupoOpcaoModular").
                From(ProfessorSintesesAvaliacaoModulo.Schema).
                InnerJoin(ParametroCurriculoModulo.Pk_ParametroCurriculoModuloColumn, ProfessorSintesesAvaliacaoModulo.Fk_ParametroCurriculoModuloColumn).
                LeftOuterJoin(MatrizModular.Pk_MatrizModularColumn, ParametroCurriculoModulo.Fk_MatrizModularColumn).
                LeftOuterJoin(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, ParametroCurriculoModulo.Fk_AreaParametroCurriculoModuloColumn).
                Where(ProfessorSintesesAvaliacaoModulo.Columns.Periodo).IsEqualTo(periodo).
                And(ProfessorSintesesAvaliacaoModulo.Fk_LinhaMatriculaNotaColumn).In(pks).
                OrderAsc(ParametroCurriculoModulo.Pk_ParametroCurriculoModuloColumn.QualifiedName).ExecuteDataSet().Tables(0)

            ' The area marks of the same lines and term come from one query and are matched in
            ' memory per line and area, rather than one query per row.
            Dim tabelaDominios As DataTable = DB.Select(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_AreaParametroCurriculoModulo & " AS FK_Area",
                                                        ProfessorSintesesDominiosAvaliacaoModulo.Columns.NotaDescricao & " AS Nota",
                                                        ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_LinhaMatriculaNotaModulo & " AS FK_LinhaMatriculaNota").
                From(ProfessorSintesesDominiosAvaliacaoModulo.Schema).
                Where(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Fk_LinhaMatriculaNotaModulo).In(pks).
                And(ProfessorSintesesDominiosAvaliacaoModulo.Columns.Periodo).IsEqualTo(periodo).ExecuteDataSet().Tables(0)

            For Each pk In pks
                Dim vistos As New HashSet(Of Integer)
                For Each row As DataRow In tabelaNotas.Select("Fk_LinhaMatriculaNota = " & pk)
                    If Not vistos.Add(row.Try("Pk_Parametro", 0)) Then Continue For
                    Dim descricao = row.Try(Of String)("Descricao", "")
                    ' A description that is empty or only spaces falls back to the numeric grade.
                    ' For example, Descricao " " with Valor "14" gives "14", while Descricao "Bom"
                    ' wins over any value.
                    Dim avaliacao As String = If(Trim(descricao) = "", row.Try(Of String)("Valor", ""), descricao)
                    Dim dominio As String = ""
                    ' The filter text is built from integers. A parameter with no area reads
                    ' PK_Area as 0, so it only matches area marks stored with FK_Area 0.
                    Dim filtro = tabelaDominios.Select("FK_Area = " & row.Try("PK_Area", 0) & " AND FK_LinhaMatriculaNota = " & pk)
                    ' If several marks match the same area and line, the first one returned is
                    ' used.
                    If filtro.Length > 0 Then dominio = filtro(0).Try(Of String)("Nota", "")
                    ' Both checks trim first, so " -- " is blanked too, but any other value keeps
                    ' its spaces.
                    If dominio.Trim = "--" Then dominio = ""
                    If avaliacao.Trim = "--" Then avaliacao = ""
                    Dim dto As New DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao(pk, row.Try(Of String)("DescricaoArea", ""), row.Try(Of String)("Parametro", ""), avaliacao, dominio)
                    ' The module goes into the subject slot and is 0 when the parameter has no
                    ' modular matrix.
                    dto.Fk_Disciplina = row.Try("Fk_Modulo", 0)
                    dto.Fk_GrupoOpcaoDisciplinar = row.Try("Fk_GrupoOpcaoModular", 0)
                    listaRet.Add(dto)
                Next
            Next
            Return listaRet
        End Function

        ''' <summary>
        ''' The planned and given lessons of the enrolment in each module given, in the class: one row per module line
        ''' (Fk_Disciplina is the module, Fk_GrupoOpcaoDisciplinar its option group) with the line's recorded totals
        ''' (PrevistasDadasProfij, which keeps the module's totals whatever the term); with usaSumarios the given
        ''' lessons are the module's summaries in the class between the dates instead.
        ''' </summary>
        Public Function DaAulasPrevistasEDadasAlunoModulos(pkMatricula As Integer, pksModulos As IEnumerable(Of Integer), lPeriodos As List(Of Integer), usaSumarios As Boolean,
                                                           pkTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            ' lPeriodos is taken and unused: the module lines' records hold no term.
            Dim res As New DataTable
            ' The column order matters: Rows.Add below passes its values by position, in this same
            ' order.
            res.Columns.Add("Pk_LinhaMatriculaModulo", GetType(Integer))
            res.Columns.Add("Fk_Disciplina", GetType(Integer))
            res.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            res.Columns.Add("AulasPrevistas", GetType(Integer))
            res.Columns.Add("AulasDadas", GetType(Integer))
            Dim modulos = pksModulos.Distinct().ToList()
            ' An empty input still returns the five-column table, so callers get the same shape
            ' with no rows.
            If modulos.Count = 0 Then Return res

            ' Lines without a shift offer, modular offer or matrix are dropped by the inner joins.
            ' The shift offer key is kept for the summaries filter below.
            Dim linhas As DataTable = DB.Select(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn.QualifiedName & " AS Pk_LinhaMatriculaModulo",
                                                MatrizModular.Fk_ModuloColumn.QualifiedName & " AS Fk_Modulo",
                                                MatrizModular.Fk_GrupoOpcaoModularColumn.QualifiedName & " AS Fk_GrupoOpcaoModular",
                                                OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn.QualifiedName & " AS Pk_OfertaTurnoModulo").From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizModular.Columns.Fk_Modulo).In(modulos).ExecuteDataSet().Tables(0)
            If linhas.Rows.Count = 0 Then Return res

            ' The records of all the lines are loaded in one query and then split per line in
            ' memory.
            Dim registos = New PrevistasDadasProfijCollection().Where(PrevistasDadasProfij.Columns.FK_LinhaMatricula, SubSonic.Comparison.In, linhas.Distinct("Pk_LinhaMatriculaModulo")).Load()
            For Each r As DataRow In linhas.Rows
                Dim pkLinha = r.Try("Pk_LinhaMatriculaModulo", 0)
                Dim pkModulo = r.Try("Fk_Modulo", 0)
                ' A line can have several records, and they are summed. For example, records 20/18
                ' and 10/9 give 30 planned and 27 given; a line with no record gives 0 and 0.
                Dim doLinha = registos.Where(Function(x) x.FK_LinhaMatricula = pkLinha).ToList()
                Dim previstas = doLinha.Sum(Function(x) x.AulasPrevistas)
                Dim dadas = doLinha.Sum(Function(x) x.AulasDadas)
                ' Only the given lessons are replaced; the planned lessons still come from the
                ' records.
                If usaSumarios Then
                    ' This counts summary rows for the class and module, with shift 0 or the
                    ' line's own shift, on days from the start date to the end date inclusive,
                    ' since time parts are cut. It runs one query per line.
                    dadas = DB.Select(ProfessorSumarioModulo.Pk_ProfessorSumarioColumn.QualifiedName).From(ProfessorSumarioModulo.Schema).
                        Where(ProfessorSumarioModulo.Columns.Fk_Turma).IsEqualTo(pkTurma).
                        And(ProfessorSumarioModulo.Columns.Fk_Modulo).IsEqualTo(pkModulo).
                        And(ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo).In(0, r.Try("Pk_OfertaTurnoModulo", 0)).
                        And(ProfessorSumarioModulo.Columns.DataSumario).IsBetweenAnd(dataInicio.Date, dataTermo.Date).
                        ExecuteDataSet().Tables(0).Rows.Count
                End If
                res.Rows.Add(pkLinha, pkModulo, r.Try("Fk_GrupoOpcaoModular", 0), previstas, dadas)
            Next
            ' The added rows are marked as unchanged, so the table reports no pending changes.
            res.AcceptChanges()
            Return res
        End Function

    End Class

End Namespace
