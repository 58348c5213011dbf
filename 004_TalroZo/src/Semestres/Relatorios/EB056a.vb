' Builds the report table of one enrolment's results for a period, with one row per discipline or
' one row per graded parameter when parameters are requested. Each row carries the qualitative
' grade, the descriptive synthesis and the lesson and absence counts. The disciplines, grade
' lines, parameter lists and lesson/absence figures are all fetched up front and then matched per
' discipline by discipline and group ids. Non-numeric grades are gathered during the loop and
' written once, into an extra Alinea column on the first row.
Imports System.Web
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario
Imports TalroZo.DALDTOs
Namespace Semestres.Relatorios
    Public Class EB056a
        Public Function ListarSemestres(pkTurma As Integer, pkMatricula As Integer, pkAluno As Integer, periodo As OrganizacaoPeriodo, usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean) As DataTable

            ' Collects "Valor » Descricao" entries for non-numeric grades across all disciplines;
            ' duplicates are removed only when joined at the end.
            Dim lst As New List(Of String)

            Dim svcFaltas = New FaltasServiceNovoLayout()
            Dim svcMatriculas = New MatriculasNovoLayoutService()
            Dim svcTurmas = New TurmaServiceNovoLayout()
            Dim svcUtil = New UtilService()

            '' Criação da tabela 
            Dim tblRetorno = New DataTable()

            ' Column order matters because every Rows.Add below is positional: its 13 values fill
            ' the columns from Disciplina through Class_Dominio, so Ordem_Dominio and
            ' Ordem_Parametro receive no value from these calls.
            tblRetorno.Columns.Add("Disciplina", GetType(String))
            tblRetorno.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            tblRetorno.Columns.Add("Dominio", GetType(String))
            tblRetorno.Columns.Add("Parametro", GetType(String))
            tblRetorno.Columns.Add("Classificacao", GetType(String))
            tblRetorno.Columns.Add("SinteseDescritiva", GetType(String))
            tblRetorno.Columns.Add("A_Previstas", GetType(Integer))
            tblRetorno.Columns.Add("A_Dadas", GetType(Integer))
            tblRetorno.Columns.Add("A_Assistidas", GetType(Integer))
            tblRetorno.Columns.Add("F_Justificadas", GetType(Integer))
            tblRetorno.Columns.Add("F_InJustificadas", GetType(Integer))
            tblRetorno.Columns.Add("F_Total", GetType(Integer))
            tblRetorno.Columns.Add("Class_Dominio", GetType(String))
            tblRetorno.Columns.Add("Ordem_Dominio", GetType(Integer))
            tblRetorno.Columns.Add("Ordem_Parametro", GetType(Integer))
            tblRetorno.AcceptChanges()

            ''Iniciação das variáveis
            Dim varPKmatricula As Integer = pkMatricula

            ''Criação da lista de disciplinas
            Dim disciplinas = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, varPKmatricula, True)

            ''criação das AVQ
            Dim NotaAlineaSinteseAluno = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, varPKmatricula, pkAluno, disciplinas, periodo, True)

            '' IDS NotaAlineaSinteseAluno
            Dim idNotaAlineaSinteseAluno = (From x As DTONotaAlineaSinteseAlunoDisciplina In NotaAlineaSinteseAluno Select x.PK_LinhaMatriculaNota).ToList()

            ''PARAMETROS DA DISCIPLINA DESTE ALUNO
            ''      APFC
            Dim listParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing

            ''      AP
            Dim listParametrosSecundario As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing

            ' The class year used below to choose between the two parameter lists comes from the
            ' enrolment's own turma, not from the pkTurma argument.
            Dim turmaAluno = New GalmelioDal.DALENSINOBASICO.Matricula(varPKmatricula)
            Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(turmaAluno.Fk_Turma)
            If comParametros Then
                ' Both parameter lists are loaded only when comParametros is set, keyed by the
                ' grade line ids collected above and the period id; the loop reads them only under
                ' the same flag.
                listParametros = svcMatriculas.DaListaParametrosParaRelatorios(idNotaAlineaSinteseAluno, periodo.Id)
                listParametrosSecundario = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(idNotaAlineaSinteseAluno, periodo.Id)
            End If

            Dim lstPDAsFaltasAluno = New PDAService().DaPDAsEFaltasMatricula_Comum(varPKmatricula, pkTurma, periodo, True, True, False)
            For Each disciplina In disciplinas

                ' Lesson and absence figures are matched on enrolment, discipline and option
                ' group; when no entry matches, a fresh DTO supplies whatever defaults it holds.
                Dim pdaDisciplina = (From x As DTOPDAFaltasAluno In lstPDAsFaltasAluno Where x.PK_Matricula = varPKmatricula AndAlso x.PK_Disciplina = disciplina.IdDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = disciplina.IdGrupo).FirstOrDefault
                If pdaDisciplina Is Nothing Then
                    pdaDisciplina = New DTOPDAFaltasAluno
                End If

                ' DADOS-DISCIPLINA
                Dim idDisc As Integer = disciplina.IdDisciplina
                Dim idGrupo As Integer = disciplina.IdGrupo

                Dim dbDisciplina = New GalmelioDal.DALENSINOBASICO.Disciplina(disciplina.IdDisciplina)

                Dim notaqualitativa = (From x As DTONotaAlineaSinteseAlunoDisciplina In NotaAlineaSinteseAluno Where
                                                x.PK_Disciplina = idDisc AndAlso x.PK_GrupoOpcaoDisciplinar = idGrupo).FirstOrDefault()

                ' An empty Valor falls back to Descricao, so a discipline graded only by
                ' description still shows text in Avaliacao_Qualitativa.
                Dim valor As String = If(notaqualitativa.Valor = "", notaqualitativa.Descricao, notaqualitativa.Valor)

                ' Declared inside the loop so it resets per discipline; it becomes True once at
                ' least one parameter row is written, which suppresses the plain discipline row.
                Dim lParamError As Boolean = False
                ' Only non-blank, non-numeric grades go into the legend, so a numeric Valor such
                ' as "4" adds nothing, while a text grade adds "Valor » Descricao".
                If Not IsNumeric(notaqualitativa.Valor) AndAlso Trim(notaqualitativa.Valor) <> "" Then
                    lst.Add(notaqualitativa.Valor & " » " & notaqualitativa.Descricao)
                End If

                Dim jFalta = pdaDisciplina.FaltasJustificadas
                Dim aFalta = pdaDisciplina.FaltasInjustificadasEDisciplinares
                Dim totFalta = pdaDisciplina.FaltasTotais
                Dim aPrevistas = pdaDisciplina.AulasPrevistas
                Dim aDadas = pdaDisciplina.AulasDadas
                Dim aAssistidas = pdaDisciplina.AulasAssistidas


                If comParametros Then

                    ''PARAMETROS (APFC / AP)
                    If {14, 15, 16}.Contains(turma.Fk_Ano) Then 'AP
                        For Each parametroled In listParametrosSecundario.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaqualitativa.PK_LinhaMatriculaNota)
                            ' A parameter with neither Nota nor NotaArea produces no row and
                            ' leaves lParamError unchanged, so if every parameter is empty the
                            ' plain discipline row is still added.
                            If parametroled.Nota = "" AndAlso parametroled.NotaArea = "" Then
                                'nada
                            Else
                                ' The area label "Sem Domínio", compared case-insensitively, is
                                ' blanked so the report shows no domain for it.
                                If Not String.IsNullOrWhiteSpace(parametroled.Area) AndAlso String.Equals(parametroled.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                    parametroled.Area = ""
                                End If
                                tblRetorno.Rows.Add(dbDisciplina.NomeExtenso, valor.FillEmpty("--"), parametroled.Area, parametroled.Parametro, parametroled.Nota, notaqualitativa.Sintese, aPrevistas, aDadas, aAssistidas, jFalta, aFalta, totFalta, parametroled.NotaArea)
                                lParamError = True
                            End If
                        Next
                    Else
                        For Each parametroled In listParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaqualitativa.PK_LinhaMatriculaNota)
                            If parametroled.Nota = "" AndAlso parametroled.NotaArea = "" Then
                                'nada
                            Else
                                If Not String.IsNullOrWhiteSpace(parametroled.Area) AndAlso String.Equals(parametroled.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                    parametroled.Area = ""
                                End If
                                tblRetorno.Rows.Add(dbDisciplina.NomeExtenso, valor.FillEmpty("--"), parametroled.Area, parametroled.Parametro, parametroled.Nota, notaqualitativa.Sintese, aPrevistas, aDadas, aAssistidas, jFalta, aFalta, totFalta, parametroled.NotaArea)
                                lParamError = True
                            End If
                        Next
                    End If
                    ' Skips the plain row below once parameter rows exist for this discipline, so
                    ' a discipline never appears both ways.
                    If lParamError.Equals(True) Then
                        Continue For
                    End If
                End If
                ' Plain row with empty domain, parameter, classification and Class_Dominio, used
                ' when parameters are off or none had a grade.
                tblRetorno.Rows.Add(dbDisciplina.NomeExtenso, valor.FillEmpty("--"), "", "", "", notaqualitativa.Sintese, aPrevistas, aDadas, aAssistidas, jFalta, aFalta, totFalta, "")

            Next

            tblRetorno.AcceptChanges()

            ' An empty table is returned without the Alinea column, so callers get one extra
            ' column only when at least one row exists.
            If tblRetorno.Rows.Count = 0 Then
                Return tblRetorno
            Else
                tblRetorno.Columns.Add("Alinea", GetType(String))
                tblRetorno.AcceptChanges()

                Dim row As DataRow = tblRetorno.Rows(0)

                ' The legend is stored only on the first row, joined with "; ", e.g. two distinct
                ' entries become "A » x; B » y"; an empty list gives an empty string.
                row("Alinea") = String.Join("; ", lst.Distinct)
                tblRetorno.AcceptChanges()


                Return tblRetorno
            End If
        End Function
    End Class
End Namespace
