' Builds a report table for one enrolment, class and period, with one or more rows per subject
' that carry lesson and absence counts, the subject name, its synthesis and its grade. The subject
' list drives the loop, and each absence record and grade is matched to a subject by subject and
' option group. When parameters are requested, a grade expands into one row per matching
' parameter. Otherwise the grade gets a single row with blank parameter columns. Non-numeric
' grades that are tied to an item build a "value » description" legend, which is written once into
' an extra Alinea column of the first row.
Imports System.Data
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports InovarDal.IdentOrmModel
Imports TalroZo.Semestres.CRUD
Imports TalroZo.EnsinoBasico

Namespace Semestres.Relatorios
Public Class EB003a

    ''' <summary>
    ''' Cria a tabela com as faltas, notas e sumários de um aluno numa determinada turma.
    ''' Metodo criado para servir os relatorios quer do EnsinoBasico como do Secundario
    ''' </summary>
    Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As OrganizacaoPeriodo, ByVal pkTurma As Integer, ByVal usaSumarios As Boolean, ByVal comParametros As Boolean, ByVal mostraTodasDisciplinas As Boolean) As DataTable

        ' Holds the items already added to the legend, so that each item appears in it only once.
        Dim alineas_exibidas As New List(Of String)
        ' Collects the legend pieces, each prefixed with "; ". The leading separator is stripped
        ' once the loop has finished.
        Dim alineasStr As String = ""

        Dim mat As New Matricula(pkMatricula)
        Dim dt As New DataTable

        ' Both Rows.Add calls below fill these columns by position, so adding or reordering a
        ' column also means changing both calls.
        dt.Columns.Add("APrevistas", GetType(Integer))
        dt.Columns.Add("ADadas", GetType(Integer))
        dt.Columns.Add("AAssistidas", GetType(Integer))
        dt.Columns.Add("FJustificadas", GetType(Integer))
        dt.Columns.Add("FInjustificadas", GetType(Integer))
        dt.Columns.Add("Total", GetType(Integer))
        dt.Columns.Add("Disc1", GetType(String))
        dt.Columns.Add("SD1", GetType(String))

        dt.Columns.Add("Dominio", GetType(String))
        dt.Columns.Add("Parametro", GetType(String))
        dt.Columns.Add("Classif_Disc", GetType(String))
        dt.Columns.Add("Classificacao", GetType(String))
        dt.Columns.Add("Classif_Dominio", GetType(String))

        dt.AcceptChanges()

        Dim Dis_Curso As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
        ' Holds the grade entries for the subjects in Dis_Curso. Each entry is later looked up by
        ' subject and option group.
        Dim lista_sumario As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, mat.Fk_Aluno, Dis_Curso, periodo, True)

        Dim Parametros_Relatorio As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)

        If comParametros Then
            ' The grade-line ids are the keys used to fetch the parameters and to pair them with
            ' each grade.
            Dim lista_ids = (From lup In lista_sumario
                             Select lup.PK_LinhaMatriculaNota).ToList

            Dim eb As New MatriculasNovoLayoutService
            ' Levels 14, 15 and 16 get their parameters from the secondary-school service, and
            ' every other level gets them from the basic-education service.
            If mat.Fk_Nivel.IsIn({14, 15, 16}) Then
                Parametros_Relatorio = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(lista_ids, periodo.Id)
            Else
                Parametros_Relatorio = eb.DaListaParametrosParaRelatorios(lista_ids, periodo.Id)
            End If
        End If

        Dim PDAS_Faltas As List(Of DTOPDAFaltasAluno) = New PDAService().DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, False)

        For Each DIS As DTODisciplina In Dis_Curso
            ' When no absence record matches, an empty DTO is used so that the count columns take
            ' its default values.
            Dim PDAFaltaAux As DTOPDAFaltasAluno = PDAS_Faltas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = DIS.IdDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = DIS.IdGrupo)

            If PDAFaltaAux Is Nothing Then
                PDAFaltaAux = New DTOPDAFaltasAluno()
            End If

            Dim Disciplina As New Disciplina(DIS.IdDisciplina)

            Dim PK_Disciplina = DIS.IdDisciplina
            Dim PK_GrupoOpcao = DIS.IdGrupo


            Dim nota = lista_sumario.Find(Function(x) x.PK_Disciplina = PK_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = PK_GrupoOpcao)

            Dim valor_nota As String
            ' An empty Valor falls back to the description, so the grade column is never left with
            ' an empty value when a description exists.
            If nota.Valor = "" Then
                valor_nota = nota.Descricao
            Else
                valor_nota = nota.Valor
            End If

            Dim nota_adicionada As Boolean = False

            ' Only non-numeric grades with a positive item id add a piece to the legend.
            If Not nota.IsNota Then
                If nota.FK_Alinea > 0 AndAlso Not alineas_exibidas.Contains(nota.FK_Alinea) Then
                    alineas_exibidas.Add(nota.FK_Alinea)
                    alineasStr += "; " & nota.Valor & " » " & nota.Descricao
                End If
            End If

            Dim faltas_injustificadas = PDAFaltaAux.FaltasInjustificadasEDisciplinares
            Dim faltas_justificadas = PDAFaltaAux.FaltasJustificadas
            Dim faltas_totais = PDAFaltaAux.FaltasTotais
            Dim aulas_previstas = PDAFaltaAux.AulasPrevistas
            Dim aulas_dadas = PDAFaltaAux.AulasDadas
            Dim aulas_assistidas = PDAFaltaAux.AulasAssistidas

            If comParametros Then

                ' Writes one row per parameter of this grade line. nota_adicionada records that at
                ' least one row was written, which skips the plain row further down.
                For Each param In Parametros_Relatorio.FindAll(Function(x) x.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)

                    ' Corrigir a designação vazia do dominio "Sem Dominio"
                    If Not String.IsNullOrWhiteSpace(param.Area) AndAlso param.Area.Equals("Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                        param.Area = ""
                    End If

                    dt.Rows.Add(aulas_previstas, aulas_dadas, aulas_assistidas, faltas_justificadas, faltas_injustificadas, faltas_totais, Disciplina.NomeExtenso,
                                nota.Sintese, param.Area, param.Parametro, valor_nota, param.Nota, param.NotaArea)
                    nota_adicionada = True
                Next

                If nota_adicionada Then
                    Continue For
                End If

            End If

            ' Fallback row, used when parameters are off or none matched this grade line.
            dt.Rows.Add(aulas_previstas, aulas_dadas, aulas_assistidas, faltas_justificadas, faltas_injustificadas, faltas_totais, Disciplina.NomeExtenso,
                        nota.Sintese, "", "", valor_nota, "", "")

        Next

        dt.AcceptChanges()

        ' An empty table is returned without the Alinea column.
        If dt.Rows.Count = 0 Then
            Return dt
        End If

        ' Rows that already exist get no value in the new column. Only the first row is filled
        ' below.
        dt.Columns.Add("Alinea", GetType(String))
        dt.AcceptChanges()


        Dim row As DataRow = dt.Rows(0)
        row("Alinea") = ""
        ' For example, "; A » Bom; B » Suficiente" becomes "A » Bom; B » Suficiente". A string of
        ' length two or less leaves the column empty.
        If alineasStr.Length > 2 Then
            row("Alinea") = Trim(alineasStr.Substring(2))
        End If

        dt.AcceptChanges()

        Return dt

    End Function

End Class
End Namespace
