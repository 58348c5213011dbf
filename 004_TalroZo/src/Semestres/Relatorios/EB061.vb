' Builds a period report table for one enrolment, with one row per assessed discipline holding the
' shown grade, the descriptive synthesis and, optionally, exam and final scores. Each discipline
' is matched to its grade record by discipline and option-group ids. The displayed grade text is
' then chosen by a chain of overrides driven by the comAlineas and getExamsScores flags. Alinea
' descriptions collect into one string across the loop. After the loop, that string and the
' attendance totals go into the first row, in columns added only when the table has rows.
Imports System.Runtime.CompilerServices
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALWEBService
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.StringExt
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace Semestres.Relatorios
    Public Class EB061
        Public Function Listar(pkMatricula As Integer, periodo As OrganizacaoPeriodo, pkTurma As Integer, usaSumarios As Boolean, acores As Boolean, getExamsScores As Boolean, mostraTodasDisciplinas As Boolean, comAlineas As Boolean) As DataTable

            ' Holds the alinea ids already appended by the non-grade step below, so each of those
            ' appears once.
            Dim disciplinasNaAlinea As New List(Of Integer)
            ' Built from "; value » description" pieces; the leading "; " is cut off at the end.
            Dim alinea As String = ""

            Dim faltasCls As New FaltasServiceNovoLayout()
            Dim matriculasCls As New MatriculasNovoLayoutService()
            Dim servT As New TurmaServiceNovoLayout()
            Dim ser As New GLOBAL_.UtilService()

            Dim dt06 As New DataTable

            dt06.Columns.Add("Disc1", GetType(String))
            dt06.Columns.Add("SD1", GetType(String))
            dt06.Columns.Add("Dominio", GetType(String))
            dt06.Columns.Add("Parametro", GetType(String))
            dt06.Columns.Add("Classif_Disc", GetType(String))
            dt06.Columns.Add("Classificacao", GetType(String))

            dt06.Columns.Add("NotaExame", GetType(String))
            dt06.Columns.Add("Classif_Final", GetType(String))

            dt06.AcceptChanges()

            Dim mat As New Matricula(pkMatricula)

            Dim disciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            Dim listaNotasAlunoDisciplinasAlineasSintese As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, mat.Fk_Aluno, disciplinas, periodo, True)

            Dim examService As New EnsinoBasico.ExamesService
            Dim turma = New Turma(pkTurma)

            Dim nivel = New NomeAnoEscolar(mat.Fk_Nivel)

            For Each dr As DTODisciplina In disciplinas

                Dim id_disc As Integer = dr.IdDisciplina
                Dim id_disc_grupo As Integer = dr.IdGrupo

                Dim disc As New Disciplina(id_disc)

                Dim notaDto = listaNotasAlunoDisciplinasAlineasSintese.Find(Function(x) x.PK_Disciplina = id_disc _
                                                                            AndAlso x.PK_GrupoOpcaoDisciplinar = id_disc_grupo)

                ' The description is preferred over the raw value when it is filled.
                Dim nota As String = If(notaDto.Descricao = "", notaDto.Valor, notaDto.Descricao)

                ' With comAlineas, the alinea value is appended to the grade text, so "Bom" plus
                ' "B" gives "Bom B", and its description joins the alinea string; this step does
                ' not consult or update disciplinasNaAlinea.
                If comAlineas AndAlso notaDto.FK_Alinea <> 0 Then
                    Dim alinhaAluno = EnsinoBasico.UtilService.HashAvaliacaoAlineas({notaDto.FK_Alinea}.ToList)
                    If alinhaAluno.Any Then
                        nota &= " " & alinhaAluno.First.Value.Valor
                        alinea &= "; " & alinhaAluno.First.Value.Valor & " » " & alinhaAluno.First.Value.Descricao
                    End If
                End If

                ' Later steps override earlier ones: a non-grade record with an alinea shows its
                ' value, or its description when the value is empty, and getExamsScores then
                ' forces the raw value regardless.
                If notaDto.IsNota = False AndAlso notaDto.FK_Alinea > 0 Then
                    nota = If(notaDto.Valor = "", notaDto.Descricao, notaDto.Valor)
                End If

                If getExamsScores Then
                    nota = notaDto.Valor
                End If

                ' Non-grade records add their alinea text once per alinea id, however many
                ' disciplines share that id.
                If notaDto.FK_Alinea <> 0 AndAlso Not notaDto.IsNota AndAlso Not disciplinasNaAlinea.Contains(notaDto.FK_Alinea) Then
                    disciplinasNaAlinea.Add(notaDto.FK_Alinea)
                    alinea &= "; " & notaDto.Valor & " » " & notaDto.Descricao
                End If

                Dim exameNota As String = ""
                Dim notaPeriodo As String = ""

                If getExamsScores Then

                    Dim data As Tuple(Of String, String, Boolean) = examService.GetScores(mat.Fk_Aluno, id_disc, turma.AnoLectivo, 1)
                    ' The final score is looked up through the enrolment line behind this grade
                    ' line, loaded from the grade-line key.
                    Dim notaLinha As New LinhaMatriculaNota(notaDto.PK_LinhaMatriculaNota)
                    Dim notaPeriodo2 = examService.GetFinalScoreByLinhaMatricula(data.Item1, data.Item2, acores, nivel.Fk_NivelEnsino,
                                                                                data.Item3, notaLinha.Fk_LinhaMatricula)

                    exameNota = examService.GetScoreByCallsAndDiscipline(data.Item1, data.Item2, nivel.Fk_NivelEnsino, turma.AnoLectivo, dr.IdDisciplina, data.Item3)
                    notaPeriodo = notaPeriodo2

                    ' Any value listed in ExamesService.EMPTY becomes an empty cell.
                    If EnsinoBasico.ExamesService.EMPTY.Contains(exameNota) Then exameNota = ""
                    If EnsinoBasico.ExamesService.EMPTY.Contains(notaPeriodo) Then notaPeriodo = ""

                End If

                ' Dominio, Parametro and Classificacao are always empty here, and the exam and
                ' final scores stay empty unless getExamsScores is set.
                dt06.Rows.Add(disc.NomeExtenso, notaDto.Sintese, "", "", nota, "", exameNota, notaPeriodo)

            Next

            dt06.AcceptChanges()

            ' An empty table is returned with only the eight base columns.
            If dt06.Rows.Count = 0 Then
                Return dt06
            End If

            dt06.Columns.Add("APrevistas", GetType(String))
            dt06.Columns.Add("ADadas", GetType(String))
            dt06.Columns.Add("AAssistidas", GetType(String))
            dt06.Columns.Add("FJustificadas", GetType(String))
            dt06.Columns.Add("FInJustificadas", GetType(String))
            dt06.Columns.Add("Total", GetType(String))
            dt06.Columns.Add("Alinea", GetType(String))

            dt06.AcceptChanges()

            Dim dr1 As DataRow = dt06.Rows(0)
            dr1.Item("Alinea") = ""

            ' Strips the leading "; ", so "; B » Bom; C » Suficiente" becomes "B » Bom; C »
            ' Suficiente"; an empty alinea string leaves the cell empty.
            If alinea.Length > 2 Then dr1.Item("Alinea") = Trim(alinea.Substring(2))

            Dim serv As New PDAService

            ' Attendance comes from the first record returned for this enrolment, class and
            ' period, and is stored on the first row only.
            Dim faltas As DTOPDAFaltasAluno = serv.DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, True).FirstOrDefault


            dr1.Item("APrevistas") = faltas.AulasPrevistas
            dr1.Item("ADadas") = faltas.AulasDadas
            dr1.Item("AAssistidas") = faltas.AulasAssistidas
            dr1.Item("FJustificadas") = faltas.FaltasJustificadas
            ' This name differs in case from the column added above; DataRow lookup by name falls
            ' back to a case-insensitive match, so it fills FInJustificadas.
            dr1.Item("FInjustificadas") = faltas.FaltasInjustificadasEDisciplinares
            dr1.Item("Total") = faltas.FaltasTotais

            dt06.AcceptChanges()

            Return dt06

        End Function
    End Class
End Namespace
