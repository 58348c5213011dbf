' Builds the attendance grid for one class over a date range: one row per student with their
' process number, name and, for each given subject and then each module, the lessons attended and
' the hours they represent. Students come from the class list, and their enrolment and line
' situations are loaded in bulk up front. Each qualifying subject or module is then counted with a
' SQL query that subtracts the student's absences from the lessons summarised for the class.
' Per-student totals are added into two dictionaries kept outside the method, so repeated calls
' for the same student keep adding up, and the final-page flag writes those running totals into
' the last column pair. The finished table is sorted by process number or by name.
Imports InovarDal.BaseDados
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.UTILITIES
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports TalroZo.InovarProfij.DAL1
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Web.HttpContext
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.Shared
Imports MODULOS = InovarDal.DADOS
Imports Newtonsoft.Json.Linq

Namespace InovarProfij
Partial Public Class ImpressoesService



    ''' <summary>
    ''' Subjects fill column pairs first, in the order of lDiscp, then modules in the order of
    ''' lModulos; together they must fit in the 16 pairs, because every row has to match the table's
    ''' 34 columns.
    ''' </summary>
    Public Function ImprimirMapaPJ02Profij(lDiscp As List(Of DTODisciplina),
                                           lModulos As List(Of DTODisciplina),
                                           pkTurma As Integer,
                                           dataInicio As Date,
                                           dataTermo As Date,
                                           ordemAlfabetica As Boolean,
                                           paginaFinal As Boolean) As DataTable

        Dim dtRemoveDuplicates As DataTable

        ' The schema is fixed at 34 columns: index 0 is NProcesso, 1 is Nome, then T and H
        ' interleaved, so pair n sits at indices 2n and 2n+1 (T1 at 2, H16 at 33).
        Dim dt As New DataTable
        dt.Columns.Add("NProcesso", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))


        ' Each T column holds the lessons attended for one subject or module, and the matching H
        ' column holds those lessons converted to hours.
        For i As Integer = 1 To 16


            dt.Columns.Add("T" & i, GetType(Double))
            dt.Columns.Add("H" & i, GetType(Double))


        Next

        dt.AcceptChanges()

        Dim lAluno = (New TurmaServiceNovoLayout).DaListaAlunosTurma(pkTurma, False)

        Dim lPkDisciplinas = lDiscp.Select(Function(x) x.Pk_Disciplina).ToList
        Dim lPkModulos = lModulos.Select(Function(x) x.Pk_Disciplina).ToList


        Dim svc = New MatriculasNovoLayoutService

        '' Listar Todas as situações
        Dim lPkMat = lAluno.Select(Function(x) x.FK_Matricula).ToList()

        ' Situations are fetched once for all enrolments, so the loop below only does in-memory
        ' lookups; module lines come back as a dictionary keyed by enrolment and module, while
        ' subject lines come back as a list.
        Dim lstSituacaoMat = svc.DaListaSituacaoDaMatricula(lPkMat)

        '' Listar Todas as situações de linha de Disciplina
        Dim lstSituacaoLinha = svc.DaListaSituacoesLinhaMatricula(lPkMat, lPkDisciplinas, False)

        '' Listar Todas as situações de linha de Modulo
        Dim lstSituacaoLinhaModulo = New MatriculasService().DaListaSituacoesLinhaMatriculaMoludo(lPkMat, lPkModulos)

        Dim utilSrv As New UtilService()

        Dim turmaSrv As New EnsinoBasico.TurmaService()
        ' Minutes per lesson for the class; this one value converts lesson counts into hours for
        ' every subject and module.
        Dim minTempoLect = turmaSrv.DaMinutosCadaTempoLectivo(pkTurma)
        For Each item In lAluno
            Dim itemAluno = item

            'Se matricula está transferida, não imprimir
            If item.FK_Situacao = 3 Then Continue For

            Dim lrwAluno As New List(Of String)
            lrwAluno.Add(item.Processo.ToString)
            lrwAluno.Add(item.NomeAluno)
            Dim ftTeor = 0.0
            Dim ftHoras = 0.0
            Dim situacaoMat = lstSituacaoMat.Find(Function(x) x.IdMatricula = itemAluno.FK_Matricula)

            ' A student with no enrolment situation is left out of the table entirely, not written
            ' as a row of zeros.
            If situacaoMat Is Nothing Then Continue For

            For Each disc In lDiscp

                Dim d = disc
                ' Starts at the term end and may be pulled back to a situation date; it limits
                ' only the lessons counted, while absences are still counted up to dataTermo.
                Dim dataTempSemFaltas = dataTermo
                Dim TotalAulasAssistidas As Double = 0
                Dim TotalHoras As Double = 0
                '' Buscar a Situação da linha
                Dim SituacaoLinha = lstSituacaoLinha.Find(Function(x) x.IdMatricula = itemAluno.FK_Matricula AndAlso x.IdDisciplina = d.Pk_Disciplina)
                ' A missing line situation still adds a 0 and 0 pair for this subject, so later
                ' subjects and modules stay in the same columns as for other students.
                If SituacaoLinha Is Nothing Then
                    lrwAluno.Add("0")
                    lrwAluno.Add("0")
                    Continue For
                End If
                '' Verificar se a Data de Formação é maior que zero, se sim vamos comparar com a data do termo
                Dim dataSitMatMenor = If(SituacaoLinha.DataSituacao.Year = 1900, situacaoMat.DataSituacao, SituacaoLinha.DataSituacao)

                ' Year 1900 means no date: a line without one falls back to the enrolment's
                ' situation date, and only a real date earlier than the term end cuts the count
                ' short. Example: term ends 30 June, line dated 1900, enrolment dated 15 May, so
                ' lessons are counted only up to 15 May.
                If dataSitMatMenor.Year > 1900 AndAlso dataSitMatMenor.Date < dataTempSemFaltas.Date Then
                    dataTempSemFaltas = dataSitMatMenor
                End If
                ' Lessons are counted only when the line situation is not 5 and the enrolment
                ' situation is 1; otherwise the pair is written as 0 and 0 and adds nothing to the
                ' totals.
                If SituacaoLinha.IdSituacao <> 5 AndAlso
                        situacaoMat.IdSituacao = 1 Then

                    ' The first SELECT counts lessons summarised for this class and subject up to
                    ' the capped date, skipping rows with a non-zero substituted-teacher key. The
                    ' second counts this student's absences in the subject, reached through line,
                    ' shift offer, curricular offer and matrix, for shift number 1 only.
                    Dim sqlAlunosTeor = $"SELECT COUNT({ProfessorSumario.Columns.Pk_ProfessorSumario}) FROM {Tables.ProfessorSumario} WHERE {ProfessorSumario.Columns.Fk_Turma} = @pkTurma AND {ProfessorSumario.Columns.Fk_Disciplina} = @Pk_Disciplina AND {ProfessorSumario.Columns.DataSumario} BETWEEN @dataInicio AND @dataSumarioFim AND {ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido} = 0 " &
                                     $"UNION ALL " &
                                     $"SELECT COUNT({MatriculaFaltum.Columns.Pk_MatriculaFalta}) FROM {Tables.MatriculaFaltum} " &
                                     $"JOIN {Tables.LinhaMatricula} ON {MatriculaFaltum.Columns.Fk_LinhaMatricula} = {LinhaMatricula.Columns.Pk_LinhaMatricula} " &
                                     $"JOIN {Tables.OfertaTurno} ON {LinhaMatricula.Columns.Fk_OfertaTurno} = {OfertaTurno.Columns.Pk_OfertaTurno} " &
                                     $"JOIN {Tables.OfertaCurricular} ON {OfertaTurno.Columns.Fk_OfertaCurricular} = {OfertaCurricular.Columns.Pk_OfertaCurricular} " &
                                     $"JOIN {Tables.MatrizCurricular} ON {OfertaCurricular.Columns.Fk_MatrizCurricular} = {MatrizCurricular.Columns.Pk_MatrizCurricular} " &
                                     $"WHERE {LinhaMatricula.Columns.Fk_Matricula} = @FK_Matricula  AND {MatrizCurricular.Columns.Fk_Disciplina} = @Pk_Disciplina  AND {MatriculaFaltum.Columns.DataFalta} BETWEEN @dataInicio AND @dataFim  AND {OfertaTurno.Columns.Numero} = 1"

                    ' Values are bound as parameters and only table and column names are spliced
                    ' into the text; both date bounds are truncated to the day.
                    Dim rawSumario As DataTable = Q(BdItem.Basico, sqlAlunosTeor, Parameter(Of Integer)("FK_Matricula", itemAluno.FK_Matricula), Parameter(Of Date)("dataInicio", dataInicio.Date), Parameter(Of Date)("dataFim", dataTermo.Date), Parameter(Of Integer)("Pk_Disciplina", d.Pk_Disciplina), Parameter(Of Integer)("pkTurma", pkTurma), Parameter(Of Date)("dataSumarioFim", dataTempSemFaltas.Date))


                    ' Row 0 is read as the lesson count and row 1 as the absence count, following
                    ' the order of the two SELECTs in the UNION ALL. Example: 30 lessons and 4
                    ' absences give 26 attended.
                    TotalAulasAssistidas = (CType(rawSumario.Rows(0)(0), Integer) - CType(rawSumario.Rows(1)(0), Integer))
                    ' Example: 25 lessons attended at 50 minutes each gives 1250 / 60 = 20.833,
                    ' stored as 20.83.
                    TotalHoras = Math.Round((TotalAulasAssistidas * minTempoLect) / 60.0, 2)

                End If

                ftTeor += TotalAulasAssistidas
                ftHoras += TotalHoras

                lrwAluno.Add(TotalAulasAssistidas.ToString)
                lrwAluno.Add(TotalHoras.ToString)

            Next

            ' Modules follow the subjects in the row, one pair each, with the same date cap and
            ' counting rule but using the module tables.
            For Each itemModulo In lModulos
                Dim v = itemModulo
                Dim itemModuloAux = itemModulo
                Dim dataModTempSemFaltas = dataTermo
                Dim TotalAulasAssistidas As Double = 0
                Dim TotalHoras As Double = 0

                '' Buscar a Situação da linha
                Dim SituacaoLinhaModulo = New MatriculasNovoLayoutService.SituacaoDaLinhaMatricula With {.IdDisciplina = itemModuloAux.Pk_Disciplina, .IdMatricula = item.FK_Matricula, .IdSituacao = 5}
                ' The line situation defaults to 5, so a module without an entry in the dictionary
                ' is written as 0 and 0; the key joins enrolment and module ids with '#', for
                ' example 812#37.
                Dim chave = item.FK_Matricula & "#" & itemModuloAux.Pk_Disciplina
                If lstSituacaoLinhaModulo.ContainsKey(chave) Then
                    Dim info = lstSituacaoLinhaModulo(chave)
                    SituacaoLinhaModulo.IdSituacao = CInt(info.Item(0))
                    ' Entry items are read by position: 0 is the situation id, 1 the date and 2
                    ' the description; a value that is not a date becomes 1 January 1900, which
                    ' the check below treats as no date.
                    SituacaoLinhaModulo.DataSituacao = If(IsDate(info.Item(1)), CType(info.Item(1), DateTime), New DateTime(1900, 1, 1))
                    SituacaoLinhaModulo.Situacao = info.Item(2)
                End If

                '' Verificar se a Data de Formação é maior que zero, se sim vamos comparar com a data do termo
                Dim dataSitLinhaModutloMenor = If(SituacaoLinhaModulo.DataSituacao.Year = 1900, situacaoMat.DataSituacao, SituacaoLinhaModulo.DataSituacao)

                If dataSitLinhaModutloMenor.Year > 1900 AndAlso dataSitLinhaModutloMenor.Date < dataModTempSemFaltas.Date Then
                    dataModTempSemFaltas = dataSitLinhaModutloMenor
                End If

                If SituacaoLinhaModulo.IdSituacao <> 5 AndAlso
                situacaoMat.IdSituacao = 1 Then

                    Dim sqlAlunosTeorModulo = "SELECT COUNT(" & ProfessorSumarioModulo.Columns.Pk_ProfessorSumario & ") FROM " & Tables.ProfessorSumarioModulo & " WHERE " & ProfessorSumarioModulo.Columns.Fk_Turma & " = @pkTurma  AND " & ProfessorSumarioModulo.Columns.Fk_Modulo & " = @Pk_Disciplina  AND " & ProfessorSumarioModulo.Columns.DataSumario & " BETWEEN @dataInicio  AND @dataSumarioFim  AND " & ProfessorSumarioModulo.Columns.Fk_ProfessorQueFoiSubstituido & " = 0 " &
                                     "UNION ALL " &
                                     "SELECT COUNT(" & MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo & ") FROM " & Tables.MatriculaFaltaModulo & " JOIN " & Tables.LinhaMatriculaModulo & " ON " & MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo & " = " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " JOIN " & Tables.OfertaTurnoModulo & " ON " & LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo & " = " & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " JOIN " & Tables.OfertaModular & " ON " & OfertaTurnoModulo.Columns.Fk_OfertaModular & " = " & OfertaModular.Columns.Pk_OfertaModular & " JOIN " & Tables.MatrizModular & " ON " & OfertaModular.Columns.Fk_MatrizModular & " = " & MatrizModular.Columns.Pk_MatrizModular & " WHERE " & LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " = @FK_Matricula  AND " & MatrizModular.Fk_ModuloColumn.QualifiedName & " = @Pk_Disciplina  AND " & MatriculaFaltaModulo.Columns.DataFalta & " BETWEEN @dataInicio AND @dataFim  AND " & OfertaTurnoModulo.Columns.Numero & " = 1"

                    ' Takes the same parameters as the subject query, and its two result rows are
                    ' read the same way: lessons first, absences second.
                    Dim rawSumario As DataTable = Q(SubsonicProviderHelpers.Basico, sqlAlunosTeorModulo, Parameter(Of Integer)("pkTurma", pkTurma), Parameter(Of Integer)("FK_Matricula", itemAluno.FK_Matricula), Parameter(Of Date)("dataInicio", dataInicio.Date), Parameter(Of Date)("dataFim", dataTermo.Date), Parameter(Of Integer)("Pk_Disciplina", v.Pk_Disciplina), Parameter(Of Date)("dataSumarioFim", dataModTempSemFaltas.Date))
                    TotalAulasAssistidas = (CType(rawSumario.Rows(0)(0), Integer) - CType(rawSumario.Rows(1)(0), Integer))
                    TotalHoras = Math.Round((TotalAulasAssistidas * minTempoLect) / 60.0, 2)

                End If

                ftTeor += TotalAulasAssistidas
                ftHoras += TotalHoras

                lrwAluno.Add(TotalAulasAssistidas.ToString)
                lrwAluno.Add(TotalHoras.ToString)

            Next

            '' Marcar Total
            If lTotalFaltasAluno.ContainsKey(itemAluno.PK_Aluno) Then
                ' ftTeor and ftHoras sum every pair in this row; adding them onto an existing
                ' entry makes a student's totals grow across every call that shares these
                ' dictionaries.
                lTotalFaltasAluno(itemAluno.PK_Aluno) += ftTeor
            Else
                lTotalFaltasAluno.Add(itemAluno.PK_Aluno, ftTeor)
            End If

            If lTotalHprasFaltasAluno.ContainsKey(itemAluno.PK_Aluno) Then
                lTotalHprasFaltasAluno(itemAluno.PK_Aluno) += ftHoras
            Else
                lTotalHprasFaltasAluno.Add(itemAluno.PK_Aluno, ftHoras)
            End If


            ' Pads with "0" until the row has 34 values, one per column, so unused pairs read as
            ' zero; nothing is added when the row already has 34.
            For i = lrwAluno.Count + 1 To 34

                lrwAluno.Add("0")

            Next

            '' Somente se Página final estiver ativo adicionar os Totais
            If paginaFinal Then
                ' Indices 32 and 33 are T16 and H16; on the final page they receive the running
                ' totals, replacing whatever a sixteenth subject or module wrote there.
                lrwAluno(32) = lTotalFaltasAluno(itemAluno.PK_Aluno).ToString
                lrwAluno(33) = lTotalHprasFaltasAluno(itemAluno.PK_Aluno).ToString
            End If

            ' The row is built as strings, and the DataTable converts each value to the Integer or
            ' Double type of its column as it is added.
            dt.Rows.Add(lrwAluno.ToArray)


        Next

        dt.AcceptChanges()

        ' Sorts by process number unless ordemAlfabetica asks for name order; the chosen column
        ' name is passed to UtilService.SortDT, whose table is returned.
        Dim sortExp = "NProcesso"
        If ordemAlfabetica Then
            sortExp = "Nome"
        End If
        dtRemoveDuplicates = UtilService.SortDT(Of Integer)(dt, sortExp, True)

        Return dtRemoveDuplicates

    End Function

End Class
End Namespace
