' Builds the evaluation report table for one enrolment in one class, with one branch for
' secundário and one for básico. Each branch takes the class's last evaluation moment and loads
' the student's disciplines, summary grade lines and absence counts for it. It then writes one row
' for each non-empty evaluation parameter of a discipline, or a single plain row when none
' qualify. The básico branch also reads the student's exam records for the school year and lets
' the exam service replace the period grade with a final score. Both branches finish by adding an
' Alinea column, and its first row carries the distinct non-numeric grade notes.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.Enums
Imports TalroZo.GLOBAL_

Namespace Semestres.Relatorios

    ''' <summary>
    ''' Holds no fields; each call creates its own services and result table, so calls share no
    ''' state.
    ''' </summary>
    Public Class EB056ex

        ''' <summary>
        ''' Chooses the secundário or básico builder by the flag and passes every other argument
        ''' through unchanged; both builders return the same column layout.
        ''' </summary>
        Public Function ListarEX(ByVal isSecundario As Boolean, ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal usaSumarios As Boolean, ByVal acores As Boolean, ByVal todasAsDisciplinas As Boolean, ByVal carregaParametros As Boolean) As DataTable

            Return If(isSecundario = True, ListarEX_Secundario(pkTurma, pkMatricula, usaSumarios, acores, todasAsDisciplinas, carregaParametros), ListarEX_Basico(pkTurma, pkMatricula, usaSumarios, acores, todasAsDisciplinas, carregaParametros))

        End Function

        ''' <summary>
        ''' Secundário builder with no exam lookups, so notaFinal always equals valorNota and the
        ''' qualitative and NotaPeriodo columns carry the same grade. Parameters come from the
        ''' secundário professor service.
        ''' </summary>
        Public Function ListarEX_Secundario(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal usaSumarios As Boolean, ByVal acores As Boolean, ByVal todasAsDisciplinas As Boolean, ByVal carregaParametros As Boolean) As DataTable

            Dim alineas As New List(Of String)
            Dim svcFaltas As New FaltasServiceNovoLayout
            Dim svcMatriculas As New MatriculasNovoLayoutService
            Dim svcTurmas As New TurmaServiceNovoLayout
            Dim utilitarios As New TalroZo.GLOBAL_.UtilService
            Dim DataTable As New DataTable

            ' Column order must match the positional arrays given to Rows.Add below; inserting or
            ' moving a column shifts every value that follows it.
            DataTable.Columns.Add("Disciplina", GetType(String))
            DataTable.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            DataTable.Columns.Add("Dominio", GetType(String))
            DataTable.Columns.Add("Parametro", GetType(String))
            DataTable.Columns.Add("Classificacao", GetType(String))
            DataTable.Columns.Add("SinteseDescritiva", GetType(String))
            DataTable.Columns.Add("A_Previstas", GetType(Integer))
            DataTable.Columns.Add("A_Dadas", GetType(Integer))
            DataTable.Columns.Add("A_Assistidas", GetType(Integer))
            DataTable.Columns.Add("F_Justificadas", GetType(Integer))
            DataTable.Columns.Add("F_InJustificadas", GetType(Integer))
            DataTable.Columns.Add("F_Total", GetType(Integer))

            DataTable.Columns.Add("NotaPeriodo", GetType(String))
            DataTable.Columns.Add("NotaExame", GetType(String))
            DataTable.AcceptChanges()
            ' The class's last evaluation moment drives the grade lines, the parameters (by its
            ' Id) and the absences, so all three describe the same period.
            Dim momento As OrganizacaoPeriodo = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
            Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)

            Dim disciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            Dim sinteses As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, matricula.Fk_Aluno, disciplinas, momento, True)
            ' Keys of the student's grade lines, used to fetch evaluation parameters for exactly
            ' those lines.
            Dim linhasMatricula = (From x As DTONotaAlineaSinteseAlunoDisciplina In sinteses
                                   Select x.PK_LinhaMatriculaNota).ToList()

            ' Stays Nothing unless carregaParametros is set; it is only read inside blocks guarded
            ' by the same flag.
            Dim dados As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            If carregaParametros Then
                dados = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(linhasMatricula, momento.Id)
            End If

            Dim faltas As List(Of DTOPDAFaltasAluno) = New PDAService().DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, momento, True, True, False)

            For Each d As DTODisciplina In disciplinas

                Dim disc As New DALENSINOBASICO.Disciplina(d.IdDisciplina)
                Dim pkDisc = d.IdDisciplina
                Dim pkGrupo = d.IdGrupo
                ' The absence record must match enrolment, discipline and option group together,
                ' so a discipline taken in a given group gets that group's counts.
                Dim pdaFaltasAluno As DTOPDAFaltasAluno = faltas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = pkDisc AndAlso x.PK_GrupoOpcaoDisciplinar = pkGrupo)

                If pdaFaltasAluno Is Nothing Then
                    ' A fresh DTO stands in when no record matches, so the count reads below never
                    ' dereference Nothing.
                    pdaFaltasAluno = New TalroZo.DALDTOs.DTOPDAFaltasAluno
                End If

                ' First summary line for this discipline; grade, description, synthesis and line
                ' key are all read from it.
                Dim linhaNota As DTONotaAlineaSinteseAlunoDisciplina = sinteses.Find(Function(x) x.PK_Disciplina = pkDisc)

                Dim Inserted As Boolean = False

                ' Example: Valor "14" stays "14"; Valor "--" is replaced by Descricao.
                Dim valorNota As String = If(linhaNota.Valor = "--", linhaNota.Descricao, linhaNota.Valor)

                Dim notaFinal = valorNota
                Dim notaExame = ""


                'Negativas
                If Not IsNumeric(linhaNota.Valor) AndAlso Not Trim(linhaNota.Valor) = "" Then
                    ' Each non-numeric, non-blank value becomes a note, e.g. Valor "--" adds "-- »
                    ' " followed by the description; duplicates are dropped when the notes are
                    ' joined at the end.
                    alineas.Add(linhaNota.Valor & " » " & linhaNota.Descricao)
                End If

                Dim FaltasJ As Integer = pdaFaltasAluno.FaltasJustificadas
                Dim FaltasInJEDisc As Integer = pdaFaltasAluno.FaltasInjustificadasEDisciplinares
                Dim FaltasTotais As Integer = pdaFaltasAluno.FaltasTotais

                Dim AulasPrevistas As Integer = pdaFaltasAluno.AulasPrevistas
                Dim AulasDadas As Integer = pdaFaltasAluno.AulasDadas
                Dim AulasAssistidas As Integer = pdaFaltasAluno.AulasAssistidas

                If carregaParametros Then
                    ' One row for each parameter linked to this discipline's grade line.
                    For Each dadoDisciplina In dados.FindAll(Function(x) x.PK_LinhaMatriculaNota = linhaNota.PK_LinhaMatriculaNota)

                        ' Parameters with neither a grade nor an area grade are skipped; if every
                        ' one is skipped, Inserted stays False and the plain row below is still
                        ' written.
                        If dadoDisciplina.Nota = "" AndAlso dadoDisciplina.NotaArea = "" Then
                            Continue For
                        End If

                        ' Blanks the placeholder area name, matched case-insensitively; this
                        ' changes the DTO held in dados itself.
                        If Not String.IsNullOrWhiteSpace(dadoDisciplina.Area) AndAlso String.Equals(dadoDisciplina.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                            dadoDisciplina.Area = ""
                        End If

                        DataTable.Rows.Add({disc.NomeExtenso _
                                            , FillEmpty(notaFinal, "--") _
                                            , dadoDisciplina.Area _
                                            , dadoDisciplina.Parametro _
                                            , dadoDisciplina.Nota _
                                            , linhaNota.Sintese _
                                            , AulasPrevistas _
                                            , AulasDadas _
                                            , AulasAssistidas _
                                            , FaltasJ _
                                            , FaltasInJEDisc _
                                            , FaltasTotais _
                                            , FillEmpty(valorNota, "--") _
                                            , FillEmpty(notaExame, "--")}
                        )

                        Inserted = True
                    Next
                    ' A discipline that produced parameter rows must not also get the plain row.
                    If Inserted = True Then Continue For
                End If

                ' Fallback row: domain, parameter and classification are left empty, and grades
                ' and absences are filled as in the parameter rows.
                DataTable.Rows.Add({disc.NomeExtenso _
                                        , FillEmpty(notaFinal, "--") _
                                        , "" _
                                        , "" _
                                        , "" _
                                        , linhaNota.Sintese _
                                        , AulasPrevistas _
                                        , AulasDadas _
                                        , AulasAssistidas _
                                        , FaltasJ _
                                        , FaltasInJEDisc _
                                        , FaltasTotais _
                                        , FillEmpty(valorNota, "--") _
                                        , FillEmpty(notaExame, "--")}
                        )

            Next

            DataTable.AcceptChanges()

            ' An empty table is returned without the Alinea column, so consumers must not assume
            ' that column exists.
            If DataTable.Rows.Count = 0 Then
                Return DataTable
            Else
                ' The column is added after the rows, so only row 0 receives the joined notes;
                ' every other row keeps DBNull there.
                DataTable.Columns.Add("Alinea", GetType(String))
                DataTable.AcceptChanges()
                Dim row As DataRow = DataTable.Rows(0)
                row("Alinea") = String.Join("; ", alineas.Distinct())
                DataTable.AcceptChanges()

                Return DataTable
            End If

        End Function

        ''' <summary>
        ''' Básico builder: like the secundário one, but parameters come from the enrolment service
        ''' and exam records can replace the qualitative grade and fill NotaExame.
        ''' </summary>
        Public Function ListarEX_Basico(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal usaSumarios As Boolean, ByVal acores As Boolean, ByVal todasAsDisciplinas As Boolean, ByVal carregaParametros As Boolean) As DataTable

            Dim alineas As New List(Of String)
            Dim svcFaltas As New FaltasServiceNovoLayout
            Dim svcMatriculas As New MatriculasNovoLayoutService
            Dim svcTurmas As New TurmaServiceNovoLayout
            Dim utilitarios As New TalroZo.GLOBAL_.UtilService
            Dim DataTable As New DataTable

            DataTable.Columns.Add("Disciplina", GetType(String))
            DataTable.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            DataTable.Columns.Add("Dominio", GetType(String))
            DataTable.Columns.Add("Parametro", GetType(String))
            DataTable.Columns.Add("Classificacao", GetType(String))
            DataTable.Columns.Add("SinteseDescritiva", GetType(String))
            DataTable.Columns.Add("A_Previstas", GetType(Integer))
            DataTable.Columns.Add("A_Dadas", GetType(Integer))
            DataTable.Columns.Add("A_Assistidas", GetType(Integer))
            DataTable.Columns.Add("F_Justificadas", GetType(Integer))
            DataTable.Columns.Add("F_InJustificadas", GetType(Integer))
            DataTable.Columns.Add("F_Total", GetType(Integer))

            DataTable.Columns.Add("NotaPeriodo", GetType(String))
            DataTable.Columns.Add("NotaExame", GetType(String))
            DataTable.AcceptChanges()
            Dim momento As OrganizacaoPeriodo = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
            Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)

            Dim disciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            Dim sinteses As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, matricula.Fk_Aluno, disciplinas, momento, True)
            Dim linhasMatricula = (From x As DTONotaAlineaSinteseAlunoDisciplina In sinteses
                                   Select x.PK_LinhaMatriculaNota).ToList()
            Dim dados As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            If carregaParametros Then
                dados = svcMatriculas.DaListaParametrosParaRelatorios(linhasMatricula, momento.Id)
            End If

            ' The class is loaded from the enrolment's own Fk_Turma rather than pkTurma; its
            ' school year and teaching level feed the exam lookups.
            Dim um As New DALENSINOBASICO.Turma(matricula.Fk_Turma)
            Dim idNivel As Integer = New CurriculosService().DaIDNivelEnsinoPelaTurma(um.Pk_Turma)
            ' Reads all exam records of the student for that school year, with the columns aliased
            ' so that the DataRows.Try reads below find them by these names.
            Dim rede As DataTable = DB.Select(RegistoExame.Columns.Fk_Disciplina & " Fk_Disciplina", RegistoExame.Columns.NotaExame1Fase & " NotaExame1Fase", RegistoExame.Columns.AlunoExterno & " Externo", RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase").From(RegistoExame.Schema).Where(RegistoExame.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).And(RegistoExame.Columns.AnoLectivo).IsEqualTo(um.AnoLectivo).ExecuteDataSet().Tables(0)
            Dim faltas As List(Of DTOPDAFaltasAluno) = New PDAService().DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, momento, True, True, False)
            ' One exam service is reused for every discipline in the loop.
            Dim exameServico As New ExamesService

            For Each d As DTODisciplina In disciplinas

                Dim disc As New DALENSINOBASICO.Disciplina(d.IdDisciplina)
                Dim pkDisc = d.IdDisciplina
                Dim pkGrupo = d.IdGrupo
                Dim pdaFaltasAluno As DTOPDAFaltasAluno = faltas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = pkDisc AndAlso x.PK_GrupoOpcaoDisciplinar = pkGrupo)

                If pdaFaltasAluno Is Nothing Then
                    pdaFaltasAluno = New TalroZo.DALDTOs.DTOPDAFaltasAluno
                End If

                Dim linhaNota As DTONotaAlineaSinteseAlunoDisciplina = sinteses.Find(Function(x) x.PK_Disciplina = pkDisc)

                Dim Inserted As Boolean = False

                Dim valorNota As String = If(linhaNota.Valor = "--", linhaNota.Descricao, linhaNota.Valor)

                Dim notaFinal As String = valorNota
                Dim notaExame As String = ""

                ' Exam data is consulted only when the period grade is not an empty string;
                ' otherwise notaFinal stays valorNota and NotaExame stays blank.
                If Not linhaNota.Valor = "" Then
                    ' DataTable.Select filter on the aliased discipline column; only the first
                    ' matching record is used.
                    Dim distRedes = rede.Select("Fk_Disciplina = " & d.IdDisciplina)

                    If distRedes.Length > 0 Then
                        Dim notaExame1Fase As String
                        Dim notaExame2Fase As String
                        Dim externo As Boolean

                        ' Missing or unreadable values default to "-1" and are passed to the exam
                        ' service as they are.
                        notaExame1Fase = DataRows.Try(Of String)(distRedes(0), "NotaExame1Fase", "-1")
                        notaExame2Fase = DataRows.Try(Of String)(distRedes(0), "NotaExame2Fase", "-1")
                        externo = DataRows.Try(Of Boolean)(distRedes(0), "Externo", False)
                        ' Computes the exam grade from both calls, the level, the school year, the
                        ' discipline and the external flag.
                        notaExame = CStr(exameServico.GetScoreByCallsAndDiscipline(DataRows.Try(Of String)(distRedes(0), "NotaExame1Fase", "-1"), notaExame2Fase, idNivel, um.AnoLectivo, pkDisc, externo))
                        ' The final score replaces the period grade only in the qualitative
                        ' column; NotaPeriodo still shows valorNota.
                        notaFinal = exameServico.GetFinalScoreByMatricula(notaExame1Fase, notaExame2Fase, acores, idNivel, externo, um.AnoLectivo, pkMatricula, pkDisc, pkGrupo)
                        ' Results of "-2" or "-1" are blanked, so the column then goes through
                        ' FillEmpty like a discipline with no exam.
                        If {"-2", "-1"}.Contains(notaExame) Then notaExame = ""
                        If {"-2", "-1"}.Contains(notaFinal) Then notaFinal = ""

                    End If

                End If

                'Negativas
                If Not IsNumeric(linhaNota.Valor) AndAlso Not Trim(linhaNota.Valor) = "" Then
                    ' Same note rule as the secundário builder: non-numeric, non-blank grades are
                    ' collected for the Alinea column.
                    alineas.Add(linhaNota.Valor & " » " & linhaNota.Descricao)
                End If

                Dim FaltasJ As Integer = pdaFaltasAluno.FaltasJustificadas
                Dim FaltasInJEDisc As Integer = pdaFaltasAluno.FaltasInjustificadasEDisciplinares
                Dim FaltasTotais As Integer = pdaFaltasAluno.FaltasTotais

                Dim AulasPrevistas As Integer = pdaFaltasAluno.AulasPrevistas
                Dim AulasDadas As Integer = pdaFaltasAluno.AulasDadas
                Dim AulasAssistidas As Integer = pdaFaltasAluno.AulasAssistidas

                If carregaParametros Then
                    ' Each parameter row repeats the discipline's grades and absence counts, so a
                    ' discipline with three kept parameters yields three rows that share those
                    ' values.
                    For Each dadoDisciplina In dados.FindAll(Function(x) x.PK_LinhaMatriculaNota = linhaNota.PK_LinhaMatriculaNota)

                        If dadoDisciplina.Nota = "" AndAlso dadoDisciplina.NotaArea = "" Then
                            Continue For
                        End If

                        ' Same case-insensitive blanking of the placeholder area as in the
                        ' secundário builder.
                        If Not String.IsNullOrWhiteSpace(dadoDisciplina.Area) AndAlso String.Equals(dadoDisciplina.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                            dadoDisciplina.Area = ""
                        End If

                        DataTable.Rows.Add({disc.NomeExtenso _
                                            , FillEmpty(notaFinal, "--") _
                                            , dadoDisciplina.Area _
                                            , dadoDisciplina.Parametro _
                                            , dadoDisciplina.Nota _
                                            , linhaNota.Sintese _
                                            , AulasPrevistas _
                                            , AulasDadas _
                                            , AulasAssistidas _
                                            , FaltasJ _
                                            , FaltasInJEDisc _
                                            , FaltasTotais _
                                            , FillEmpty(valorNota, "--") _
                                            , FillEmpty(notaExame, "--")}
                        )

                        Inserted = True
                    Next
                    ' Skips the plain row once at least one parameter row was written for this
                    ' discipline.
                    If Inserted = True Then Continue For
                End If

                ' Fallback row, written when parameters are disabled or none of them had a grade.
                DataTable.Rows.Add({disc.NomeExtenso _
                                        , FillEmpty(notaFinal, "--") _
                                        , "" _
                                        , "" _
                                        , "" _
                                        , linhaNota.Sintese _
                                        , AulasPrevistas _
                                        , AulasDadas _
                                        , AulasAssistidas _
                                        , FaltasJ _
                                        , FaltasInJEDisc _
                                        , FaltasTotais _
                                        , FillEmpty(valorNota, "--") _
                                        , FillEmpty(notaExame, "--")}
                        )

            Next

            ' Commits the added rows before the schema change below.
            DataTable.AcceptChanges()

            If DataTable.Rows.Count = 0 Then
                Return DataTable
            Else
                ' Adding the column after the loop keeps the Rows.Add arrays aligned with the
                ' fourteen columns declared above.
                DataTable.Columns.Add("Alinea", GetType(String))
                DataTable.AcceptChanges()
                Dim row As DataRow = DataTable.Rows(0)
                ' Distinct notes are joined with "; ", e.g. two disciplines with the same value
                ' and description give a single entry.
                row("Alinea") = String.Join("; ", alineas.Distinct())
                DataTable.AcceptChanges()

                Return DataTable
            End If

        End Function

    End Class

End Namespace
