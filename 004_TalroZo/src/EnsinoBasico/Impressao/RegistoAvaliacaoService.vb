' Builds the data table behind an evaluation record for one enrolment and period. It gives one row
' per assessment parameter that has a mark, or a single summary row for a subject without any.
' Attendance totals and a grade legend are attached only to the first row. EB060Ex loads the class
' and subjects, matches each subject to its grade line and that line's parameters, and for
' mark-type grades also gets exam and final scores. Qualitative grade codes and their descriptions
' are collected for the legend.
Imports InovarDal.DALACADEMICO
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.Impressao
    Public Class RegistoAvaliacaoService

        ''' <summary>
        ''' Only acores is forwarded, to the final-score calculation.
        ''' </summary>
        Public Function EB060Ex(pkMatricula As Integer, periodo As Integer, acores As Boolean, todasDisciplinas As Boolean) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.Columns.Add("SinteseDescritiva", GetType(String))
            dt.Columns.Add("Class_Dominio", GetType(String))
            dt.Columns.Add("NotaExame", GetType(String))
            dt.Columns.Add("NotaPeriodo", GetType(String))
            dt.AcceptChanges()
            Dim oMatriculasService As New MatriculasNovoLayoutService
            Dim oTurmaService As New TurmaServiceNovoLayout
            Dim oExameService As New ExamesService
            Dim oCurriculosService As New CurriculosService
            Dim lstAdd As New List(Of String)
            Dim oMatricula As New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula)
            Dim oTurma As New GalmelioDal.DALENSINOBASICO.Turma(oMatricula.Fk_Turma)
            Dim iFK_NivelEnsino As Integer = oCurriculosService.DaIDNivelEnsinoPelaTurma(oTurma.Pk_Turma)
            Dim lstDisciplinas As List(Of DTODisciplinaAluno) = oTurmaService.DaListaDisciplinasAlunoRegAvaliacoes(oTurma.Pk_Turma, pkMatricula, True)
            ' Subjects are keyed by (subject, option group) pairs, so one subject in two option
            ' groups is fetched and matched separately.
            Dim listaDisciplinasECursos As IEnumerable(Of Tuple(Of Integer, Integer)) = (From x In lstDisciplinas Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            'Obter todos os parametros
            Dim notas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = oMatriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, listaDisciplinasECursos, periodo, True)
            Dim oParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = oMatriculasService.DaListaParametrosParaRelatorios(notas.Select(Function(x) x.PK_LinhaMatriculaNota), periodo)
            'Fazer foreach em cada disciplina e rematar cada parameto com a sua nota/Alinea/sintese
            For Each x In lstDisciplinas
                Dim oNota As DTONotaAlineaSinteseAlunoDisciplina = notas.Find(Function(t) (t.PK_Disciplina = x.Pk_Disciplina AndAlso t.PK_GrupoOpcaoDisciplinar = x.Fk_GrupoOpcaoDisciplinar))
                ' natureza keeps the raw period grade for the NotaPeriodo column. avaliacao_qualat
                ' starts equal to it and is replaced by the final score only for non-empty
                ' mark-type grades.
                Dim natureza As String = oNota.Valor
                Dim avaliacao_qualat As String = natureza
                Dim notaExame As String = ""
                Dim adicionado As Boolean = False
                If oNota.Valor <> "" AndAlso oNota.IsNota Then
                    Dim oMatriculas As Tuple(Of String, String, Boolean) = oExameService.GetScores(oMatricula.Fk_Aluno, x.Pk_Disciplina, oTurma.AnoLectivo, 1)
                    notaExame = oExameService.GetScoreByCallsAndDiscipline(
                        oMatriculas.Item1,
                        oMatriculas.Item2,
                        iFK_NivelEnsino,
                        oTurma.AnoLectivo,
                        x.Pk_Disciplina,
                        oMatriculas.Item3
                    ).ToString
                    avaliacao_qualat = oExameService.GetFinalScoreByMatricula(oMatriculas.Item1, oMatriculas.Item2, acores, iFK_NivelEnsino, oMatriculas.Item3, oTurma.AnoLectivo, pkMatricula, x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)
                    ' Exam or final results of "-1" or "-2" are treated as no value and later
                    ' print as "--".
                    If {"-2", "-1"}.Contains(notaExame) Then notaExame = ""
                    If {"-2", "-1"}.Contains(avaliacao_qualat) Then avaliacao_qualat = ""
                    ' A grade flagged as a mark but not numeric still joins the legend.
                    If Not IsNumeric(oNota.Valor) Then
                        lstAdd.Add($"{oNota.Valor} » {oNota.Descricao}")
                    End If
                Else
                    ' Empty or non-mark grades always join the legend; for example, value "B" with
                    ' description "Bom" adds "B » Bom".
                    lstAdd.Add(oNota.Valor & " » " & oNota.Descricao)
                End If
                Dim oParametrosDisciplina = From t As DTOParametroCurriculoDisciplinaAvaliacao In oParametros Where t.PK_LinhaMatriculaNota = oNota.PK_LinhaMatriculaNota
                For Each parametro In oParametrosDisciplina
                    ' A parameter with neither its own mark nor an area mark produces no row.
                    If parametro.Nota = "" AndAlso parametro.NotaArea = "" Then
                        Continue For
                    End If
                    ' The "Sem Domínio" area, matched case-insensitively, prints blank. This
                    ' overwrites Area on the parameter object itself.
                    If Not String.IsNullOrWhiteSpace(parametro.Area) AndAlso String.Equals(parametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then parametro.Area = ""
                    dt.Rows.Add(x.NomeExtenso, TalroZoExtensions.FillEmpty(avaliacao_qualat, "--"), parametro.Area, parametro.Parametro, parametro.Nota, oNota.Sintese, parametro.NotaArea, TalroZoExtensions.FillEmpty(notaExame, "--"), TalroZoExtensions.FillEmpty(natureza, "--"))
                    adicionado = True
                Next
                ' A subject that printed at least one parameter skips the fallback row. Otherwise
                ' one row with blank domain and parameter columns keeps the subject visible.
                If adicionado = True Then
                    Continue For
                End If
                dt.Rows.Add(x.NomeExtenso, TalroZoExtensions.FillEmpty(avaliacao_qualat, "--"), "", "", "", oNota.Sintese, "", TalroZoExtensions.FillEmpty(notaExame, "--"), TalroZoExtensions.FillEmpty(natureza, "--"))
            Next
            dt.AcceptChanges()
            ' An empty table returns before the attendance columns are added, giving nine columns
            ' instead of sixteen.
            If dt.Rows.Count = 0 Then
                Return dt
            End If
            dt.Columns.Add("Alinea", GetType(String))
            dt.Columns.Add("A_Previstas", GetType(String))
            dt.Columns.Add("A_Dadas", GetType(String))
            dt.Columns.Add("A_Assistidas", GetType(String))
            dt.Columns.Add("F_Justificadas", GetType(String))
            dt.Columns.Add("F_InJustificadas", GetType(String))
            dt.Columns.Add("F_Total", GetType(String))
            dt.AcceptChanges()
            Dim row1 As DataRow = dt.Rows(0)
            ' The legend is deduplicated and joined with "; " on the first row only.
            row1.Item("Alinea") = String.Join("; ", lstAdd.Distinct().ToArray())
            ' Attendance covers the whole enrolment for the period and is stored only on the first
            ' row.
            Dim oPDAsEFaltas As DTOPDAFaltasAluno = New PDAsService().DaPDAsEFaltasAluno(oTurma.AnoLectivo, pkMatricula, 0, periodo, True, False, 0, oTurma.Pk_Turma, False)
            row1.Item("A_Previstas") = oPDAsEFaltas.AulasPrevistas
            row1.Item("A_Dadas") = oPDAsEFaltas.AulasDadas
            row1.Item("A_Assistidas") = oPDAsEFaltas.AulasAssistidas
            row1.Item("F_Justificadas") = oPDAsEFaltas.FaltasJustificadas
            row1.Item("F_InJustificadas") = oPDAsEFaltas.FaltasInjustificadasEDisciplinares
            row1.Item("F_Total") = oPDAsEFaltas.FaltasTotais
            dt.AcceptChanges()
            Return dt
        End Function

    End Class
End Namespace
