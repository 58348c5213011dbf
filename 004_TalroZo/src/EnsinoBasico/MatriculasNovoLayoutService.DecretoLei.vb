' Provides enrolment queries and updates for secondary students and for the MatriculaDecLei357
' records. Two functions read the student's enrolment grades for the year before the given one:
' one averages them, the other looks for a grade below 10. One maps an enrolment's disciplines to
' their enrolment situation. The MatriculaDecLei357 methods list, save and delete a record
' together with its discipline rows, and saving also deletes discipline rows that the DTO no
' longer holds. The last method changes an enrolment's averbamento alinea and logs the old and new
' descriptions when the value changes.
Imports System.ServiceModel
Imports i9.Services
Imports InovarDal.DALENSINOBASICO
Imports System.Web.Script.Services
Imports System.Web.Services
Imports InovarDal.DALIDENT
Imports InovarDal.DALMATRICULAS
Imports InovarDal.DALSHAREPOINT
Imports InovarDal.DALPOWER
Imports InovarDal.DALFINANCAS
Imports InovarDal.DALIMPORTS
Imports InovarDal.DALSECRETARIA
Imports InovarDal.DALMISI
Imports InovarDal
Imports MilaLia.Utilizadores
Imports Ionic.Zip
Imports SubSonic
Imports System.Transactions
Imports InovarDal.DALPOWERESCOLA
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Auxilio
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Notificacoes
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Matriculas
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.Log

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService
    ''' <summary>
    ''' Função que devolve a média dos 3 anos anteriores de um alunoo secundário
    ''' excluindo as disciplinas das Línguas Estrangeiras 1, 2 e 3, EMR, Inactiva, Nova, Cidadania e Educação Cívica, Metodologia de Estudo
    ''' </summary>
    ''' <param name="pkaluno">ID do Aluno</param>
    ''' <param name="anolectivo">Ano Atual</param>
    Function DaMediaDoAlunoSecundarioAnoAnteriore(pkaluno As Integer, anolectivo As Integer) As Double
        ' The average is built from the enrolment lines of the year before anolectivo, plus the
        ' enrolment's AdicaoCurriculoAluno grades. Blank, non-numeric and zero grades are left out
        ' of both the sum and the divisor.
        Dim total As Double = 0

        ' Columns 0, 1 and 2 of the result are Pk_Matricula, Valor (the Nota3P grade) and NotaCF.
        ' The rows added below rely on this column order.
        Dim sSQL As String = "select " & Matricula.Pk_MatriculaColumn.QualifiedName & ", " & LinhaMatriculaNota.Nota3PColumn.QualifiedName & " AS Valor, " & LinhaMatriculaNotasSecundario.NotaCFColumn.QualifiedName
        sSQL &= " FROM " & Tables.Turma & " INNER JOIN "
        sSQL &= Tables.Matricula & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.LinhaMatricula & " ON " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName & " LEFT OUTER JOIN "
        sSQL &= Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn.QualifiedName & " = " & LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " "
        sSQL &= " where " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkaluno"
        sSQL &= " and " & Turma.AnoLectivoColumn.QualifiedName & " = @anolectivo"
        ' For anolectivo 2014 and later, the listed discipline ids are filtered out in SQL. For
        ' earlier years no disciplines are filtered.
        If anolectivo >= 2014 Then
            sSQL &= " and " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " not in (12, 537, 634, 682, 25, 26, 1006)"
        ElseIf anolectivo > 2014 Then
            sSQL &= " and " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " not in (20, 12, 537, 634, 682, 25, 26)"
        End If


        ' The parameter is bound to anolectivo - 1, so the query reads the previous school year
        ' while the year checks in this method use anolectivo itself.
        Dim dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sSQL, SQL.Parameter("pkaluno", pkaluno), SQL.Parameter("anolectivo", anolectivo - 1))

        ' The enrolment id is taken from the first cell of the first row. Extra curriculum grades
        ' are therefore attached to that enrolment only.
        Dim pkmatricula As Integer = Data.DataTables.FirstCell(Of Integer)(dt, 0)

        Dim adicaotdo As AdicaoCurriculoAlunoCollection = New AdicaoCurriculoAlunoCollection().Where(AdicaoCurriculoAluno.Columns.Fk_Matricula, pkmatricula).Load()

        For Each adicao As AdicaoCurriculoAluno In adicaotdo
            ' Each added row puts "" in Valor and the addition's Nota3P in the NotaCF position.
            ' These grades count only when anolectivo is 2016 or later, because earlier years read
            ' Valor, and "" is not numeric.
            dt.Rows.Add(pkmatricula, "", adicao.Nota3P)
        Next

        ' Counts rows excluded from the divisor. The divisor is the row count minus cnt.
        Dim cnt As Integer = 0

        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows

                'Disciplina de Cidadania (507, 508) A nota das disciplinas de cidadania-educação cívica, 507-Cidadania ou 508-Educação Cívica  já estava a ser considerada (10.º, 11.º e 12.º anos). Foi feita a alteração uma vez que deixaram de ser contabilizadas a partir de 2014 na candidatura ao ensino superior.
                'Língua Estrangeira I / Língua Estrangeira II / Língua Estrangeira III: não contabilizar para o cálculo da média da candidatura ao ensino superior (faltou referir a LEIII//1006))
                'Inactiva(562, 636, 637, 563, 1007), Nova(561), Metodologia de Estudo(12), EMR(537, 683, 738, 784, 782, 634, 1006)(faltou referir a EMR Artes Visuais//634), Educação Civica/Cidadania(508, 507), Oficina de Artes(25), Oficina de Expressão Corporal(26), Disciplina de Área de Projeto(682) - anos anteriores a 2014
                Dim value As String = DataRows.Try(dr, LinhaMatriculaNota.Nota3PColumn.ColumnName, "")
                Dim valorCF As String = DataRows.Try(dr, "NotaCF", "")
                ' A NotaCF that is empty or exactly "0" falls back to the Nota3P grade in Valor.
                If {"", "0"}.Contains(Trim(valorCF)) Then
                    valorCF = DataRows.Try(dr, "Valor", "")
                End If
                ' Before 2016 the final classification is ignored entirely, and only Valor is
                ' used, whatever NotaCF holds.
                If anolectivo < 2016 Then
                    valorCF = DataRows.Try(dr, "Valor", "")
                End If

                ' A value such as "" or text counts as excluded. A numeric value that CInt turns
                ' into 0 is excluded too.
                If Not IsNumeric(valorCF) Then
                    cnt += 1
                Else
                    If CInt(valorCF) = 0 Then
                        cnt += 1
                    Else
                        total += CDbl(valorCF)
                    End If
                End If
            Next
            ' Example: grades 14, 16, "" and 0 give total 30 and cnt 2, so t2 = 4 - 2 = 2 and the
            ' result is 15.
            Dim t2 = dt.Rows.Count - cnt
            If t2 > 0 Then
                ' Rounded to two decimal places. Example: 15 + 14 + 14 gives 43 / 3, which is
                ' 14.33.
                Return Math.Round(total / t2, 2)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as one previous-year grade is above 0 and below 10. It also returns
    ''' True when the previous year has no rows at all, and returns False only when rows exist and
    ''' none of them fails.
    ''' </summary>
    Function CheckMediaDoAlunoSecundarioAnoAnteriorComNegativas(pkaluno As Integer, anolectivo As Integer) As Boolean
        Dim sSQL As String = "select " & Matricula.Pk_MatriculaColumn.QualifiedName & ", " & LinhaMatriculaNota.Nota3PColumn.QualifiedName & " AS Valor, " & LinhaMatriculaNotasSecundario.NotaCFColumn.QualifiedName & "  "
        sSQL &= "FROM " & Tables.Turma & " INNER JOIN "
        sSQL &= Tables.Matricula & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.LinhaMatricula & " ON " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName &
            " LEFT OUTER JOIN "
        sSQL &= Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn.QualifiedName & " = " & LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
        sSQL &= Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " "
        sSQL &= "where " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkaluno"
        sSQL &= " and " & Turma.AnoLectivoColumn.QualifiedName & " = @anolectivo"
        ' The discipline filter applies only after 2014, and this list differs from the one in the
        ' average. The two methods can therefore consider different disciplines for the same year.
        If anolectivo > 2014 Then
            sSQL &= " and " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " not in (20, 12, 537, 634, 682, 25, 26, 1006)"
        End If

        ' As in the average, the query reads anolectivo - 1. Unlike the average, this method adds
        ' no AdicaoCurriculoAluno grades.
        Dim dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sSQL, SQL.Parameter("pkaluno", pkaluno), SQL.Parameter("anolectivo", anolectivo - 1))

        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows

                'Não contabiliza as disciplinas de Sem Nota (Inativa 562, 636, 637, 563, 1007; Nova 561; Metodologia de Estudo 12; EMR 537, 683, 738, 784, 782, 634, 1006; Cidadania 508, 507, 20 Artes Visuais, e disciplina 682 ÁREA DE PROJETO)

                Dim valorCF As String = DataRows.Try(dr, "NotaCF", "")
                ' Only a blank NotaCF falls back to Valor here. A NotaCF of "0" stays, and it is
                ' handled in the zero branch below.
                If Trim(valorCF) = "" Then
                    valorCF = DataRows.Try(dr, "Valor", "")
                End If

                ' Non-numeric values are skipped, so they can never make the result True.
                If Not IsNumeric(valorCF) Then
                    Continue For
                Else
                    ' Grades strictly between 0 and 10 count as negative. Example: a NotaCF of 9.5
                    ' returns True, and 10 does not.
                    If CDbl(valorCF) > 0 Then
                        If CDbl(valorCF) < 10 Then
                            Return True
                        End If
                    Else
                        ' When NotaCF is 0 or below, the Nota3P value is checked instead. Example:
                        ' NotaCF "0" with Valor 8 returns True.
                        Dim valor As Integer = DataRows.Try(Of Integer)(dr, "Valor", 0)
                        If valor > 0 And valor < 10 Then
                            Return True
                        End If
                    End If
                End If
            Next
        Else
            ' An empty result, meaning no enrolment lines in the previous year, is reported the
            ' same way as having a negative grade.
            Return True
        End If
        ' Reached only when at least one row existed and no grade fell between 0 and 10.
        Return False
    End Function

    ''' <summary>
    ''' Joins the enrolment's lines through OfertaTurno, OfertaCurricular and MatrizCurricular to
    ''' get each line's discipline. It returns discipline id → situation id. DISTINCT removes
    ''' repeated identical pairs, but a discipline whose lines have different situations yields more
    ''' than one row for the same key.
    ''' </summary>
    Function DaSituacaoDisciplinasDaMatricula(pkmatricula As Integer) As Dictionary(Of Integer, Integer)
        Return DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                         LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula").From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula) _
            .ExecuteDataSet().Tables(0).ToDictionary(Of Integer, Integer)("Fk_Disciplina", "Fk_SituacaoMatricula")
    End Function

    ''' <summary>
    ''' Builds one DTO per MatriculaDecLei357 row of the given school year. Each DTO is filled with
    ''' the student's identity data and the record's discipline list.
    ''' </summary>
    Function DaListaMatriculaDecLei357(AnoLectivo As Integer) As List(Of DTOMatriculaDecLei357)
        Dim lista As New List(Of DTOMatriculaDecLei357)

        ' Modality ids map to their display text. A row whose FK_Modalidade is not 1, 2 or 3
        ' raises KeyNotFoundException when the DTO is built.
        Dim dicModalidades As New Dictionary(Of Integer, String)
        dicModalidades.Add(1, "Conclusão de Curso para Prosseguimento de Estudos")
        dicModalidades.Add(2, "Conclusão de Curso Profissionalmente Qualificante")
        dicModalidades.Add(3, "Conclusão de Curso de nível Secundário")

        Dim ds As DataSet = DB.Select(MatriculaDecLei357.Columns.Pk_MatriculaDecLei357,
                    MatriculaDecLei357.Columns.Fk_Aluno, MatriculaDecLei357.Columns.DataMatricula, MatriculaDecLei357.Columns.Fk_Modalidade, MatriculaDecLei357.Columns.Aprovado, MatriculaDecLei357.Columns.DataFinalCurso,
                    MatriculaDecLei357.Columns.ExportarMISI, MatriculaDecLei357.Columns.CodigoEscola & " CodEscola") _
              .From(MatriculaDecLei357.Schema) _
              .Where(MatriculaDecLei357.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
              .ExecuteDataSet()

        ' Each row costs an IdentAluno load and a separate disciplines query, so the number of
        ' queries grows with the number of records in the year.
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim Fk_Aluno As Integer = dr("FK_Aluno")
            Dim DataMatricula As String = ""
            Dim DataFinalCurso As String = ""
            ' Null dates become "" in the DTO. Other dates are converted to String under the
            ' current culture.
            If dr("DataMatricula") IsNot DBNull.Value Then DataMatricula = dr("DataMatricula")
            If dr("DataFinalCurso") IsNot DBNull.Value Then DataFinalCurso = dr("DataFinalCurso")

            ' The student's id, process number and name in the DTO come from this load, not from
            ' the MatriculaDecLei357 row.
            Dim aluno As New IdentAluno(Fk_Aluno)

            ' The record's discipline rows are fetched with the method below, keyed by this
            ' record's primary key.
            Dim lstDisciplinas As List(Of DTOMatriculaDecLei357Disciplina) = DaListaDisciplinasMatriculaDecLei357(dr("Pk_MatriculaDecLei357"))

            ' CodEscola is the alias given in the select, so DataRows.Try reads the school code by
            ' that name.
            lista.Add(New DTOMatriculaDecLei357(dr("Pk_MatriculaDecLei357"), aluno.Pk_IdentAluno,
                                                aluno.NumeroProcesso, aluno.Nome, DataMatricula, dr("FK_Modalidade"),
                                                dicModalidades(dr("FK_Modalidade")), dr("Aprovado"), DataFinalCurso,
                                                dr("ExportarMISI"), lstDisciplinas, DataRows.Try(dr, "CodEscola")))
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Returns the discipline rows of one MatriculaDecLei357 record. Each row's discipline name is
    ''' read from DisciplinasMISI.
    ''' </summary>
    Function DaListaDisciplinasMatriculaDecLei357(IDMatriculaDecLei As Integer) As List(Of DTOMatriculaDecLei357Disciplina)
        Dim lista As New List(Of DTOMatriculaDecLei357Disciplina)

        Dim ds As DataSet = DB.Select(MatriculaDecLei357Disciplina.Columns.Pk_MatriculaDecLei357Disciplina, MatriculaDecLei357Disciplina.Columns.Fk_DisciplinaMISI,
                                              MatriculaDecLei357Disciplina.Columns.CodigoMISI, MatriculaDecLei357Disciplina.Columns.Parametro, MatriculaDecLei357Disciplina.Columns.Avaliacao) _
                      .From(MatriculaDecLei357Disciplina.Schema) _
                      .Where(MatriculaDecLei357Disciplina.Columns.Fk_MatriculaDecLei357).IsEqualTo(IDMatriculaDecLei) _
                      .ExecuteDataSet()

        For Each dr As DataRow In ds.Tables(0).Rows
            ' One DisciplinasMISI load per row supplies the discipline name. A null
            ' Fk_DisciplinaMISI makes CInt throw.
            Dim discMISI As New DisciplinasMISI(CInt(dr("Fk_DisciplinaMISI")))
            lista.Add(New DTOMatriculaDecLei357Disciplina(dr("Pk_MatriculaDecLei357Disciplina"), dr("Fk_DisciplinaMISI"),
                                                          discMISI.Disciplina, dr("CodigoMISI"), dr("Parametro"), dr("Avaliacao")))
        Next

        Return lista
    End Function

    Sub ApagaMatriculaDecLei357(IDMatricula As Integer)
        'Primeiro apaga as disciplinas e depois a matrícula
        MatriculaDecLei357Disciplina.Delete(MatriculaDecLei357Disciplina.Columns.Fk_MatriculaDecLei357, IDMatricula)
        ' Discipline rows reference the record through Fk_MatriculaDecLei357, so they are removed
        ' before the parent row.
        MatriculaDecLei357.Delete(IDMatricula)
    End Sub

    ''' <summary>
    ''' Inserts or updates one MatriculaDecLei357 record from the DTO. It then synchronises its
    ''' discipline rows, so the stored rows end up matching DTO.Lista_Disciplinas.
    ''' </summary>
    Sub GravaMatriculaDecLei357(AnoLectivo As Integer, DTO As DTOMatriculaDecLei357)
        'Grava a matrícula
        Dim MatDecLei357 As New MatriculaDecLei357(DTO.PK_MatriculaDecLei)
        ' The key comes from DTO.PK_MatriculaDecLei, and Save decides whether this is an insert or
        ' an update. A new record gets its key only after Save, and the discipline rows below need
        ' that key.
        With MatDecLei357
            .AnoLectivo = AnoLectivo
            .Fk_Aluno = DTO.FK_Aluno
            .Fk_Modalidade = DTO.FK_Modalidade
            .DataMatricula = UtilService.CDateMinha(DTO.Data_Matricula)
            .Aprovado = DTO.Concluiu_Curso
            ' A blank completion date clears the stored date instead of converting an empty
            ' string.
            If Trim(DTO.Data_Conclusao) = "" Then .DataFinalCursoHasValue = False Else .DataFinalCurso = UtilService.CDateMinha(DTO.Data_Conclusao)
            .ExportarMISI = DTO.Exportar_MISI
            .CodigoEscola = DTO.Codigo_Escola
            .Save()
        End With

        'Se não tem disciplinas associadas, então sai!
        If DTO.Lista_Disciplinas Is Nothing Then Exit Sub

        'Grava as disciplinas
        Dim LstPKEfetivos As New List(Of Integer)
        ' A Nothing list leaves existing discipline rows untouched, while a non-empty list
        ' replaces them.
        For Each DTOdisc As DTOMatriculaDecLei357Disciplina In DTO.Lista_Disciplinas
            ' PK_MatriculaDisciplina selects the row to update. A key with no stored row yields a
            ' new row on Save.
            Dim discMatric As New MatriculaDecLei357Disciplina(DTOdisc.PK_MatriculaDisciplina)
            With discMatric
                ' The parent key is read after the parent's Save, so new records link to their
                ' freshly assigned id.
                .Fk_MatriculaDecLei357 = MatDecLei357.Pk_MatriculaDecLei357
                .Fk_DisciplinaMISI = DTOdisc.FK_DisciplinaMISI
                .CodigoMISI = DTOdisc.Codigo_MISI
                .Parametro = DTOdisc.Parametro_MISI
                .Avaliacao = DTOdisc.Nota_Avaliacao
                .Save()
                ' Collects the key of every row just saved, including keys assigned on insert, for
                ' the delete step below.
                LstPKEfetivos.Add(.Pk_MatriculaDecLei357Disciplina)
            End With
        Next

        'Apaga as que não foram atualizadas/gravadas
        Dim dsApagar As DataSet = DB.Select(MatriculaDecLei357Disciplina.Columns.Pk_MatriculaDecLei357Disciplina) _
                      .From(MatriculaDecLei357Disciplina.Schema) _
                      .Where(MatriculaDecLei357Disciplina.Columns.Fk_MatriculaDecLei357).IsEqualTo(MatDecLei357.Pk_MatriculaDecLei357) _
                      .And(MatriculaDecLei357Disciplina.Columns.Pk_MatriculaDecLei357Disciplina).NotIn(LstPKEfetivos) _
                      .ExecuteDataSet()
        ' Example: stored rows 5, 6 and 7, with a DTO holding 5, 7 and one new row that is saved
        ' as 9. Row 6 is the only one found here, and it is deleted.
        For Each dr As DataRow In dsApagar.Tables(0).Rows
            MatriculaDecLei357Disciplina.Delete(CInt(dr("Pk_MatriculaDecLei357Disciplina")))
        Next
    End Sub

    ''' <summary>
    ''' Sets an enrolment's averbamento alinea. A change in value is logged before the save, with
    ''' the old and new alinea descriptions.
    ''' </summary>
    Sub SaveFKAlineaAverbamento(pkMatricula As Integer, pkAlinea As Integer, user As String, ip As String)
        Dim mt = New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula)
        ' A key with no stored enrolment gives a new, unsaved object, and the method returns
        ' without saving or logging.
        If mt.IsNew Then
            'Matricula nao existe!
            Return
        End If

        ' A log entry is written only when the value actually changes, but the enrolment is saved
        ' either way.
        If mt.Fk_AlineaAverbamento <> pkAlinea Then
            Dim strAlineaOrigem As String = ""
            Dim strAlineaDestino As String = ""
            ' An alinea id of 0 or less has no description lookup and is logged as "". This
            ' applies on both the old and the new side.
            If mt.Fk_AlineaAverbamento > 0 Then
                strAlineaOrigem = DB.Select(DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Descricao).From(DALENSINOBASICO.TabelaAvaliacaoAlinea.Schema).Where(DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea).IsEqualTo(mt.Fk_AlineaAverbamento).ExecuteScalar(Of String)
            End If
            If pkAlinea > 0 Then
                strAlineaDestino = DB.Select(DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Descricao).From(DALENSINOBASICO.TabelaAvaliacaoAlinea.Schema).Where(DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea).IsEqualTo(pkAlinea).ExecuteScalar(Of String)
            End If
            ' The log receives the enrolment id, the old and new descriptions, and the user and IP
            ' passed in.
            Log.TrataSituacaoAluno.SaveLog("ABCDA443-E927-49D8-9C69-1738B04235E3", mt.Pk_Matricula, strAlineaOrigem, strAlineaDestino, user, ip)
        End If

        ' Saved through UtilService.BuildBySubSonic with the same user and IP given to the log.
        mt.Fk_AlineaAverbamento = pkAlinea
        mt.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

End Class
End Namespace
