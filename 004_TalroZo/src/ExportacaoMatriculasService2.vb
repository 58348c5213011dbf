' Builds an Excel workbook of one school year's enrolments, one row per student per class, from
' the rows the embedded export query returns. ExportToExcel chooses between a single sheet and one
' sheet per teaching level. Both paths load the typed rows, fetch exam and final grades only when
' some third-period description is filled in, read per-class evaluation settings, and hand each
' row set to AddSheet. AddSheet writes two header rows from PreencheCabecalhos and then the data
' rows, whose column order must match those headers exactly. CreateExcel turns the sheet list into
' a stream, and the per-level path also records the students it read for DaPksAlunosConsultados.
Imports System.IO
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Types
Imports MilaLia.Core.Extensions.Objects
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports SubSonic

Public Class ExportacaoMatriculasService2

    ''' <summary>
    ''' Carries one sheet's name and its rows until CreateExcel writes them; each array in Cells is
    ''' one spreadsheet row.
    ''' </summary>
    Private Class PretyExcelSheetHelper
        Property Name As String
        Property Cells As New List(Of PrettyXLSX.Cell())
        Property FontSize As Integer
    End Class
    ''' <summary>
    ''' Writes the sheets into one workbook and returns its stream, or Nothing when the list is null
    ''' or empty, which happens on the per-level path when the year has no rows. The stream is read
    ''' before the Using block disposes the workbook, and 11 is passed as the third AddSheet
    ''' argument for every sheet.
    ''' </summary>
    Private Function CreateExcel(sheets As List(Of PretyExcelSheetHelper)) As Stream

        If sheets Is Nothing OrElse Not sheets.Any Then Return Nothing

        Using xlsx As New PrettyXLSX
            For Each sh In sheets
                xlsx.AddSheet(sh.Cells, sh.Name, 11)
            Next

            Return xlsx.AsStream
        End Using

    End Function
    ''' <summary>
    ''' True gives one sheet per teaching level; False gives a single sheet holding every level.
    ''' </summary>
    Public Function ExportToExcel(anoLetivo As Integer, separaPorNivelEnsino As Boolean, semFormatacao As Boolean) As Stream
        If separaPorNivelEnsino Then Return ExportToExcel_FolhaPorNivel(anoLetivo, semFormatacao)
        Return ExportToExcel_UmaFolha(anoLetivo, semFormatacao)
    End Function
    ''' <summary>
    ''' All rows go to one sheet named "Folha1", so a year with no rows still yields a workbook with
    ''' only the two header rows. This path does not call GuardaAlunosConsultados, so
    ''' DaPksAlunosConsultados reflects only an earlier per-level export on the same instance.
    ''' </summary>
    Public Function ExportToExcel_UmaFolha(anoLetivo As Integer, semFormatacao As Boolean) As Stream

        Dim mainDados = GetMainDados(anoLetivo)


        Dim notasExames As Dictionary(Of Integer, ClassificacaoExameEFinal) = New Dictionary(Of Integer, ClassificacaoExameEFinal)

        ' Exam and final grades are queried only when at least one row has a third-period
        ' description. Otherwise the dictionary stays empty and non-secondary rows get blank Exame
        ' and Class. Final cells.
        If mainDados.Any(Function(x) Not String.IsNullOrEmpty(x.Nota3PDescricao)) Then
            notasExames = GetNotasExame(mainDados.Distinct(Function(z) z.PK_Matricula).ToList())
        End If


        ' configs avaliacoes por turma
        Dim configs = ExportacaoMatriculasService.GetConfigsAvaliacao(anoLetivo, mainDados.Select(Function(x) x.PK_Turma).Distinct())
        Dim s1 = AddSheet(anoLetivo, "Folha1", mainDados, notasExames, configs, semFormatacao)

        Return CreateExcel(New List(Of PretyExcelSheetHelper) From {s1})
    End Function
    Public Function ExportToExcel_FolhaPorNivel(anoLetivo As Integer, semFormatacao As Boolean) As Stream
        Dim sheets As New List(Of PretyExcelSheetHelper)


        Dim mainDados = GetMainDados(anoLetivo)


        Dim notasExames As Dictionary(Of Integer, ClassificacaoExameEFinal) = New Dictionary(Of Integer, ClassificacaoExameEFinal)

        If mainDados.Any(Function(x) Not String.IsNullOrEmpty(x.Nota3PDescricao)) Then
            notasExames = GetNotasExame(mainDados.Distinct(Function(z) z.PK_Matricula).ToList())
        End If


        ' configs avaliacoes por turma
        Dim configs = ExportacaoMatriculasService.GetConfigsAvaliacao(anoLetivo, mainDados.Select(Function(x) x.PK_Turma).Distinct())

        ' Distinct pairs of level id and name, ordered by id, so sheets appear in level order and
        ' each is named after its level. A year with no rows yields no sheets, and CreateExcel
        ' then returns Nothing.
        Dim nivelEnsinos = From a In mainDados
                           Select a.FK_NivelEnsino, a.NomeNivelEnsino
                           Order By FK_NivelEnsino
                           Distinct
        For Each ne In nivelEnsinos
            Dim name = ne.NomeNivelEnsino
            ' Each sheet gets only its level's rows, while the exam dictionary and class settings
            ' computed for the whole year are shared by all sheets.
            Dim alunos = mainDados.Where(Function(x) x.FK_NivelEnsino = ne.FK_NivelEnsino).ToList


            Dim s = AddSheet(anoLetivo, name, alunos, notasExames, configs, semFormatacao)
            sheets.Add(s)
        Next

        ' The student list is rebuilt from the full year's rows, not per sheet, after all sheets
        ' are laid out.
        GuardaAlunosConsultados(mainDados)
        Return CreateExcel(sheets)
    End Function
    ''' <summary>
    ''' Lays out one sheet: two header rows, then one data row per student per class. Each data row
    ''' has 30 fixed cells, followed, for every disciplina found in the given rows, by one cell per
    ''' evaluation column plus Exame and Class. Final. This lines its cells up one-to-one with the
    ''' second header row.
    ''' </summary>
    Private Function AddSheet(anoLetivo As Integer, sheetName As String, alunos As List(Of DadosAluno), exames As Dictionary(Of Integer, ClassificacaoExameEFinal), configsTurmas As Dictionary(Of Integer, DataStructRegular.ConfigTurmaAvaliacaoSemestres), semFormatacao As Boolean) As PretyExcelSheetHelper

        ' alunos
        Dim alunosDictGroup = alunos.GroupBy(Function(x) x.PK_IdentAluno).ToDictionary(Function(z) z.Key, Function(g) g.ToList())

        ' disciplinas
        Dim disciplinas = (From a In alunos
                           Select a.PK_Disciplina, a.FK_GrupoOpcaoDisciplinar, a.GrupoOpcao, a.Fk_TipoDisciplina, a.FK_NivelEnsino, a.NomeNivelEnsino, a.NomeDisciplina, a.TipoDisciplina, a.OrdemMatriz).Distinct.OrderBy(Function(a) a.FK_NivelEnsino).ThenBy(Function(a) a.OrdemMatriz).ToList()

        ' colunas avaliacao
        Dim colunas = ExportacaoMatriculasService.GetColunasAvaliacao(configsTurmas, alunos.Select(Function(x) x.PK_Turma).Distinct)


        Dim cells As New List(Of PrettyXLSX.Cell())

        ' The header builder recomputes the disciplina list with the same projection, Distinct and
        ' ordering used above. The two must stay identical, or grade cells will sit under the
        ' wrong disciplina header.
        cells.AddRange(PreencheCabecalhos(alunos, colunas))

        Dim cellSeletaArroz As String = "X"

        Dim uSvc As New UtilService

        ' Rows are grouped by student id and then split by class, so a student enrolled in two
        ' classes gets two lines.
        For Each kv In alunosDictGroup
            Dim turmas = kv.Value.Select(Function(x) x.PK_Turma).Distinct
            For Each idTurma In turmas
                Dim cellsLinha As New List(Of String)
                Dim alunosTurma = kv.Value.Where(Function(x) x.PK_Turma = idTurma).ToList
                ' The group always has at least one row, because the class ids come from these
                ' same rows. Name, guardian, plan and enrolment-state fields are taken from this
                ' first row alone, whatever the other rows hold.
                Dim alunosAgr = alunosTurma.First

                ' dados gerais
                cellsLinha.Add(alunosAgr.NumeroProcesso.As(Of String)())
                cellsLinha.Add(alunosAgr.NumeroOrdemTurma.As(Of String)())
                cellsLinha.Add(alunosAgr.NOME.As(Of String)())
                cellsLinha.Add(alunosAgr.AnoNascimento.As(Of String)())
                ' Age and full birth date stay blank when the birth date is null. Age is measured
                ' at 31 December of the school year passed in, matching the header "Idade (a 31 de
                ' Dezembro)".
                Dim IdadeTexto As String = "", DataNascimentoTexto As String = ""
                If alunosAgr.NASCIMENTO.HasValue Then
                    IdadeTexto = uSvc.CalculaIdade(alunosAgr.NASCIMENTO.Value, New Date(anoLetivo, 12, 31)).ToString
                    DataNascimentoTexto = If(alunosAgr.NASCIMENTO.HasValue, alunosAgr.NASCIMENTO.Value.To_ddmmyyyy_ZeroPadded(), "")
                End If
                cellsLinha.Add(DataNascimentoTexto)
                cellsLinha.Add(IdadeTexto)
                cellsLinha.Add(alunosAgr.SEXO)
                cellsLinha.Add(alunosAgr.EscalaoAse)
                'AnoMatricula
                cellsLinha.Add(alunosAgr.AnoMatricula)

                'TurmaDescricao
                cellsLinha.Add(alunosAgr.NomeTurma)

                ' The PLMN column is marked X when any of this student's rows in the class has
                ' disciplina 379.
                Dim temICM As Boolean = alunosTurma.Any(Function(x) x.PK_Disciplina = 379)
                cellsLinha.Add(BoolToTexto(temICM))
                cellsLinha.Add(alunosAgr.Nacionalidade)
                cellsLinha.Add(alunosAgr.OutroDocIdent)

                cellsLinha.Add(alunosAgr.N_BENEF)
                cellsLinha.Add(alunosAgr.EE_Nome)
                cellsLinha.Add(alunosAgr.EE_Tlmvl)
                cellsLinha.Add(alunosAgr.EE_Email)
                cellsLinha.Add(alunosAgr.EE_Residencia)
                cellsLinha.Add(BoolToTexto(alunosAgr.RepresentanteDosPais))
                cellsLinha.Add(alunosAgr.MAE_FormacaoAcademica)
                cellsLinha.Add(alunosAgr.MAE_SitEmprego)

                cellsLinha.Add(alunosAgr.PAI_FormacaoAcademica)
                cellsLinha.Add(alunosAgr.PAI_SitEmprego)


                'Plano de acompanhamento pedagogico
                cellsLinha.Add(Me.GetPlanoDespacho(alunosAgr.TipoPlano))

                'NEE / CEI / PIEF
                cellsLinha.Add(BoolToTexto(alunosAgr.NEE))
                cellsLinha.Add(BoolToTexto(alunosAgr.CEI))
                cellsLinha.Add(BoolToTexto(alunosAgr.Pief))

                'EstadoMatricula
                cellsLinha.Add(alunosAgr.SituacaoMatricula)

                Dim dataSituacao As String = ""
                ' The situation date is written only when the situation is not one of
                ' UtilService's enrolled situations and a date exists, so enrolled students get a
                ' blank Data cell.
                If Not (uSvc.GetSituacoesMatriculado.Contains(alunosAgr.Fk_SituacaoDaMatricula)) AndAlso alunosAgr.DataSituacaoDaMatricula.HasValue Then
                    dataSituacao = alunosAgr.DataSituacaoDaMatricula.Value.To_ddmmyyyy_ZeroPadded()
                End If
                cellsLinha.Add(dataSituacao)
                ' Level 5 reads the secondary registration value and other levels the basic one.
                ' It fills the column under the blank " " header in the Situação Final group.
                Dim averb As String = If(alunosAgr.FK_NivelEnsino = 5, alunosAgr.AverbSecundario, alunosAgr.AverbBasico)
                'Nr Registos Avaliação Ensino
                cellsLinha.Add(averb)

                ' notas
                For Each d In disciplinas
                    ' A disciplina matches only when id, option group, disciplina type and level
                    ' all agree; if two rows match, Find takes the first.
                    Dim linha = alunosTurma.Find(Function(x) x.PK_Disciplina = d.PK_Disciplina AndAlso
                                                             x.FK_GrupoOpcaoDisciplinar = d.FK_GrupoOpcaoDisciplinar AndAlso
                                                             x.Fk_TipoDisciplina = d.Fk_TipoDisciplina AndAlso
                                                             x.FK_NivelEnsino = d.FK_NivelEnsino
                                                      )
                    If linha Is Nothing Then
                        ' A disciplina the student lacks still takes colunas.Count + 2 blank
                        ' cells, so later blocks stay aligned; with three evaluation columns that
                        ' is five blanks.
                        cellsLinha.AddRange(Enumerable.Repeat("", colunas.Count + 2))
                        Continue For
                    End If


                    ' Each period shows its description when one exists, otherwise the stored
                    ' grade text.
                    Dim notas As String(),
                        nota_1p = If(String.IsNullOrEmpty(linha.Nota1PDescricao), linha.Nota1P, linha.Nota1PDescricao),
                        nota_2p = If(String.IsNullOrEmpty(linha.Nota2PDescricao), linha.Nota2P, linha.Nota2PDescricao),
                        nota_3p = If(String.IsNullOrEmpty(linha.Nota3PDescricao), linha.Nota3P, linha.Nota3PDescricao)

                    notas = {nota_1p, nota_2p, nota_3p}
                    ' Column keys serve as 1-based period numbers into notas, so they must be 1, 2
                    ' or 3; keys {1, 3} emit the first- and third-period grades and skip the
                    ' second.
                    cellsLinha.AddRange(colunas.Select(Function(c) notas(c.Key - 1)))

                    ' notas exames + finais --> SEPARADAMENTE

                    Dim notaExameText As String = ""
                    Dim classFinalText As String = ""
                    ' Level 5 takes exam and final grades straight from the row; other levels use
                    ' the dictionary from GetNotasExame, keyed by enrolment line.
                    If linha.FK_NivelEnsino = 5 Then

                        ' A missing exam grade becomes -9 so Max passes over it. With 12 and no
                        ' second grade the cell shows "12"; with neither grade the max is -9 and
                        ' the cell stays blank.
                        Dim EXT = If(linha.Nota_CE_1_1.HasValue, linha.Nota_CE_1_1.Value, -9)
                        Dim CEX = If(linha.Nota_CE_2.HasValue, linha.Nota_CE_2.Value, -9)
                        Dim max = {EXT, CEX}.Max
                        If Not max < 0 Then
                            notaExameText = max.ToString
                        End If

                        ' The two final-grade texts are ordered by integer value (with -1 passed
                        ' as the fallback) and then by text, and the last one, the highest, is
                        ' kept; "14" and "16" yield "16".
                        classFinalText = {linha.Nota_CFD, linha.NotaCF}.OrderBy(Function(n) uSvc.CInteger(n, -1)).ThenBy(Function(n) n).Last

                    Else

                        ' When the lookup yields Nothing, both cells stay blank.
                        Dim st = exames.Try(linha.PK_LinhaMatricula)
                        If st IsNot Nothing Then
                            notaExameText = st.NotaExame
                            classFinalText = st.NotaFinal
                        End If
                    End If

                    cellsLinha.Add(notaExameText)
                    cellsLinha.Add(classFinalText)
                Next

                ' Every data value becomes a single-column, centered cell.
                cells.Add(cellsLinha.Select(Function(l) New PrettyXLSX.Cell(l, 1, , HorizontalAlignment.Center)).ToArray)
            Next
        Next

        Dim sh As New PretyExcelSheetHelper With {.Name = sheetName, .Cells = cells}
        Return sh
    End Function


    ''' <summary>
    ''' Returns two header rows. The first holds group titles whose widths 23, 4, 2 and 1 equal the
    ''' number of second-row labels under each, then one title per disciplina that is colunas.Count
    ''' + 2 wide. The second row holds one label per data column.
    ''' </summary>
    Private Function PreencheCabecalhos(alunos As IEnumerable(Of DadosAluno), colunas As List(Of KeyValuePair(Of Integer, String))) As List(Of PrettyXLSX.Cell())
        Dim cabecalhos As New List(Of PrettyXLSX.Cell)

        cabecalhos.Add(New PrettyXLSX.Cell("Dados Gerais", 23, , HorizontalAlignment.Center))
        cabecalhos.Add(New PrettyXLSX.Cell("Planos Pedagógicos", 4, , HorizontalAlignment.Center))
        cabecalhos.Add(New PrettyXLSX.Cell("Matrícula", 2, , HorizontalAlignment.Center))
        cabecalhos.Add(New PrettyXLSX.Cell("Situação Final", 1, , HorizontalAlignment.Center))


        Dim disciplinas = (From a In alunos
                           Select a.PK_Disciplina, a.FK_GrupoOpcaoDisciplinar, a.GrupoOpcao, a.Fk_TipoDisciplina, a.FK_NivelEnsino, a.NomeNivelEnsino, a.NomeDisciplina, a.TipoDisciplina, a.OrdemMatriz).Distinct.OrderBy(Function(a) a.FK_NivelEnsino).ThenBy(Function(a) a.OrdemMatriz).ToList()


        For Each d In disciplinas

            Dim s As String = ""
            Dim grupo = If(String.IsNullOrEmpty(d.GrupoOpcao), "", "(" & d.GrupoOpcao & ") ")
            Dim tpDisp = If(String.IsNullOrEmpty(d.TipoDisciplina), "", "- " & d.TipoDisciplina & " ")
            ' With name "Inglês", group "A" and type "Opção" the title reads "Inglês (A) - Opção -
            ' " followed by the level name; empty parts drop out with their brackets and dashes.
            s = String.Format("{0} {1}{2}- {3}", d.NomeDisciplina, grupo, tpDisp, d.NomeNivelEnsino)


            cabecalhos.Add(New PrettyXLSX.Cell(s, colunas.Count + 2, , HorizontalAlignment.Center))
        Next


        Dim cabecalhosLinha2 As New List(Of String)
        Dim cabecalhosCel2 As New List(Of PrettyXLSX.Cell)

        cabecalhosLinha2.Add("N.º processo")
        cabecalhosLinha2.Add("N.º turma")
        cabecalhosLinha2.Add("Nome")
        cabecalhosLinha2.Add("Ano de nascimento")
        cabecalhosLinha2.Add("Data de nascimento")
        cabecalhosLinha2.Add("Idade (a 31 de Dezembro)")
        cabecalhosLinha2.Add("Sexo")
        cabecalhosLinha2.Add("Escalão ASE")
        cabecalhosLinha2.Add("Ano (matricula)")
        cabecalhosLinha2.Add("Turma")
        cabecalhosLinha2.Add("PLMN")
        cabecalhosLinha2.Add("País")
        cabecalhosLinha2.Add("BI/CC")
        cabecalhosLinha2.Add("Nº Utente")
        cabecalhosLinha2.Add("EE. Nome")
        cabecalhosLinha2.Add("EE. Telemóvel")
        cabecalhosLinha2.Add("EE. Email")
        cabecalhosLinha2.Add("EE. Morada")
        cabecalhosLinha2.Add("EE. Representante dos Pais")
        cabecalhosLinha2.Add("Mãe Formação Academica")
        cabecalhosLinha2.Add("Mãe Situação de Emprego")
        cabecalhosLinha2.Add("Pai Formação Academica")
        cabecalhosLinha2.Add("Pai Situação de Emprego")
        cabecalhosLinha2.Add("Plano de acompanhamento pedagógico")
        cabecalhosLinha2.Add("NEE")
        cabecalhosLinha2.Add("CEI")
        cabecalhosLinha2.Add("PIEF")
        cabecalhosLinha2.Add("Estado")
        cabecalhosLinha2.Add("Data")
        ' This blank label heads the registration value written last among the fixed data cells.
        cabecalhosLinha2.Add(" ")


        ' for cada disciplina uma coluna P1/P2/P3/Exame/Final

        ' disciplinas
        For Each d In disciplinas

            ' Per disciplina: one label per evaluation column in colunas order, then Exame and
            ' Class. Final, the same order in which AddSheet writes the grades.
            cabecalhosLinha2.AddRange(colunas.Select(Function(c) c.Value))

            cabecalhosLinha2.Add("Exame")
            cabecalhosLinha2.Add("Class. Final")

        Next


        For Each cb2 In cabecalhosLinha2
            cabecalhosCel2.Add(New PrettyXLSX.Cell(cb2, 1, , HorizontalAlignment.Center))
        Next

        Dim rows As New List(Of PrettyXLSX.Cell())
        rows.Add(cabecalhos.ToArray)
        rows.Add(cabecalhosCel2.ToArray)
        Return rows
    End Function


    ''' <summary>
    ''' Maps plan type 1, 2 or 3 to its label; any other value gives an empty cell.
    ''' </summary>
    Private Function GetPlanoDespacho(id As Integer) As String
        Select Case id
            Case 1
                Return "Plano Recuperação"
            Case 2
                Return "Plano Desenvolvimento"
            Case 3
                Return "Plano Acompanhamento"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' True becomes "X" and false an empty string, the convention of every yes/no column.
    ''' </summary>
    Private Function BoolToTexto(b As Boolean) As String
        Return If(b, "X", "")
    End Function
    ''' <summary>
    ''' Loads the year's rows into typed objects; the DataTable is disposed once converted.
    ''' </summary>
    Private Function GetMainDados(anoLetivo As Integer) As List(Of DadosAluno)
        Using MainTable = GetMainTable(anoLetivo)
            Return MainTable.ToTypedList(Of DadosAluno)()
        End Using
    End Function
    Private Function GetMainTable(anoLetivo As Integer) As DataTable
        ' The embedded query text receives the Profissional and Avaliacoes database names as
        ' format arguments, while the year is bound as parameter p1 rather than placed in the
        ' text.
        Dim sql = EmbeddedResourceLoader.LoadEmbeddedText("ExportacaoAlunos_Notas.sql").FormatWith(MilaLia.Core.SQL.GetBdName(BdItem.Profissional), MilaLia.Core.SQL.GetBdName(BdItem.Avaliacoes))

        Dim resTable = MilaLia.Core.SQL.Q(BdItem.Geral, sql, MilaLia.Core.SQL.Parameter(Of Integer)("p1", anoLetivo))

        sql = Nothing

        Return resTable
    End Function

    ''' <summary>
    ''' Builds exam and final grade texts per enrolment line for the given enrolments. It lists each
    ''' line with its student, disciplina, year and level through joins from enrolment to course,
    ''' loads the year's exam records once, and matches each line to a record by student and
    ''' disciplina.
    ''' </summary>
    Private Function GetNotasExame(lIdMatricula As List(Of Integer)) As Dictionary(Of Integer, ClassificacaoExameEFinal)
        Dim res As New Dictionary(Of Integer, ClassificacaoExameEFinal)
        Dim uSvc As New UtilService

        Dim Qdisciplinas As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                     DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.Turma.Columns.AnoLectivo, DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino)
        Qdisciplinas = Qdisciplinas.From(DALENSINOBASICO.Matricula.Schema)
        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn)

        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn)
        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn)
        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn)
        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn)
        Qdisciplinas = Qdisciplinas.InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn)

        Dim sqlQss = Qdisciplinas.BuildSqlStatement

        ' An empty id list becomes In (-1), so the statement stays valid and matches no enrolment;
        ' otherwise the ids are joined as a comma-separated list.
        If lIdMatricula.Count > 0 Then
            sqlQss &= " Where " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " In (" & lIdMatricula.ToCsv & ")"
        Else
            sqlQss &= " Where " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " In (-1)"
        End If
        sqlQss &= "ORDER BY " + DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName + ", " + DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName + " "

        Dim dDisp = MilaLia.Core.SQL.Q(BdItem.Geral, sqlQss, MilaLia.Core.SQL.EmptyParam)


        If dDisp.Rows.Count > 0 Then
            ' The year comes from the first row only, so every line is matched against exam
            ' records of that single year.
            Dim ano = dDisp.Rows(0).Try(DALENSINOBASICO.Turma.Columns.AnoLectivo, 0)
            Dim exames = (New DALENSINOBASICO.RegistoExameCollection).Where(DALENSINOBASICO.RegistoExame.Columns.AnoLectivo, ano).Load.GetList()

            Dim sExames As New ExamesService

            For Each dr As DataRow In dDisp.Rows
                Dim Pk_LinhaMatricula = dr.Try(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                Dim Fk_Aluno = dr.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                Dim Fk_Disciplina = dr.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim Fk_NivelEnsino = dr.Try(DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino, 0)

                ' Takes the first exam record with the same student and disciplina; lines without
                ' one go to the no-exam branch.
                Dim re = exames.Find(Function(x) x.Fk_Aluno = Fk_Aluno And x.Fk_Disciplina = Fk_Disciplina)

                If re Is Nothing Then
                    ' SEM EXAME

                    Dim finalText = sExames.GetFinalScoreByLinhaMatricula("", "", False, Fk_NivelEnsino, False, Pk_LinhaMatricula)

                    ' A later row with the same line id overwrites an earlier one.
                    res(Pk_LinhaMatricula) = New ClassificacaoExameEFinal With {
                        .NotaExame = "",
                        .NotaFinal = finalText}


                Else

                    Dim AlunoExterno As Boolean = False
                    Dim notaExameFase1 As String = "",
                         notaExameFase2 As String = "",
                         notaExame As String = "",
                         melhorNota As Integer

                    ' The better of the two phases is the exam grade, shown only when above zero;
                    ' phases 11 and 14 give "14", while 0 or negative values leave it blank.
                    melhorNota = If(re.NotaExame1Fase > re.NotaExame2Fase, re.NotaExame1Fase, re.NotaExame2Fase)
                    If melhorNota > 0 Then
                        notaExame = melhorNota.ToString
                    End If

                    If re IsNot Nothing Then
                        ' From 2016 on, an absent phase is recognised by its HasValue flag; for
                        ' earlier years, a negative grade marks an absent phase.
                        If ano >= 2016 Then
                            If re.NotaExame1FaseHasValue Then notaExameFase1 = re.NotaExame1Fase.ToString
                            If re.NotaExame2FaseHasValue Then notaExameFase2 = re.NotaExame2Fase.ToString
                        Else
                            notaExameFase1 = If(re.NotaExame1Fase < 0, "", re.NotaExame1Fase.ToString)
                            notaExameFase2 = If(re.NotaExame2Fase < 0, "", re.NotaExame2Fase.ToString)
                        End If
                        AlunoExterno = re.AlunoExterno
                    End If


                    ' The phase texts and the external flag go to ExamesService to produce the
                    ' final grade.
                    Dim finalText = sExames.GetFinalScoreByLinhaMatricula(notaExameFase1, notaExameFase2, False, Fk_NivelEnsino, AlunoExterno, Pk_LinhaMatricula)

                    ' A numeric final below zero is blanked, and for an external student both exam
                    ' and final are blanked.
                    If IsNumeric(finalText) AndAlso uSvc.CInteger(finalText, -1) < 0 Then finalText = ""
                    If AlunoExterno Then finalText = "" : notaExame = ""

                    res(Pk_LinhaMatricula) = New ClassificacaoExameEFinal With {
                        .NotaExame = notaExame,
                        .NotaFinal = finalText
                    }
                End If

            Next
        End If
        Return res
    End Function


    ''' <summary>
    ''' Holds the students of the last per-level export; GuardaAlunosConsultados rebuilds it on
    ''' every call.
    ''' </summary>
    Dim _AlunosConsultados As List(Of IdsAlunoMatricula)
    ''' <summary>
    ''' Replaces the stored list with one entry per distinct combination of student, enrolment,
    ''' guardian and guardian type. The fourth argument is True when the guardian type is 9, and app
    ''' defaults to E360.
    ''' </summary>
    Private Sub GuardaAlunosConsultados(alunos As IEnumerable(Of DadosAluno), Optional app As AppItem = AppItem.E360)

        _AlunosConsultados = New List(Of IdsAlunoMatricula)

        If alunos.HasItems Then

            Dim lAlunos = (From al In alunos
                           Select al.PK_IdentAluno, al.PK_Matricula, al.PK_EncarregadoEducacao, al.EE_Tipo
                  ).Distinct().Select(Function(a) New IdsAlunoMatricula(a.PK_IdentAluno, a.PK_Matricula, a.PK_EncarregadoEducacao, a.EE_Tipo = 9, app))

            _AlunosConsultados.AddRange(lAlunos)
        End If


    End Sub
    ''' <summary>
    ''' Returns the stored list, or a new empty list when nothing is stored.
    ''' </summary>
    Public Function DaPksAlunosConsultados() As IEnumerable(Of IdsAlunoMatricula)
        Return If(_AlunosConsultados.HasItems, _AlunosConsultados, New List(Of IdsAlunoMatricula))
    End Function

    ''' <summary>
    ''' Exam and final grade texts for one enrolment line, keyed by line id in the result of
    ''' GetNotasExame.
    ''' </summary>
    Private Class ClassificacaoExameEFinal

        Property NotaExame As String
        Property NotaFinal As String
    End Class

    ''' <summary>
    ''' One row of the export query, filled by ToTypedList. Each row is one enrolment line for one
    ''' disciplina, so student, class and guardian fields repeat across a student's rows.
    ''' </summary>
    Private Class DadosAluno
        Property PK_IdentAluno As Integer
        Property PK_Matricula As Integer
        Property PK_LinhaMatricula As Integer
        Property NumeroProcesso As Integer
        Property NumeroOrdemTurma As Integer
        Property NOME As String
        Property AnoNascimento As Integer
        Property NASCIMENTO As Date?
        Property SEXO As String
        Property EscalaoAse As String
        Property FK_NivelEnsino As Integer
        Property NomeNivelEnsino As String
        Property PK_Turma As Integer
        Property NomeTurma As String
        Property ID_Nacionalidade As Integer
        Property Nacionalidade As String
        Property NEE As Boolean
        Property CEI As Boolean
        Property Pief As Boolean
        Property fk_nivel As Integer
        Property SituacaoMatricula As String
        Property Fk_SituacaoDaMatricula As Integer
        Property DataSituacaoDaMatricula As Date?
        Property DataMatricula As Date?
        Property AnoMatricula As String
        Property PK_Disciplina As Integer
        Property NomeDisciplina As String
        Property FK_GrupoOpcaoDisciplinar As Integer
        Property GrupoOpcao As String
        Property Fk_TipoDisciplina As Integer
        Property TipoDisciplina As String
        Property Nota1P As String
        Property Nota2P As String
        Property Nota3P As String
        Property Nota1PDescricao As String
        Property Nota2PDescricao As String
        Property Nota3PDescricao As String
        Property Nota_CE_1_1 As Integer?
        Property Nota_CE_2 As Integer?
        Property Nota_CFD As String
        Property NotaCF As String
        Property OutroDocIdent As String
        Property PK_EncarregadoEducacao As Integer
        Property EE_Parentesco As String
        Property EE_Nome As String
        Property EE_Tlmvl As String
        Property EE_Email As String
        Property EE_Residencia As String
        Property EE_Tipo As Integer
        Property EE_FK_FormacaoProfissional As Integer
        Property EE_FK_SituacaoEmprego As Integer
        Property EE_FormacaoAcademica As String
        Property EE_SitEmprego As String
        Property RepresentanteDosPais As Boolean
        Property TipoPlano As Integer
        Property PAI_SitEmprego As String
        Property PAI_FormacaoAcademica As String
        Property MAE_SitEmprego As String
        Property MAE_FormacaoAcademica As String
        Property N_BENEF As String
        Property AverbSecundario As String
        Property AverbBasico As String
        Property OrdemMatriz As Integer
    End Class
End Class
