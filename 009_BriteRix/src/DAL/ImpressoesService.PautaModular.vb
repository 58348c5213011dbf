' Builds the per-module grade sheet for one class and period as a DataTable with one row per
' student. The column layout comes first: NumProcesso and Nome, then two string columns for each
' module that each selected discipline graded in the period, plus Campo1 for the averbamento value
' when requested. Each student row is then filled by position from ListaNotas, one cell per entry.
' A cell holds either the module grade (with EF, NF or an enrolment-situation abbreviation in its
' place) or the number of absences for that module. The rows are returned as a copy sorted by name
' or by number.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports SubSonic

Namespace DAL
    Partial Public Class ImpressoesService


        ''' <summary>
        ''' ListaDisciplinas entries are '#'-separated, with the discipline ID in field 0 and the
        ''' formation component ID in field 2. ListaNotas entries carry the discipline in field 0,
        ''' the module in field 2, the cell type in field 4 and the component in field 5.
        ''' Non-numeric IDs make CInt throw, and entries with too few fields raise an index error.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaModular(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal IDTurma As Integer, ByVal IDPeriodo As Integer, ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date, ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, ByVal NumPautaTurmaProcesso As Boolean, ByVal LTipoFaltas As List(Of Integer), ByVal MostraAverbamento As Boolean) As DataTable

            Dim ServicoMISI As New MISIService()

            Dim i As Integer
            Dim linha() As String
            Dim IDDisciplina, IDComponenteFormacao, IDModulo As Integer
            Dim Nota As String
            Dim dsDadosModulos, ds As DataSet
            Dim DadosModulos As DataTable = New DataTable
            Dim dvNotas As DataView
            Dim contador As Integer

            Dim LTipoAverbamento As List(Of DTOGenericoPK_Valor)


            'Criar a datatable de notas
            DadosModulos.Columns.Add("NumProcesso", GetType(Integer))
            ' NumProcesso is typed Integer, so the student number written into it later must
            ' convert to an integer, and the final sort on it is numeric.
            DadosModulos.Columns.Add("Nome", GetType(String))
            DadosModulos.AcceptChanges()

            ' Module columns are numbered from Campo5 upward, which leaves Campo1 free for the
            ' averbamento column added at the end.
            contador = 4
            ' Loaded once before the student loop and reused for every student's averbamento
            ' lookup.
            LTipoAverbamento = ServicoUtil.GetListaValoresAverbamento(0)

            ' Enrolment lines of the class with any situation other than 1, with discipline,
            ' component, situation date and abbreviation; these are read later to put the
            ' situation abbreviation in place of a grade.
            ds = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.DataSituacao, SituacaoMatricula.Columns.Abreviatura) _
                 .From(OfertaCurricular.Schema) _
                 .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                 .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                 .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                 .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                 .Where(OfertaCurricular.Columns.Fk_Turma).In({IDTurma}.ToList) _
                 .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(1).ExecuteDataSet

            ' This pass only creates columns; the grades are read per student further down.
            For i = 0 To ListaDisciplinas.Count - 1
                ' desmembrar a linha:
                ' Cabeçalho: IDDisciplina#NOME_DISCIPLINA#IDComponenteFormacao
                ' Notas: IDAluno#NomeAluno#Nota#
                linha = Split(ListaDisciplinas.Item(i), "#")
                IDDisciplina = CInt(linha(0))
                IDComponenteFormacao = CInt(linha(2))

                'Para cada disciplinas selecionada devo criar as colunas correspondentes
                dsDadosModulos = New DataSet
                Dim SQLModulos As String = ""

                ' Both branches select the modules of this discipline and component in the class
                ' whose grade date falls in the period and whose distribution workload is
                ' non-zero, grouped so each module appears once. The flag only changes the
                ' ordering: by module Numero, or by the distribution Ordem.
                If OrdemNaturalNosModulos Then
                    SQLModulos = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo) _
                                 .From(OfertaCurricular.Schema) _
                                 .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                 .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                 .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                 .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement

                    SQLModulos += "WHERE (" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo, DataFimPeriodo) & ") AND (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "
                    SQLModulos += "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
                    SQLModulos += "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
                Else
                    SQLModulos = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo") _
                                    .From(OfertaCurricular.Schema) _
                                    .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                    SQLModulos += "WHERE (" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo, DataFimPeriodo) & ") AND (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ")  AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "
                    SQLModulos += "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
                    SQLModulos += "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
                End If
                ' Only the number of rows returned is used below, not their values.
                dsDadosModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLModulos)

                ' Two columns are added per module. For example, with contador at 4 and three
                ' modules, this adds Campo5 to Campo10 and leaves contador at 10.
                For Each rowModulo As DataRow In dsDadosModulos.Tables(0).Rows
                    contador += 1
                    DadosModulos.Columns.Add("Campo" & CStr(contador) & "", GetType(String))
                    contador += 1
                    DadosModulos.Columns.Add("Campo" & CStr(contador) & "", GetType(String))
                    DadosModulos.AcceptChanges()
                Next

            Next

            'Acrescentar a colunas de average
            If MostraAverbamento Then
                ' When there are more module columns than ListaNotas entries, the surplus columns
                ' with the highest numbers are removed. This way the averbamento value, appended
                ' after the last ListaNotas cell, falls into Campo1. Example: Campo5 to Campo10
                ' give 8 columns; with 4 entries, 6 > 4, so Campo10 and Campo9 are removed.
                If DadosModulos.Columns.Count - 2 > ListaNotas.Count Then
                    Dim ContaColuna As Integer = contador
                    ' Counting down from contador works because the Campo columns were created
                    ' with consecutive numbers ending at contador.
                    For ColunaRemover As Integer = 1 To (DadosModulos.Columns.Count - 2) - ListaNotas.Count
                        Dim strNomeColuna As String = "Campo" & CStr(ContaColuna)
                        DadosModulos.Columns.Remove(strNomeColuna)
                        ContaColuna -= 1
                        DadosModulos.AcceptChanges()
                    Next
                End If
                ' Added last, so it is the final column and receives the final value of each row.
                DadosModulos.Columns.Add("Campo1", GetType(String))
                DadosModulos.AcceptChanges()
            End If

            'Aqui tenho de verificar cada aluno
            Dim itemAluno As DTOListaAlunosDirectorTurma
            For Each itemAluno In ServicoTurma.DaListaAlunosTurma(IDTurma)

                'Obter a nota de cada disciplina/componente
                Dim NotasFinais As String = ""
                Dim ListaItemsDadosModulo As List(Of String) = New List(Of String)
                ' The first cell goes into the Integer NumProcesso column and holds either the
                ' process number or the order number.
                If NumPautaTurmaProcesso = True Then
                    ListaItemsDadosModulo.Add(itemAluno.Processo)
                Else
                    ListaItemsDadosModulo.Add(itemAluno.NumOrdem)
                End If
                ListaItemsDadosModulo.Add(itemAluno.NomeAluno)

                'Ter em atenção que poderão existir vários dsNotas com diferentes notas dependendo da disciplina!!!!!!!!!!!!!!!!
                Dim dtDados As DataTable = New DataTable
                ' Per-student grade buffer, filled from every selected discipline before the
                ' ListaNotas cells are resolved, so each cell can filter it by discipline,
                ' component and module.
                dtDados.Columns.Add("IDDisciplina", GetType(Integer))
                dtDados.Columns.Add("IDModulo", GetType(Integer))
                dtDados.Columns.Add("Nota", GetType(Double))
                dtDados.Columns.Add("IDComponenteFormacao", GetType(Integer))
                dtDados.AcceptChanges()

                ' Holds one row per absence record; the number of matching rows for a module is
                ' the value shown in absence cells.
                Dim dtFaltas As DataTable = New DataTable
                dtFaltas.Columns.Add("IDDisciplina", GetType(Integer))
                dtFaltas.Columns.Add("IDModulo", GetType(Integer))
                dtFaltas.Columns.Add("IDComponenteFormacao", GetType(Integer))
                dtFaltas.AcceptChanges()

                For i = 0 To ListaDisciplinas.Count - 1
                    ' desmembrar a linha:
                    ' Cabeçalho: IDDisciplina#NOME_DISCIPLINA#IDComponenteFormacao
                    ' Notas: IDAluno#NomeAluno#Nota#
                    linha = Split(ListaDisciplinas.Item(i), "#")

                    Dim dsNotas As DataSet = ServicoMatricula.DaNotasModulosAlunoTurmaDisciplina(IDTurma, CInt(linha(0)), CInt(linha(2)), itemAluno.IDMatricula, OrdemNaturalNosModulos, IDEscola)
                    ' The grades fetched for the student and discipline are narrowed here to rows
                    ' of this class.
                    For Each row In dsNotas.Tables(0).Select("FK_Turma = " & IDTurma & "")
                        Dim dblNota As Double = row.Try("Nota", 0.0)
                        Dim situacao As Integer = row.Try("FK_SituacaoModulo", 0)
                        ' Situations 4 and 5 are stored as the markers -99 and -999 in the Double
                        ' column so they can be turned into EF and NF when the cell is written.
                        If situacao = 4 Then dblNota = -99
                        If situacao = 5 Then dblNota = -999

                        dtDados.Rows.Add(linha(0), row("Fk_ModuloCurricular"), dblNota, linha(2))
                    Next
                    dtDados.AcceptChanges()

                    ' Each returned integer is a module ID and is added as one absence row for
                    ' this discipline and component.
                    Dim ListaFaltas As List(Of Integer) = ServicoFaltas.DaListaModulosFaltasAlunoDisciplina(IDTurma, itemAluno.IDMatricula, CInt(linha(0)), DataInicioPeriodo, DataFimPeriodo, LTipoFaltas, CInt(linha(2)))
                    For il = 0 To ListaFaltas.Count - 1
                        dtFaltas.Rows.Add(CInt(linha(0)), ListaFaltas.Item(il), CInt(linha(2)))
                    Next
                    dtFaltas.AcceptChanges()

                Next

                ' One cell per ListaNotas entry, in list order, so this order must match the
                ' column order created above.
                For J = 0 To ListaNotas.Count - 1

                    linha = Split(ListaNotas.Item(J), "#")
                    IDDisciplina = CInt(linha(0))
                    IDModulo = CInt(linha(2))
                    Dim strTipoNota As String = linha(4)
                    IDComponenteFormacao = CInt(linha(5))
                    Nota = "--"

                    ' Only the type "Nt" reads grades; every other type is treated as an absence
                    ' count.
                    If strTipoNota = "Nt" Then
                        'Se ALUNO está inserido na turma à data inicio completa nisndo => Verificar situação no fim do período
                        Dim EncontrouNota As Boolean = False
                        ' If several rows match, the last one wins. The Double is read back as
                        ' text, so -99 becomes "-99" and maps to EF, and -999 maps to NF.
                        For Each ItemDT In dtDados.Select("IDDisciplina = " & IDDisciplina & " AND IDComponenteFormacao = " & IDComponenteFormacao & " AND IDModulo = " & IDModulo & "")
                            Nota = ItemDT.Try("Nota", "--")
                            If Nota = "-99" Then
                                Nota = "EF"
                            End If
                            If Nota = "-999" Then
                                Nota = "NF"
                            End If
                            EncontrouNota = True
                        Next

                        ' Only the first matching enrolment line is examined, because of the Exit
                        ' For at the end of the loop body.
                        For Each rowLM In ds.Tables(0).Select("FK_Matricula = " & itemAluno.IDMatricula & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & "")
                            If CInt(rowLM.Item("Fk_SituacaoMatricula")) > 1 Then
                                ' With no grade found, the situation abbreviation replaces "--".
                                ' With a grade, the replacement is considered only when the
                                ' situation date is on or after the period start. In both cases it
                                ' happens only while the cell still reads "--". An abbreviation of
                                ' AM or TR is also kept in NotasFinais for the averbamento column,
                                ' and the last one set for the student wins.
                                If EncontrouNota = False Then
                                    If Nota = "--" Then
                                        Nota = rowLM.Item("Abreviatura")
                                        If {"AM", "TR"}.Contains(Nota) Then
                                            NotasFinais = Nota
                                        End If
                                    End If
                                Else
                                    If UtilService.CDateMinha(rowLM.Item("DataSituacao")).Date >= DataInicioPeriodo.Date Then
                                        If Nota = "--" Then
                                            Nota = rowLM.Item("Abreviatura")
                                            If {"AM", "TR"}.Contains(Nota) Then
                                                NotasFinais = Nota
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            Exit For
                        Next


                    Else
                        ' Counts absence rows for this exact discipline, component and module; a
                        ' count of zero keeps "--".
                        Dim NumFaltasponto As Integer = dtFaltas.Select("IDDisciplina = " & IDDisciplina & " AND IDComponenteFormacao = " & IDComponenteFormacao & " AND IDModulo = " & IDModulo & "").Length
                        If NumFaltasponto <> 0 Then Nota = CStr(NumFaltasponto)
                    End If

                    ListaItemsDadosModulo.Add(Nota)
                Next

                'Averbamento 
                If MostraAverbamento Then
                    ' blnExcecao starts True, so a non-empty NotasFinais is written directly
                    ' unless the EF check below returns False.
                    Dim blnExcecao As Boolean = True
                    If NotasFinais = "EF" Then blnExcecao = ServicoMISI.VerificaAlunoExcluidoFaltasTodasDisciplinas(itemAluno.IDMatricula)
                    If NotasFinais <> "" And blnExcecao = True Then
                        ListaItemsDadosModulo.Add(NotasFinais)
                    Else
                        ' Otherwise the student's averbamento ID is matched by PK_ID against the
                        ' preloaded list, and the first match's Valor_Registo is written; with no
                        ' match the cell stays empty.
                        Dim extValAverbamento As String = ""
                        Dim NovaLista As List(Of DTOGenericoPK_Valor)

                        ' The predicate calls GetAverbamentoMatricula once for each list element.
                        NovaLista = LTipoAverbamento.Where(Function(a) a.PK_ID = ServicoMatricula.GetAverbamentoMatricula(itemAluno.IDMatricula)).ToList

                        Dim extLTipoAverbamento = (From r In LTipoAverbamento Where NovaLista.Contains(r) = True).ToList

                        If Not extLTipoAverbamento Is Nothing Then
                            If extLTipoAverbamento.Count <> 0 Then
                                extValAverbamento = extLTipoAverbamento(0).Valor_Registo
                            End If
                        End If

                        ListaItemsDadosModulo.Add(extValAverbamento)
                    End If
                End If

                ' Values are assigned to columns by position. Fewer values than columns leave the
                ' rest at their default, while more values than columns make Add throw.
                DadosModulos.Rows.Add(ListaItemsDadosModulo.ToArray)
                DadosModulos.AcceptChanges()

            Next

            ' The sort is set on the view, and ToTable copies the rows in that sorted order into
            ' the returned table.
            dvNotas = DadosModulos.DefaultView
            If OrdemPautaAlfabetica Then
                dvNotas.Sort = "Nome"
            Else
                dvNotas.Sort = "NumProcesso"
            End If

            DadosModulos = New DataTable
            DadosModulos = dvNotas.ToTable

            Return DadosModulos

        End Function



    End Class
End Namespace
