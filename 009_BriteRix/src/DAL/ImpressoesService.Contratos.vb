' Builds DataTables for printed reports: a per-discipline module summary for one student, and two
' clause listings for training contracts. ImprimirFichaHabilitacoes brings together three sources.
' It takes the student's disciplines from ServicoHabilitacao, the module marks for each discipline
' from ServicoMatricula, and the class-wide late-module table from
' ImprimirRelacaoAlunosModuloAtraso, and turns them into one row per discipline. The two contract
' methods copy DTOContratos items, from ServicoCurso or ServicoEmpresa, into identical
' Clausula/Titulo/Descricao tables. Every method calls AcceptChanges after each added row, so the
' returned rows are in the Unchanged state.
Option Strict Off
Imports System.Data.Odbc
Imports System.Data
Imports BriteRix.DALCore
Imports BriteRix.DALDTOs



Imports BriteRix.DALDTOs.DTOMapasMensais
Imports BriteRix.DALDTOs.DTOHorarioAula
Imports BriteRix.DALDTOs.DTOReports
Imports MilaLia.Core
Imports MilaLia.Core.Ext

Namespace DAL
Partial Public Class ImpressoesService


#Region "Faltas Modulares"

    ''' <summary>
    ''' Imprimir Ficha Habilitações
    ''' </summary>
    Public Function ImprimirFichaHabilitacoes(ByVal IDAluno As Integer, ByVal Processo As Integer, ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean) As System.Data.DataTable
        Dim aluno As DALIDENT.IdentAluno
        Dim DS, dsAux As DataSet

        ' The column order must match the positional values passed to Rows.Add below; the column
        ' names are kept as written.
        Dim dtFinal As DataTable = New DataTable
        dtFinal.Columns.Add("NomeAluno", GetType(String))
        dtFinal.Columns.Add("Disiciplina", GetType(String))
        dtFinal.Columns.Add("TotalModConcluidos", GetType(Integer))
        dtFinal.Columns.Add("TotalModAtrase", GetType(Integer))
        dtFinal.Columns.Add("MediaModConcluidos", GetType(Double))
        dtFinal.Columns.Add("ModClassificacao", GetType(String))
        dtFinal.AcceptChanges()


        DS = New DataSet()

        ' Table 0 holds one row per discipline, and each row must carry PK_LinhaMatricula,
        ' Pk_OfertaCurricular, Pk_Disciplina and NomeExtenso.
        DS.Tables.Add(ServicoHabilitacao.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola))

        ' Fetched once for the whole class rather than per discipline, then narrowed to this
        ' student and discipline by the Select below.
        Dim dtAtrasosNaoResolvidos As System.Data.DataTable = ImprimirRelacaoAlunosModuloAtraso(IDTurma, IDEscola, OrdemNaturalModulos, True, New List(Of Integer), False)

        ' Loaded once; its Nome is repeated on every output row.
        aluno = New DALIDENT.IdentAluno(IDAluno)

        Dim TotalModuloAtraso As Integer
        Dim TotalModuloConcluido As Integer
        Dim TotalNotas As Double
        Dim MediaModulos As Double
        Dim Classificacao As String

        For Each row_LinhaMatricula As DataRow In DS.Tables(0).Rows
            ' Returns the module rows for this discipline's enrolment line. Table 0 must contain
            ' Pk_LinhaMatriculaModulo and Nota.
            dsAux = ServicoMatricula.DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(CInt(row_LinhaMatricula("PK_LinhaMatricula")), _
                                                                                           CInt(row_LinhaMatricula("Pk_OfertaCurricular")), _
                                                                                           IDAluno, _
                                                                                           CInt(row_LinhaMatricula("Pk_Disciplina")), _
                                                                                           OrdemNaturalModulos)

            ' Reset for each discipline so that counts, sums and the code list do not carry over
            ' from the previous one.
            TotalModuloConcluido = 0
            TotalModuloAtraso = 0
            TotalNotas = 0
            MediaModulos = 0
            Classificacao = ""

            Dim linha As LinhaMatriculaModulo
            Dim moduloDistribuido As DistribuicaoModulo
            Dim moduloCurricular As ModuloCurricular
            For Each row_DS As DataRow In dsAux.Tables(0).Rows

                ' Each module row is resolved through its distribution to its curricular module
                ' only to obtain Codigo. This happens for every row, including rows whose Nota is
                ' zero.
                linha = New LinhaMatriculaModulo(row_DS("Pk_LinhaMatriculaModulo"))
                moduloDistribuido = New DistribuicaoModulo(linha.Fk_DistribuicaoModulo)
                moduloCurricular = New ModuloCurricular(moduloDistribuido.Fk_ModuloCurricular)

                ' A Nota of zero is treated as not concluded, so that module adds nothing to the
                ' count, the sum or the list.
                If CDbl(row_DS("Nota")) <> 0 Then
                    TotalModuloConcluido += 1
                    TotalNotas += CDbl(row_DS("Nota"))

                    ' The first concluded module starts the list and later ones are appended after
                    ' a semicolon. For example, codes M1 with 12 and M2 with 15 give "M1 (12);M2
                    ' (15)".
                    If Trim(Classificacao) = "" Then
                        Classificacao = moduloCurricular.Codigo + " (" & CStr(row_DS("Nota")) & ")"
                    Else
                        Classificacao = Classificacao & ";" & moduloCurricular.Codigo & " (" & CStr(row_DS("Nota")) & ")"
                    End If
                End If

            Next

            ' The nonzero count guards the division. For example, marks 12 and 15 give 27 / 2 =
            ' 13.5. With no concluded modules, the average stays 0.
            If TotalModuloConcluido Then
                MediaModulos = Math.Round(TotalNotas / TotalModuloConcluido, 2)
            End If


            ' The filter is built by concatenating the student's process number and the discipline
            ' id. Each matching row adds one for every non-empty ModuloAtraso1 to ModuloAtraso13
            ' column, so a single row can add up to 13, and several matching rows are summed.
            For Each rowAtraso As System.Data.DataRow In dtAtrasosNaoResolvidos.Select("NumProcesso = " & Processo & " AND IDDisciplina = " & CInt(row_LinhaMatricula("Pk_Disciplina")) & "")

                    If CStr(rowAtraso("ModuloAtraso1")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso2")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso3")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso4")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso5")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso6")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso7")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso8")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso9")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso10")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso11")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso12")) <> "" Then
                        TotalModuloAtraso += 1
                    End If
                    If CStr(rowAtraso("ModuloAtraso13")) <> "" Then
                        TotalModuloAtraso += 1
                    End If

                Next

            ' Values are positional: student name, discipline name, concluded count, late count,
            ' average and the code list.
            dtFinal.Rows.Add(aluno.Nome, _
                             row_LinhaMatricula("NomeExtenso"), _
                             TotalModuloConcluido, _
                             TotalModuloAtraso, _
                             MediaModulos, _
                             Classificacao)
            dtFinal.AcceptChanges()

        Next

        Return dtFinal

    End Function

#End Region


    Public Function ImprimirContratoFormacaoCurso(ByVal IDCurso As Integer, ByVal AnoLectivoInicio As Integer, ByVal AnoLectivoFim As Integer, ByVal IDEscola As Integer) As DataTable
        Dim dtContrato As DataTable = New DataTable

        dtContrato.Columns.Add("Clausula", GetType(String))
        dtContrato.Columns.Add("Titulo", GetType(String))
        dtContrato.Columns.Add("Descricao", GetType(String))

        dtContrato.AcceptChanges()

        ' Produces one row per clause, in the order the service returns them. An empty list yields
        ' a table that has the columns but no rows.
        For Each contrato As DTOContratos In ServicoCurso.DaListaContratosCurso(IDCurso, AnoLectivoInicio, AnoLectivoFim, IDEscola)

            dtContrato.Rows.Add(contrato.Clausula, _
               contrato.TituloClausula, _
               contrato.Contrato)

            dtContrato.AcceptChanges()

        Next

        Return dtContrato

    End Function

    Public Function ImprimirContratoFormacaoFCT(ByVal IDMatriculaAlunoFCT As Integer) As DataTable
        Dim dtContrato As DataTable = New DataTable

        dtContrato.Columns.Add("Clausula", GetType(String))
        dtContrato.Columns.Add("Titulo", GetType(String))
        dtContrato.Columns.Add("Descricao", GetType(String))

        dtContrato.AcceptChanges()

        ' Same columns and row handling as ImprimirContratoFormacaoCurso. Only the source differs:
        ' clauses come from the protocols linked to one FCT enrolment.
        For Each contrato As DTOContratos In ServicoEmpresa.DaListaProtocolosAlunoEmpresa(IDMatriculaAlunoFCT)

            dtContrato.Rows.Add(contrato.Clausula, _
               contrato.TituloClausula, _
               contrato.Contrato)

            dtContrato.AcceptChanges()

        Next

        Return dtContrato

    End Function


End Class
End Namespace
