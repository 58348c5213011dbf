' Builds the DataTables behind several secondary-education report maps for one enrolment.
' ImprimirMapa006 turns the selected discipline DTOs into display rows, where each numeric grade
' is followed by its spelled-out form. ImprimirMapa008 lists disciplines and class labels by
' walking the enrolment lines through their offers. DaFaltasENotasAluno merges regular grade rows
' with curriculum-addition rows for one discipline and returns a single row of final grades and
' term assessments. VerificaSeAlunoEmCC checks whether an enrolment line has a LinhaCompCurricular
' record. Each method runs its own queries, and the methods share no state and need no call order.
Imports BelmeRex.API
Imports i9.relatorios.consulta
Imports MilaLia.Relatorios.Ensino.EnsinoSecundario
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Relatorios
Imports System.Runtime.CompilerServices
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Imprimir Mapa Validação<br/>
    ''' <br/>
    ''' Imprime as disciplinas selecionadas em um mapa de relatório<br/>
    ''' </summary>
    Public Function ImprimirMapa006(idMatricula As Integer, idAnoEscolar As Integer, anoLectivo As String, listaDisciplinas As List(Of DALDTOs.DTODisciplinaImpressaoS6)) As DataTable

        ' Supplies PorExtenso and CDouble, which append the written-out form to each numeric grade
        ' below.
        Dim uservice As New GLOBAL_.UtilService

        Dim es As New SecundarioService

        ' Rows.Add further down fills these eleven columns by position, so any change to their
        ' order or count must also be made in that call.
        Dim dt As New DataTable
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Formacao", GetType(String))
        dt.Columns.Add("AnoEscolar", GetType(String))
        dt.Columns.Add("AnoLectivo", GetType(String))
        dt.Columns.Add("CFInterna", GetType(String))
        dt.Columns.Add("Exame_ProvaEscritaPratica", GetType(String))
        dt.Columns.Add("Exame_ProvaPraticaOral", GetType(String))
        dt.Columns.Add("ExameClassificacao", GetType(String))
        dt.Columns.Add("CFDisciplina", GetType(String))
        dt.Columns.Add("Data", GetType(String))
        dt.Columns.Add("IsFormacao", GetType(Boolean))
        dt.AcceptChanges()

        Dim ano As New DALIDENT.NomeAnoEscolar(idAnoEscolar)

        ' Only selected entries produce a row. A list with nothing selected returns the table with
        ' its columns but no rows.
        For Each itemD As DALDTOs.DTODisciplinaImpressaoS6 In listaDisciplinas

            If itemD.DisciplinaSelecionada = False Then
                Continue For
            End If

            ' The class is loaded separately for each discipline from the DTO's own Fk_Turma, so
            ' disciplines in different classes get different year labels.
            Dim turma As New DALENSINOBASICO.Turma(itemD.Fk_Turma)

            Dim sAno As String = ""
            ' Fk_Ano 14, 15 and 16 map to 10º, 11º and 12º with the class designation appended.
            ' For example, Fk_Ano 15 with Designacao "B" gives "11º B". Any other value leaves
            ' sAno empty, so the designation is not shown either.
            Select Case turma.Fk_Ano
                Case 14
                    sAno = "10º " & turma.Designacao
                Case 15
                    sAno = "11º " & turma.Designacao
                Case 16
                    sAno = "12º " & turma.Designacao
                Case Else
            End Select

            ' Formacao shows "Prova de ingresso" for entrance-exam disciplines and the category
            ' otherwise. A grade such as "14" becomes "14 (" plus PorExtenso(14) plus ")", while
            ' non-numeric or empty values pass through unchanged. Exame_ProvaPraticaOral and Data
            ' are always empty. IsFormacao is the negation of Ingresso.
            dt.Rows.Add(itemD.NomeExtenso,
                        If(itemD.Ingresso, "Prova de ingresso", itemD.Categoria),
                        sAno,
                        anoLectivo,
                        itemD.Nota_CIF & If(IsNumeric(itemD.Nota_CIF), " (" & uservice.PorExtenso(uservice.CDouble(itemD.Nota_CIF)) & ")", ""),
                        itemD.NotaCEExtenso & If(IsNumeric(itemD.NotaCEExtenso), " (" & uservice.PorExtenso(uservice.CDouble(itemD.NotaCEExtenso)) & ")", ""),
             "",
                        itemD.Nota_CE & If(IsNumeric(itemD.Nota_CE), " (" & uservice.PorExtenso(uservice.CDouble(itemD.Nota_CE)) & ")", ""),
                        itemD.Nota_CFD & If(IsNumeric(itemD.Nota_CFD), " (" & uservice.PorExtenso(uservice.CDouble(itemD.Nota_CFD)) & ")", ""),
                        "", Not itemD.Ingresso)
        Next

        Return dt

    End Function

    ''' <summary>
    ''' Finds the enrolment line that ties this matriculation to any turn of the given curricular
    ''' offer, using DISTINCT on the line key. The method returns False when there is no such line.
    ''' </summary>
    Friend Function VerificaSeAlunoEmCC(fkOfertaCurricular As Integer, fkMatricula As Integer) As Boolean


        'Verifica se o aluno está em CC
        'verificamos se o aluno está matriculado na disciplina
        Dim ldt As DataTable = DB.Select("DISTINCT " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula) _
         .From(DALENSINOBASICO.LinhaMatricula.Schema) _
         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
         .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(fkMatricula) _
         .And(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(fkOfertaCurricular).ExecuteDataSet.Tables(0)

        'Se não está matriculado retornamos false

        If ldt.Rows.Count = 0 Then Return False

        ' Only the first matching line is checked. Any further matching lines are ignored.
        Dim fkLinhaMatricula As Integer = ldt(0)(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)

        ' Loads the LinhaCompCurricular by its Fk_LinhaMatricula. A primary key above zero is
        ' taken to mean that a record exists.
        Dim objLcc As New DALENSINOBASICO.LinhaCompCurricular(DALENSINOBASICO.LinhaCompCurricular.Columns.Fk_LinhaMatricula, fkLinhaMatricula)

        If objLcc.Pk_LinhaCompCurricular > 0 Then Return True


        Return False

    End Function


    ''' <summary>
    ''' Returns one row per enrolment line of the matriculation whose Fk_SituacaoMatricula is 1 or
    ''' 8. The query joins through turn, curricular offer, class, curricular matrix and discipline.
    ''' </summary>
    Public Function ImprimirMapa008(ByVal idMatricula As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("Disciplinas", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.AcceptChanges()


        Dim dsDTBase As DataSet = DB.Select(DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName,
                                            DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName,
                                            DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName) _
           .From(DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
           .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
           .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
           .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
           .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8).ExecuteDataSet()


        For Each itemDR As DataRow In dsDTBase.Tables(0).Rows

            Dim fkAno As Integer = itemDR(DALENSINOBASICO.Turma.Columns.Fk_Ano)
            Dim designacaoTurma As String = itemDR(DALENSINOBASICO.Turma.Columns.Designacao)
            Dim nomeExtenso As String = itemDR(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)

            ' The year mapping matches ImprimirMapa006, but here the designation is always
            ' appended. Fk_Ano 16 with "A" gives "12º A", while an unmapped year gives just "A".
            Dim sAno As String = ""
            Select Case fkAno
                Case 14
                    sAno = "10º "
                Case 15
                    sAno = "11º "
                Case 16
                    sAno = "12º "
                Case Else
            End Select

            dt.Rows.Add(nomeExtenso, sAno & designacaoTurma)

        Next

        Return dt

    End Function

    ''' <summary>
    ''' Produces a one-row table with the final and exam grades plus the three term assessments for
    ''' one student, class, discipline and school year.
    ''' </summary>
    Public Function DaFaltasENotasAluno(pkMatricula As Integer, pkTurma As Integer, pkDisciplina As Integer, anoLectivo As Integer) As DataTable

        Dim uservice As New GLOBAL_.UtilService

        ' Seven columns in total: four Integer grade columns, then Notas1P to Notas3P as strings.
        ' They receive, by position, the seven values collected in listaValores.
        Dim dtEstrutura As New DataTable
        dtEstrutura.Columns.Add("CIF", GetType(Integer))
        dtEstrutura.Columns.Add("Ex1", GetType(Integer))
        dtEstrutura.Columns.Add("Ex2", GetType(Integer))
        dtEstrutura.Columns.Add("CFD", GetType(Integer))

        For i As Integer = 1 To 3
            dtEstrutura.Columns.Add("Notas" & i & "P", GetType(String))
        Next
        dtEstrutura.AcceptChanges()

        '--------------------------------------------------------------------------
        'Obter as notas de alinea
        '--------------------------------------------------------------------------

        Dim strSqlAlinea As String
        ' The query builder produces only the SELECT and joins. The WHERE clause is appended as
        ' text with named parameters. The aliases here (CIF, Exame1, Exame2, CFD,
        ' Avaliacao{n}Periodo, FK_Alinea{n}Periodo) are the names read further down.
        strSqlAlinea = DB.Select("DISTINCT " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Avaliacao1Periodo",
                               DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " FK_Alinea1Periodo",
                               DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Avaliacao2Periodo",
                               DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " FK_Alinea2Periodo",
                               DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Avaliacao3Periodo",
                               DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " FK_Alinea3Periodo",
                               DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                               DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 & " Exame1",
                               DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & " Exame2",
                               DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd & " CFD",
                               DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cif & " CIF",
                               DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName) _
                              .From(DALENSINOBASICO.Matricula.Schema) _
                              .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                              .InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                              .InnerJoin(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, DALENSINOBASICO.LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn) _
                              .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                              .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                              .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                              .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement()

        ' Fk_Turma is qualified with the Matricula table name because OfertaCurricular, which is
        ' also joined, has a Fk_Turma column. The school year is matched against the class's
        ' AnoLectivo.
        strSqlAlinea &= " WHERE " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = @pkMatricula AND " & DALENSINOBASICO.Tables.Matricula & "." & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = @pkTurma AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo"

        Dim dt As DataTable
        dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSqlAlinea, SQL.Parameter("pkMatricula", pkMatricula), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina), SQL.Parameter("anoLectivo", anoLectivo))

        '--------------------------------------------------------------------------
        'Obter as notas de percurso
        '--------------------------------------------------------------------------  


        Dim Ini As New Date(anoLectivo, 9, 1)
        Dim Fim As New Date(anoLectivo + 1, 8, 31)

        ' The curriculum-addition grades are aliased FK_Avaliacao{n}Periodo, so after the merge
        ' they occupy columns separate from the Avaliacao{n}Periodo columns. The alinea keys share
        ' the FK_Alinea{n}Periodo names with the first query.
        Dim dtPercurso As DataTable = DB.Select(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1P & " AS FK_Avaliacao1Periodo",
                                                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo & " AS FK_Alinea1Periodo",
                                                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2P & " AS FK_Avaliacao2Periodo",
                                               DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo & " AS FK_Alinea2Periodo",
                                               DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3P & " AS FK_Avaliacao3Periodo",
                                               DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo & " AS FK_Alinea3Periodo",
                                               DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno") _
                                                .From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema) _
                                                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                                                .Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                                                .And(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet.Tables(0)


        ' The tables have no primary keys, so Merge appends these rows after the grade rows and
        ' adds any columns that dt lacks.
        dt.Merge(dtPercurso)
        dt.Columns.Add(DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno, GetType(Boolean))
        dt.AcceptChanges()

        '-------------------------------------------------------------------
        Dim listaAlineas As New List(Of Integer)
        ' Gathers the alinea keys of all rows and all three terms, so that one
        ' HashAvaliacaoAlineas call can resolve every key used below.
        For iPeriodo As Integer = 1 To 3
            listaAlineas.AddRange(dt.Distinct(Of Integer)("FK_Alinea" & iPeriodo & "Periodo"))
        Next

        Dim h_alineas As Dictionary(Of Integer, DALENSINOBASICO.TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(listaAlineas)
        '-------------------------------------------------------------------
        Dim listaValores As New List(Of String)

        ' With no rows, the four Integer columns get "0" and the three term columns get "--".
        If dt.Rows.Count = 0 Then

            listaValores.Add("0")
            listaValores.Add("0")
            listaValores.Add("0")
            listaValores.Add("0")
            listaValores.Add("--")
            listaValores.Add("--")
            listaValores.Add("--")

        Else
            Dim dr As DataRow

            ' Only the first row is read. Because the merge appends, this is a grade row whenever
            ' the first query returned anything; otherwise it is the first curriculum-addition
            ' row.
            dr = dt.Rows(0)

            listaValores.Add(dr.Try("CIF"))
            listaValores.Add(dr.Try("Exame1"))
            listaValores.Add(dr.Try("Exame2"))
            listaValores.Add(dr.Try("CFD"))

            For iPeriodo As Integer = 1 To 3

                Dim nota As String

                ' Falls back to "--" when the term assessment cannot be read.
                nota = dr.Try("Avaliacao" & iPeriodo & "Periodo", "--")

                ' A missing or unconvertible alinea key becomes 0, which skips the substitution
                ' below.
                Dim fk_FinalAlinea As Integer = uservice.TryGetValue(Of Integer)(dr("FK_Alinea" & iPeriodo & "Periodo"), 0)

                ' An empty or "--" term value is replaced by the alinea's Valor. For example,
                ' Avaliacao2Periodo empty with FK_Alinea2Periodo 7 yields h_alineas(7).Valor. The
                ' key is in the dictionary because it was collected from this same table.
                If nota.IsIn("", "--") AndAlso fk_FinalAlinea > 0 Then
                    nota = h_alineas(fk_FinalAlinea).Valor
                End If

                listaValores.Add(nota)
            Next
        End If


        ' The values fill the columns positionally. The first four strings are converted to
        ' Integer by the DataTable when the row is added.
        dtEstrutura.Rows.Add(listaValores.ToArray)
        dtEstrutura.AcceptChanges()
        Return dtEstrutura

    End Function
End Class
End Namespace
