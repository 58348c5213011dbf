' Builds the data table for the results line of a student's class sheet in one period, with one or
' more rows per subject. Listar loads the student's subjects, summary grades and lesson and
' absence counts. For each subject it works out a display grade, either from alínea lookups, from
' a fallback controller for years 14 to 16, or from Angola term fields. It then writes one row per
' graded parameter, or a single plain row when there are none. Alínea texts gathered along the way
' are deduplicated and stored in an extra Alinea column on the first row.
Imports System.Web
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace Semestres.Relatorios
    Public Class EB003

        ''' <summary>
        ''' Lista de dados para preenchimento da linha de Resultados da ficha turma no EB 2 e 3 ciclos
        ''' </summary>
        Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As IdentOrmModel.OrganizacaoPeriodo, ByVal pkTurma As Integer, ByVal usaSumarios As Boolean, ByVal comParametros As Boolean, mostraTodasDisciplinas As Boolean, angola As Boolean, trimestre3eCF As Boolean, comAlineas As Boolean) As DataTable


            ' Collects "value » description" strings from every subject; duplicates are removed
            ' only when the strings are joined at the end.
            Dim listaAlineas As New List(Of String)
            Dim table As New DataTable

            ' The columns are filled by position in the three Rows.Add calls below, so adding or
            ' reordering a column means changing every one of those calls to match.
            table.Columns.Add("APrevistas", GetType(Integer))
            table.Columns.Add("ADadas", GetType(Integer))
            table.Columns.Add("AAssistidas", GetType(Integer))
            table.Columns.Add("FJustificadas", GetType(Integer))
            table.Columns.Add("FInjustificadas", GetType(Integer))
            table.Columns.Add("Total", GetType(Integer))
            table.Columns.Add("Disc1", GetType(String))
            table.Columns.Add("SD1", GetType(String))
            table.Columns.Add("Dominio", GetType(String))
            table.Columns.Add("Parametro", GetType(String))
            table.Columns.Add("Classif_Disc", GetType(String))
            table.Columns.Add("Classificacao", GetType(String))
            table.Columns.Add("Classif_Dominio", GetType(String))

            table.AcceptChanges()

            ' This record is used here only to supply Fk_Aluno to the grade helper.
            Dim matricula = New DALENSINOBASICO.Matricula(pkMatricula)

            Dim listaDisciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            ' Each entry carries the summary grade, its description, an optional alínea id and the
            ' PK_LinhaMatriculaNota key that links it to parameter rows.
            Dim listaNotas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, matricula.Fk_Aluno, listaDisciplinas, periodo, True)
            'Matriculas_NotasParameros
            Dim pesquisaNotasParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            'Matriculas_NotasParameros_Secundario
            Dim pesquisaNotasParametrosSecundario As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            ' When comParametros is False, both parameter lists stay Nothing; they are read only
            ' inside the later comParametros block.
            If comParametros Then
                ' The keys of the summary-grade lines are what tie each parameter entry back to a
                ' subject's grade.
                Dim listaMatriculaNotaSintese = listaNotas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()
                Dim matriculasNovoLayout = New EnsinoBasico.MatriculasNovoLayoutService()
                pesquisaNotasParametros = matriculasNovoLayout.DaListaParametrosParaRelatorios(listaMatriculaNotaSintese, periodo.Id)
                Dim professorService = New EnsinoSecundario.ProfessorService()
                pesquisaNotasParametrosSecundario = professorService.DaListaParametrosParaRelatoriosSecundario(listaMatriculaNotaSintese, periodo.Id)
            End If


            Dim matriculaEB As New DALENSINOBASICO.Matricula(pkMatricula)
            ' The class record supplies AnoLectivo for the Angola lookup and the controller, and
            ' Fk_Ano for the years 14 to 16 branches.
            Dim turma As New DALENSINOBASICO.Turma(matriculaEB.Fk_Turma)

            ' When angola is False, this default object is left unused, because it is read only
            ' inside the Angola block.
            Dim aluno As New Angola.AlunoAvaliar
            If angola Then
                aluno = (New Angola.AvaliacaoPorAluno).GetAluno(matriculaEB.Fk_Aluno, turma.AnoLectivo)
            End If

            'DESLOCACOES
            Dim listaFaltasAluno = (New PDAService).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, False)

            ' Created once for the whole loop and queried only when a subject in years 14 to 16
            ' has no grade.
            Dim FaltasENotasController As New TalroZo.FaltasENotasMTController(pkMatricula, turma.AnoLectivo, pkTurma)
            For Each disciplinaMatricula As DTODisciplina In listaDisciplinas
                Dim disciplinaGrupo As Integer = disciplinaMatricula.IdDisciplina
                Dim disciplinaOpcionalGrupo As Integer = disciplinaMatricula.IdGrupo
                Dim IdTipoServico As Integer = disciplinaMatricula.IdTipo

                Dim disciplina As New DALENSINOBASICO.Disciplina(disciplinaGrupo)
                ' Matched on enrolment, subject and optional group. A missing record becomes an
                ' empty object, so the counters below take its default values.
                Dim pdaAluno As DTOPDAFaltasAluno = listaFaltasAluno.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = disciplinaGrupo AndAlso x.PK_GrupoOpcaoDisciplinar = disciplinaOpcionalGrupo)

                If (pdaAluno Is Nothing) Then
                    pdaAluno = New DTOPDAFaltasAluno()
                End If

                ' Uses the same subject and optional-group pair as the absence lookup.
                Dim notasDisciplina As DTONotaAlineaSinteseAlunoDisciplina = listaNotas.Find(Function(x) x.PK_Disciplina = disciplinaGrupo AndAlso x.PK_GrupoOpcaoDisciplinar = disciplinaOpcionalGrupo)
                ' "--" marks a grade without a value, so the description is shown instead; a Valor
                ' of "4" is shown as "4".
                Dim notaFormatada As String = If(notasDisciplina.Valor = "--", notasDisciplina.Descricao, notasDisciplina.Valor)

                'Verifica se é usar alínea...
                If (comAlineas) Then
                    ' A Valor that is neither numeric nor blank is itself an alínea code, so it is
                    ' listed with its description.
                    If (Not IsNumeric(notasDisciplina.Valor) AndAlso Not Trim(notasDisciplina.Valor) = "") Then
                        listaAlineas.Add(notasDisciplina.Valor & " » " & notasDisciplina.Descricao)
                    ElseIf (notasDisciplina.FK_Alinea <> 0) Then
                        Dim proguntas = TalroZo.EnsinoBasico.UtilService.HashAvaliacaoAlineas((New Integer() {notasDisciplina.FK_Alinea}).ToList())
                        'Populo o nome da Alinea
                        If (proguntas.Any) Then
                            notaFormatada = notaFormatada & " " & proguntas.First().Value.Valor
                            listaAlineas.Add(proguntas.First().Value.Valor & " » " & proguntas.First().Value.Descricao)
                        End If
                    End If
                Else
                    'validar se exibe cid10.
                    If (String.IsNullOrEmpty(notaFormatada) OrElse notaFormatada = "--") AndAlso turma.Fk_Ano.IsIn(14, 15, 16) Then

                        Dim disciplinaFaltas = FaltasENotasController.GetDadosDisciplina(disciplinaGrupo, disciplinaOpcionalGrupo, IdTipoServico)
                        'Se tem-mos discplinas deve pegar as notas
                        If disciplinaFaltas.Notas.HasNota(periodo.PeriodoClassico) Then
                            notaFormatada = disciplinaFaltas.Notas.GetNota(periodo.PeriodoClassico)
                        End If

                    End If

                    ' Applies the same listing rule in non-alínea mode, but the grade text itself
                    ' is left unchanged.
                    If (Not IsNumeric(notasDisciplina.Valor) AndAlso Not Trim(notasDisciplina.Valor) = "") Then
                        listaAlineas.Add(notasDisciplina.Valor & " » " & notasDisciplina.Descricao)
                    End If
                End If


                Dim temParammetros As Boolean = False

                ' This check runs in both modes. The same string may already have been added
                ' above, and Distinct at the end collapses such duplicates.
                If Not notasDisciplina.IsNota AndAlso notasDisciplina.FK_Alinea > 0 Then
                    listaAlineas.Add(notasDisciplina.Valor & " » " & notasDisciplina.Descricao)
                End If

                ' These values are read once so that every row written for this subject repeats
                ' the same counts.
                Dim FaltasInjustificadas = pdaAluno.FaltasInjustificadasEDisciplinares
                Dim FaltasJustificadas = pdaAluno.FaltasJustificadas
                Dim FaltasTotais = pdaAluno.FaltasTotais

                Dim aulasPrevistas = pdaAluno.AulasPrevistas
                Dim aulasDadas = pdaAluno.AulasDadas
                Dim aulasAssistidas = pdaAluno.AulasAssistidas

                'Angola
                If angola Then

                    ' Filters the Angola subjects by subject and group. And evaluates both sides,
                    ' which is harmless for these integer comparisons.
                    Dim disciplinaAngola = aluno.Disciplinas.Where(Function(x) x.DisciplinaId = disciplinaGrupo And x.GrupoId = disciplinaOpcionalGrupo)

                    If Not disciplinaAngola Is Nothing AndAlso disciplinaAngola.Count > 0 Then

                        ' Runs after the grade logic above and replaces notaFormatada outright,
                        ' dropping any appended alínea code. Period 1 uses CT1, period 2 uses CT2,
                        ' and period 3 uses CT3 or, with trimestre3eCF, CF3.
                        If periodo.PeriodoClassico = 1 Then
                            notaFormatada = disciplinaAngola.First.CT1
                        End If
                        If periodo.PeriodoClassico = 2 Then
                            notaFormatada = disciplinaAngola.First.CT2
                        End If
                        If periodo.PeriodoClassico = 3 And Not trimestre3eCF Then
                            notaFormatada = disciplinaAngola.First.CT3
                        End If
                        If periodo.PeriodoClassico = 3 And trimestre3eCF Then
                            notaFormatada = disciplinaAngola.First.CF3
                        End If
                        ' This check must stay after the CF3 one: in period 3 with trimestre3eCF,
                        ' a non-numeric CT3 overrides CF3.
                        If periodo.PeriodoClassico = 3 And trimestre3eCF And Not IsNumeric(disciplinaAngola.First.CT3) Then
                            notaFormatada = disciplinaAngola.First.CT3
                        End If

                    End If

                End If

                ' Years 14 to 16 take parameters from the secondary list and all other years from
                ' the basic list, both matched on the subject's grade-line key.
                If comParametros Then
                    'No caso como tem o 3o periodo temos de validar com o parametro de uso do cid10
                    If ({14, 15, 16}).Contains(turma.Fk_Ano) Then
                        For Each itemParametro In pesquisaNotasParametrosSecundario.FindAll(Function(x) x.PK_LinhaMatriculaNota = notasDisciplina.PK_LinhaMatriculaNota)
                            'In case of baseR
                            If itemParametro.Nota = "" AndAlso itemParametro.NotaArea = "" Then Continue For

                            ' The placeholder area "Sem Domínio" is blanked on the shared entry,
                            ' so the Dominio column prints empty.
                            If Not String.IsNullOrWhiteSpace(itemParametro.Area) AndAlso String.Equals(itemParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                itemParametro.Area = ""
                            End If

                            ' One row per parameter, with the subject's counts, name, summary text
                            ' and display grade repeated on each.
                            table.Rows.Add(aulasPrevistas, aulasDadas, aulasAssistidas, FaltasJustificadas, FaltasInjustificadas, FaltasTotais, disciplina.NomeExtenso, notasDisciplina.Sintese, itemParametro.Area, itemParametro.Parametro, notaFormatada, itemParametro.Nota, itemParametro.NotaArea)
                            temParammetros = True
                        Next
                    Else
                        For Each itemParametro In pesquisaNotasParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = notasDisciplina.PK_LinhaMatriculaNota)
                            'In case of baseR
                            If itemParametro.Nota = "" AndAlso itemParametro.NotaArea = "" Then Continue For

                            If Not String.IsNullOrWhiteSpace(itemParametro.Area) AndAlso String.Equals(itemParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                itemParametro.Area = ""
                            End If

                            table.Rows.Add(aulasPrevistas, aulasDadas, aulasAssistidas, FaltasJustificadas, FaltasInjustificadas, FaltasTotais, disciplina.NomeExtenso, notasDisciplina.Sintese, itemParametro.Area, itemParametro.Parametro, notaFormatada, itemParametro.Nota, itemParametro.NotaArea)
                            temParammetros = True
                        Next
                    End If

                    ' If any parameter row was written, the plain row is skipped. If every
                    ' parameter was filtered out, the subject still gets the plain row below.
                    If temParammetros Then
                        Continue For
                    End If

                End If

                ' Plain subject row with the domain, parameter and parameter-grade columns left
                ' blank.
                table.Rows.Add(aulasPrevistas, aulasDadas, aulasAssistidas, FaltasJustificadas, FaltasInjustificadas, FaltasTotais, disciplina.NomeExtenso, notasDisciplina.Sintese, "", "", notaFormatada, "", "")

            Next

            table.AcceptChanges()

            'Verifico se tenho dados no resultado se não retorno a tabela vazia
            If (table.Rows.Count = 0) Then
                Return table
            End If

            ' The column is added after the rows exist, so every row starts with a null value
            ' here.
            table.Columns.Add("Alinea", GetType(String))
            table.AcceptChanges()

            'Pego no Objecto...
            Dim row = table.Rows(0)
            ' Only the first row carries the joined alínea text. For example, two subjects sharing
            ' "a) » desc" produce that text once.
            row!Alinea = String.Join("; ", listaAlineas.Distinct())

            table.AcceptChanges()

            Return table
        End Function


    End Class
End Namespace
