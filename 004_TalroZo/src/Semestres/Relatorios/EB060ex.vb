' Builds a report table for one enrolment and period, with one row per filled assessment parameter
' of each discipline, or a single row for a discipline with none. Disciplines, their grade records
' and the parameter list are loaded once before the loop. Each discipline is matched to its grade
' record by discipline and option-group ids, then to its parameters by grade-line key. Filled
' grades flagged as grades trigger exam and final-score lookups. After the loop, alinea texts and
' attendance totals go only into the first row, in columns added only when the table has rows.
Imports System.Web.UI
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALWEBService
Imports InovarDal.IdentOrmModel
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.StringExt
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace Semestres.Relatorios
    Public Class EB060ex
        Public Function EB060Ex(ByVal pkMatricula As Integer, ByVal periodo As OrganizacaoPeriodo, ByVal acores As Boolean, todasDisciplinas As Boolean) As DataTable

            Dim dt06 As New DataTable

            dt06.Columns.Add("Disciplina", GetType(String))
            dt06.Columns.Add("Avaliacao_Qualitativa", GetType(String))

            dt06.Columns.Add("Dominio", GetType(String))
            dt06.Columns.Add("Parametro", GetType(String))
            dt06.Columns.Add("Classificacao", GetType(String))
            dt06.Columns.Add("SinteseDescritiva", GetType(String))

            dt06.Columns.Add("Class_Dominio", GetType(String))

            dt06.Columns.Add("NotaExame", GetType(String))
            dt06.Columns.Add("NotaPeriodo", GetType(String))

            dt06.AcceptChanges()

            Dim service As New MatriculasNovoLayoutService()
            Dim serviceT As New TurmaServiceNovoLayout()
            Dim examService As New EnsinoBasico.ExamesService()
            Dim cs As New CurriculosService()
            Dim alineas As New List(Of String)

            Dim mat As New Matricula(pkMatricula)
            Dim t = New Turma(mat.Fk_Turma)
            Dim idNivelEnsino = cs.DaIDNivelEnsinoPelaTurma(t.Pk_Turma)

            ' This list drives the loop and is also passed below, so grade records are fetched for
            ' the same disciplines.
            Dim disciplinas = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(mat.Fk_Turma, pkMatricula, True)
            Dim listaNotasAlunoDisciplinasAlineasSintese As List(Of DTONotaAlineaSinteseAlunoDisciplina) =
            ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(
                mat.Fk_Turma, pkMatricula,
                mat.Fk_Aluno, disciplinas, periodo, True)

            ' Parameters are fetched for every grade-line key in the grade list at once, then
            ' filtered per discipline inside the loop.
            Dim listaAreasParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) =
                New MatriculasNovoLayoutService().DaListaParametrosParaRelatorios((From item In listaNotasAlunoDisciplinasAlineasSintese
                                                                                   Select item.PK_LinhaMatriculaNota).ToList, periodo.Id)

            For Each dr As DTODisciplina In disciplinas
                Dim id_disc As Integer = dr.IdDisciplina
                Dim id_disc_grupo As Integer = dr.IdGrupo


                Dim disc As New Disciplina(id_disc)

                ' Matching on both ids picks the record of the student's option group when a
                ' discipline appears in several groups.
                Dim nota = listaNotasAlunoDisciplinasAlineasSintese.Find(Function(x) x.PK_Disciplina = id_disc _
                                                                            AndAlso x.PK_GrupoOpcaoDisciplinar = id_disc_grupo)


                ' avalTrimestre keeps the raw period grade for the NotaPeriodo column; notaPeriodo
                ' starts equal to it and is replaced by the computed final score when exam lookups
                ' run.
                Dim avalTrimestre As String = nota.Valor
                Dim notaPeriodo As String = avalTrimestre
                Dim exameNotua As String = ""
                Dim foundFromParametros As Boolean = False 'Variável para verificar se já inseriu alguma area e parametros, de modo a saber quando é uma disciplina em que nao existe nada preenchido e inserir manualmente uma linha 
                If nota.Valor <> "" AndAlso nota.IsNota Then
                    ' The tuple from GetScores feeds both score calls below, together with the
                    ' teaching level and school year.
                    Dim data As Tuple(Of String, String, Boolean) = examService.GetScores(mat.Fk_Aluno, id_disc, t.AnoLectivo, 1)
                    exameNotua = examService.GetScoreByCallsAndDiscipline(data.Item1, data.Item2, idNivelEnsino, t.AnoLectivo, id_disc, data.Item3).ToString()

                    notaPeriodo = examService.GetFinalScoreByMatricula(data.Item1, data.Item2, acores, idNivelEnsino,
                                                                       data.Item3, t.AnoLectivo, pkMatricula, id_disc, id_disc_grupo)

                    ' Scores of "-1" or "-2" are turned into empty strings before the rows are
                    ' written.
                    If {"-2", "-1"}.Contains(exameNotua) Then exameNotua = ""
                    If {"-2", "-1"}.Contains(notaPeriodo) Then notaPeriodo = ""

                    ' A flagged grade that is not numeric still adds its value and description to
                    ' the alinea list.
                    If Not IsNumeric(nota.Valor) Then
                        alineas.Add("{0} » {1}".FormatWith(nota.Valor, nota.Descricao))
                    End If

                Else
                    ' Every record that is empty or not flagged as a grade lands here, so an empty
                    ' value still yields an entry such as " » description".
                    alineas.Add(nota.Valor & " » " & nota.Descricao)
                End If

                'Se nao existe em nenhuma area/parametro adiciono logo a linha manualmente

                'Se for uma disciplina sem nada lançado nao adiciona
                For Each dto In (From p In listaAreasParametros Where p.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)
                    ' Parameters with neither a parameter grade nor an area grade produce no row.
                    If dto.Nota = "" AndAlso dto.NotaArea = "" Then Continue For

                    If Not String.IsNullOrWhiteSpace(dto.Area) Then
                        ' The "Sem Domínio" placeholder, in any letter case, is shown as an empty
                        ' domain.
                        If String.Equals(dto.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                            dto.Area = ""
                        End If
                    End If


                    ' Avaliacao_Qualitativa receives the computed final score, while NotaPeriodo
                    ' receives the raw period grade.
                    dt06.Rows.Add(disc.NomeExtenso, notaPeriodo.FillEmpty("--"), dto.Area, dto.Parametro,
                                  dto.Nota, nota.Sintese, dto.NotaArea, exameNotua.FillEmpty("--"),
                                  avalTrimestre.FillEmpty("--"))
                    foundFromParametros = True

                Next

                ' Reached when no parameters matched or all were skipped, so each discipline still
                ' gets one row with empty domain columns.
                If Not foundFromParametros Then _
               dt06.Rows.Add(disc.NomeExtenso, notaPeriodo.FillEmpty("--"), "", "", "", nota.Sintese, "", exameNotua.FillEmpty("--"), avalTrimestre.FillEmpty("--"))
            Next
            dt06.AcceptChanges()
            ' An empty table is returned without the alinea and attendance columns, since those
            ' values live on row 0.
            If dt06.Rows.Count = 0 Then
                Return dt06
            End If

            dt06.Columns.Add("Alinea", GetType(String))
            dt06.Columns.Add("A_Previstas", GetType(String))
            dt06.Columns.Add("A_Dadas", GetType(String))
            dt06.Columns.Add("A_Assistidas", GetType(String))
            dt06.Columns.Add("F_Justificadas", GetType(String))
            dt06.Columns.Add("F_InJustificadas", GetType(String))
            dt06.Columns.Add("F_Total", GetType(String))
            dt06.AcceptChanges()

            ' Alinea and attendance values cover the whole enrolment, so they are written once,
            ' onto the first row only.
            Dim dr1 As DataRow = dt06.Rows(0)

            ' Distinct drops repeated "value » description" texts before joining them with "; ".
            dr1.Item("Alinea") = String.Join("; ", alineas.Distinct)


            Dim serv As New PDAService

            ' Attendance comes from the first record returned for this enrolment, class and
            ' period.
            Dim faltas As DTOPDAFaltasAluno = serv.DaPDAsEFaltasMatricula_Comum(pkMatricula, t.Pk_Turma, periodo, True, True, True).FirstOrDefault


            dr1.Item("A_Previstas") = faltas.AulasPrevistas
            dr1.Item("A_Dadas") = faltas.AulasDadas
            dr1.Item("A_Assistidas") = faltas.AulasAssistidas
            dr1.Item("F_Justificadas") = faltas.FaltasJustificadas
            dr1.Item("F_InJustificadas") = faltas.FaltasInjustificadasEDisciplinares
            dr1.Item("F_Total") = faltas.FaltasTotais

            dt06.AcceptChanges()

            Return dt06

        End Function

    End Class
End Namespace
