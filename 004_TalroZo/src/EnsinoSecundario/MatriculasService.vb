' Assembles, for one student's enrolment in one class, a list of per-discipline records with
' period assessments, absence totals, exam and final marks and prior-year grades.
' DaDadosDisciplinasAluno first runs a grouped query over the enrolment lines of the class and a
' second query over disciplines added to the student's curriculum. It then builds shared lookups
' before either loop: situations, assessment alíneas, the class's official course, the student's
' active secondary plan and the absence totals for each of three periods. Rows from the class
' query are mapped first, in curriculum order, and added disciplines are appended after them, each
' as a DTOMatriculaAlunosSecundario. Both loops index these lookups directly, so they must be
' filled beforehand.
Imports MilaLia.Core.Text.Strings
Imports System.Web
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports TalroZo.EnsinoBasico
Imports Telerik.Reporting.Cloning
Imports MilaLia.Core.Converters
Imports System.Runtime.CompilerServices
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoSecundario
Partial Public Class MatriculasService


#Region "Conclusão"
    ''' <summary>
    ''' Expects datasPeriodos to hold at least six dates, read as three start/end pairs: indexes 0
    ''' and 1 bound the first period, 2 and 3 the second, 4 and 5 the third, and fewer entries make
    ''' the absence queries fail with an index error. pkMatricula filters both the grouped query and
    ''' the added-discipline query, fkTurma filters the grouped query and the course lookup, and
    ''' fkAluno is used only to find the plan and is copied into every DTO.
    ''' </summary>
    Public Function DaDadosDisciplinasAluno(ByVal pkMatricula As Integer, _
                                       ByVal fkAluno As Integer, _
                                       ByVal fkTurma As Integer, _
                                       ByVal datasPeriodos As List(Of Date)) As List(Of DTOMatriculaAlunosSecundario)

        'Ir obter as linhas da matricula de uma dada turma
        Dim sqlQuery As String = DB.Select( _
                   New Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy), _
                   New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy), _
                   New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy), _
                   New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy), _
                   New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy), _
                   New Aggregate(MatrizCurricular.Fk_CursoColumn, "Fk_Curso", AggregateFunction.GroupBy), _
                   New Aggregate(MatrizCurricular.OrdemColumn, AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota1PColumn, "Avaliacao1Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota2PColumn, "Avaliacao2Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota3PColumn, "Avaliacao3Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota1PDescricaoColumn, "Avaliacao1PeriodoDescricao", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota2PDescricaoColumn, "Avaliacao2PeriodoDescricao", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota3PDescricaoColumn, "Avaliacao3PeriodoDescricao", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota1PPositivaColumn, "Avaliacao1PeriodoPositiva", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota2PPositivaColumn, "Avaliacao2PeriodoPositiva", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Nota3PPositivaColumn, "Avaliacao3PeriodoPositiva", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Fk_Alinea1PeriodoColumn, "Fk_Alinea1Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Fk_Alinea2PeriodoColumn, "Fk_Alinea2Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNota.Fk_Alinea3PeriodoColumn, "Fk_Alinea3Periodo", AggregateFunction.GroupBy), _
                   New Aggregate(CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn, "Fk_TipoDisciplina", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_CifColumn, "CIF", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_1_1Column, "Exam1Fase1", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.NotaCFColumn, "Final", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_CfdColumn, "CFD", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_2Column, "Exam2Fase1", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Fk_AvaliacaoColumn, "IDAval", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_CE1_ExternoColumn, "Exam1Fase1Externo", AggregateFunction.GroupBy), _
                   New Aggregate(LinhaMatriculaNotasSecundario.Nota_CE2_ExternoColumn, "Exam2Fase1Externo", AggregateFunction.GroupBy), _
                   New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula", AggregateFunction.GroupBy) _
                 ).From(LinhaMatricula.Schema) _
               .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
               .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
               .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
               .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
               .LeftOuterJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn) _
               .BuildSqlStatement()

        'O HAVING
        sqlQuery &= " HAVING " & LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula" _
        & " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5" _
        & " AND " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @fkTurma " _
        & " ORDER BY " & MatrizCurricular.Columns.Ordem

        ' Runs the assembled text against the Basico provider with both named parameters bound.
        Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico,
                                    sqlQuery,
                                    Parameter("pkMatricula", pkMatricula),
                                    Parameter("fkTurma", fkTurma))

        ' Applied once to dt before any of its columns are read below.
        dt.UnNullify()

        'tenho que ir buscar as disciplinas adicionadas ao currículo do aluno
        Dim dtDisciplinasAdicionadas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, _
                                                                              DALENSINOBASICO.Tables.AdicaoCurriculoAluno & ".*", _
                                                                              DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " FkAluno", _
                                                                              DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " FkSituacaoDaMatricula") _
                                                    .From(DALENSINOBASICO.Disciplina.Schema) _
                                                    .InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn) _
                                                    .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                                                    .Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                                    .ExecuteDataSet().Tables(0)

        'Ir buscar o curso da turma
        Dim fkCursoTurma As Integer = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso) _
                                   .From(DALENSINOBASICO.Turma.Schema) _
                                   .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                   .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                   .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(fkTurma) _
                                   .ExecuteDataSet().Tables(0)(0)(0)


        ' fkCursoTurma above is the first column of the first row of a DISTINCT course query over
        ' the class's curricular offers. A class with no offer yields an empty table and that
        ' indexing throws, and with several courses only the first one returned is used.
        Dim helper = New SecundarioService()

        ' The class's course id is translated by SecundarioService.DaIdCursoOficial, and the first
        ' loop compares the result with Fk_Curso on the plan's grade records before falling back
        ' to ID_CURSO_OFICIAL_SECUNDARIO.
        Dim idCursoTurmaOficial As Integer = helper.DaIdCursoOficial(fkCursoTurma)


        'Ir buscar o plano escolhido
        Dim habilitacoesSecundario = DALIDENT.DB.Select() _
                       .From(DALIDENT.HabilitacoesSecundario.Schema) _
                       .Where(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                       .And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkAluno) _
                       .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()

        ' habilitacoesSecundario is the student's plan with a non-zero Activo flag, read with
        ' ExecuteSingle. When none exists it is Nothing, and both loops then leave the prior-year
        ' grades empty and the plan key at 0. lista collects the DTOs from both loops in the order
        ' they are added.
        Dim lista As New List(Of DTOMatriculaAlunosSecundario)
        'Ir buscar os nomes correspondentes a todos os tipos de frequencia desta linha de matricula
        Dim listaSituacoes = DataTables.Distinct(Of Integer)(dt, "Fk_SituacaoMatricula")

        ' Situation ids from the added-discipline rows are appended to those of dt so
        ' SituacoesUnicas can resolve the Abreviatura for rows of both loops. The same id can
        ' appear in both lists.
        listaSituacoes.AddRange(DataTables.Distinct(Of Integer)(dtDisciplinasAdicionadas, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula))

        'Ir buscar as situações de matricula
        Dim SituacoesUnicas As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao((listaSituacoes))

        'Ir buscar as alíneas de todos os periodos
        Dim alineas As Dictionary(Of Integer, DALENSINOBASICO.TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas( _
            (DataTables.Distinct(Of Integer)(dt, "Fk_Alinea1Periodo")) _
            .Concat(DataTables.Distinct(Of Integer)(dt, "Fk_Alinea2Periodo")) _
            .Concat(DataTables.Distinct(Of Integer)(dt, "Fk_Alinea3Periodo")) _
            .Concat(DataTables.Distinct(Of Integer)(dtDisciplinasAdicionadas, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo)) _
            .Concat(DataTables.Distinct(Of Integer)(dtDisciplinasAdicionadas, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo)) _
            .Concat(DataTables.Distinct(Of Integer)(dtDisciplinasAdicionadas, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo)) _
            .ToList())

        ' alineas above is built once from the distinct alinea ids of all three periods in both
        ' tables, concatenated into one list. faltasService is then queried three times, once per
        ' period, over the same set of lines and types.
        Dim faltasService As New FaltasService()

        ' Only lines from dt are sent to the absence queries. Added disciplines carry their
        ' absence counts in their own columns and are read in the second loop.
        Dim pkLinhasMatriculas = DataTables.Distinct(Of Integer)(dt, "Pk_LinhaMatricula").ToList()
        ' Only absence types 1, 3 and 4 are totalled. Below, types 1 and 3 are summed as
        ' unjustified and type 4 is taken as justified.
        Dim tiposFaltaSelecionados As List(Of Integer) = New List(Of Integer)(New Integer() {1, 3, 4})

        'Ir buscar as faltas de todas as linha de matricula
        Dim dtFaltasPeriodo1 As DataTable = faltasService.DaTotalFaltasLinhaMatriculaTipoFalta(datasPeriodos(0), _
                                                                                               datasPeriodos(1), _
                                                                                               pkLinhasMatriculas, _
                                                                                               tiposFaltaSelecionados)

        ' Second period, from datasPeriodos(2) to datasPeriodos(3), with the same lines and types.
        Dim dtFaltasPeriodo2 As DataTable = faltasService.DaTotalFaltasLinhaMatriculaTipoFalta(datasPeriodos(2), _
                                                                                               datasPeriodos(3), _
                                                                                               pkLinhasMatriculas, _
                                                                                               tiposFaltaSelecionados)

        ' Third period, from datasPeriodos(4) to datasPeriodos(5).
        Dim dtFaltasPeriodo3 As DataTable = faltasService.DaTotalFaltasLinhaMatriculaTipoFalta(datasPeriodos(4), _
                                                                                               datasPeriodos(5), _
                                                                                               pkLinhasMatriculas, _
                                                                                               tiposFaltaSelecionados)
        ' One DTO per grouped row of dt, in Ordem order. Each row draws on alineas,
        ' SituacoesUnicas and the three absence tables built above.
        For Each r As DataRow In dt.Rows

            ' Missing or null values fall back to DataRows.NullValue.Int, so a line that the left
            ' join left without a discipline-type mapping still produces a record.
            Dim fkTipoDisciplina = DataRows.Try(r, "Fk_TipoDisciplina", DataRows.NullValue.Int)
            Dim fkDisciplina As Integer = DataRows.Try(r, "Fk_Disciplina", DataRows.NullValue.Int)
            Dim fkGrupoOpcaoDisciplinar As Integer = DataRows.Try(r, "Fk_GrupoOpcaoDisciplinar", DataRows.NullValue.Int)

            Dim nomeDisciplina As String = DataRows.Try(r, "NomeExtenso", "")
            Dim letraTurno As String = DataRows.Try(r, "Numero", "")

            Dim fkSituacaoMatricula As Integer = DataRows.Try(r, "Fk_SituacaoMatricula", DataRows.NullValue.Int)
            ' DataSituacao falls back to 1 January 1900 when it cannot be read, and is formatted
            ' as a zero-padded day-month-year string for the DTO.
            Dim dataSituacao As Date = New GLOBAL_.UtilService().TryGetValue(r("DataSituacao"), New Date(1900, 1, 1))

            ' Disciplines in one of the three language option groups get a suffix: a discipline
            ' named X in the LEI group is listed as X(LEI). Any other group leaves the name
            ' unchanged.
            If (fkGrupoOpcaoDisciplinar = ID_GRUPO_OPCAO_DISCIPLINAR_LEI_INGLES_DISCIPLINA) Then
                nomeDisciplina += "(LEI)"
            ElseIf (fkGrupoOpcaoDisciplinar = ID_GRUPO_OPCAO_DISCIPLINAR_LEII_FRANCES_DISCIPLINA) Then
                nomeDisciplina += "(LEII)"
            ElseIf (fkGrupoOpcaoDisciplinar = ID_GRUPO_OPCAO_DISCIPLINAR_LEIII_ESPANHOL_DISCIPLINA) Then
                nomeDisciplina += "(LEIII)"
            End If

            ' These ids must be keys of alineas, because the period lookups further down index the
            ' dictionary without the ContainsKey check used in the second loop.
            Dim FkAlinea1Periodo As Integer = DataRows.Try(r, "Fk_Alinea1Periodo", DataRows.NullValue.Int)
            Dim FkAlinea2Periodo As Integer = DataRows.Try(r, "Fk_Alinea2Periodo", DataRows.NullValue.Int)
            Dim FkAlinea3Periodo As Integer = DataRows.Try(r, "Fk_Alinea3Periodo", DataRows.NullValue.Int)

            'Ir buscar a linha da matricula
            Dim pkLinhaMatricula As Integer = DataRows.Try(r, "Pk_LinhaMatricula", DataRows.NullValue.Int)
            ' Fk_SituacaoDaMatricula comes from the enrolment joined to every line, and all rows
            ' share the same pkMatricula, so it holds one value across dt.
            Dim fkSituacaoDaMatricula As Integer = DataRows.Try(r, "Fk_SituacaoDaMatricula", DataRows.NullValue.Int)


#Region "Ensino Secundário"

            'Ir buscar os dados destas tabelas
            Dim CIF As Integer = DataRows.Try(r, "CIF", DataRows.NullValue.Int)
            ' Exam marks come from the secondary marks table reached through the left joins, so a
            ' line without marks yields the null default in each of these.
            Dim exame1Fase1 As Integer = DataRows.Try(r, "Exam1Fase1", DataRows.NullValue.Int)
            Dim exame2Fase1 As Integer = DataRows.Try(r, "Exam2Fase1", DataRows.NullValue.Int)
            Dim exam1Fase1Externo As Integer = DataRows.Try(r, "Exam1Fase1Externo", DataRows.NullValue.Int)
            Dim exam2Fase1Externo As Integer = DataRows.Try(r, "Exam2Fase1Externo", DataRows.NullValue.Int)
            ' Final and CFD are kept as text and default to an empty string.
            Dim Final As String = DataRows.Try(r, "Final", "")
            Dim CFD As String = DataRows.Try(r, "CFD", "")

            Dim IDAval As Integer = DataRows.Try(r, "IDAval", DataRows.NullValue.Int)
            Dim avaliacao As String = ""
            ' IDAval values 1 to 5 map to a short code. Any other value, including the null
            ' default, leaves avaliacao empty.
            Select Case IDAval
                Case 1
                    avaliacao = "P"
                Case 2
                    avaliacao = "NP"
                Case 3
                    avaliacao = "A"
                Case 4
                    avaliacao = "NA"
                Case 5
                    avaliacao = "AE"
            End Select

            ' These prior-year values stay empty, and pkHabilitacoesSecundario stays 0, unless the
            ' student's plan holds a grade record for this discipline.
            Dim Ano10 As String = ""
            Dim Ano11 As String = ""
            Dim Ano12 As String = ""
            Dim exam_fase2 As String = ""
            Dim Final_Total As String = ""
            Dim pkHabilitacoesSecundario = 0


            If (Not habilitacoesSecundario Is Nothing) Then
                pkHabilitacoesSecundario = habilitacoesSecundario.Pk_HabilitacoesSecundario
                ' The plan's grade records are queried with the same filter for every row of dt
                ' and then searched in memory.
                Dim habilitacoesSecundarioNota = New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                     .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, pkHabilitacoesSecundario) _
                     .Load() _
                     .GetList()


                ' The first search needs both the discipline and the class's official course, so a
                ' grade recorded under another course is not taken here.
                Dim comPk = habilitacoesSecundarioNota.Find(Function(reg)
                                                                Return reg.Fk_Disciplina = fkDisciplina And reg.Fk_Curso = idCursoTurmaOficial
                                                            End Function)

                If (Not comPk Is Nothing) Then
                    'vale tudo
                    Ano10 = comPk.Nota10Ano
                    Ano11 = comPk.Nota11Ano
                    Ano12 = comPk.Nota12Ano
                    exam_fase2 = comPk.NotaExame
                    Final_Total = comPk.NotaFinal
                    'ok, não deu para partirmos logo para o que interessava.
                Else
                    'vamos ver se calha ser da situação especial ou do reingresso.
                    Dim semPk = habilitacoesSecundarioNota.Find(Function(reg)
                                                                    ' As a fallback, the search looks for the same
                                                                    ' discipline recorded under
                                                                    ' ID_CURSO_OFICIAL_SECUNDARIO. When neither search
                                                                    ' finds a record, the five values stay empty.
                                                                    Return reg.Fk_Disciplina = fkDisciplina And reg.Fk_Curso = ID_CURSO_OFICIAL_SECUNDARIO
                                                                End Function)

                    If (Not semPk Is Nothing) Then
                        'vale tudo
                        Ano10 = semPk.Nota10Ano
                        Ano11 = semPk.Nota11Ano
                        Ano12 = semPk.Nota12Ano
                        exam_fase2 = semPk.NotaExame
                        Final_Total = semPk.NotaFinal
                    End If
                End If

            End If


#End Region

            'Ir buscar as avaliações por período
            Dim Avaliacao1PeriodoInt As String = alineas(FkAlinea1Periodo).Valor
            ' Each period yields two strings from its alinea. The short one starts as Valor and is
            ' replaced by the raw period mark when that column is not empty, while the long one is
            ' always Valor, a dash and Descricao. With Valor 3, Descricao D and a stored mark of
            ' 4, the short value is 4 and the long one is 3 - D.
            Dim Avaliacao1Periodo As String = alineas(FkAlinea1Periodo).Valor & " - " & alineas(FkAlinea1Periodo).Descricao
            If (DataRows.Try(r, "Avaliacao1Periodo") <> "") Then
                Avaliacao1PeriodoInt = DataRows.Try(r, "Avaliacao1Periodo")
            End If
            Dim Avaliacao2PeriodoInt As String = alineas(FkAlinea2Periodo).Valor
            Dim Avaliacao2Periodo As String = alineas(FkAlinea2Periodo).Valor & " - " & alineas(FkAlinea2Periodo).Descricao
            If (DataRows.Try(r, "Avaliacao2Periodo") <> "") Then
                Avaliacao2PeriodoInt = DataRows.Try(r, "Avaliacao2Periodo")
            End If
            Dim Avaliacao3PeriodoInt As String = alineas(FkAlinea3Periodo).Valor
            Dim Avaliacao3Periodo As String = alineas(FkAlinea3Periodo).Valor & " - " & alineas(FkAlinea3Periodo).Descricao
            If (DataRows.Try(r, "Avaliacao3Periodo") <> "") Then
                Avaliacao3PeriodoInt = DataRows.Try(r, "Avaliacao3Periodo")
            End If


            'ir buscar as faltas de cada periodo
            Dim faltasJustificadas1Periodo = 0
            Dim faltasInjustificadas1Periodo = 0
            Dim faltasJustificadas2Periodo = 0
            Dim faltasInjustificadas2Periodo = 0
            Dim faltasJustificadas3Periodo = 0
            Dim faltasInjustificadas3Periodo = 0

            ' Builds DataTable.Select filters for one line and one absence type by inserting the
            ' integers directly. For pkLinhaMatricula 42 and type 3 the filter is
            ' Fk_LinhaMatricula = 42 AND Fk_TipoFalta = 3.
            Dim templateQueryFaltas As String = "Fk_LinhaMatricula = {0} AND Fk_TipoFalta = {1}"
            Dim queryFaltasAtraso1 As String = String.Format(templateQueryFaltas, pkLinhaMatricula, 1)
            Dim queryFaltasAusencia As String = String.Format(templateQueryFaltas, pkLinhaMatricula, 3)
            Dim queryFaltasAusenciaISencao As String = String.Format(templateQueryFaltas, pkLinhaMatricula, 4)

            ' In each period the type 1 sum is assigned first and the type 3 sum is added to it,
            ' so this order must be kept or the type 3 total would be overwritten. Rows of 2 (type
            ' 1), 5 (type 3) and 1 (type 4) give 7 unjustified and 1 justified. A type with no
            ' rows leaves its count at 0.
            Dim rowsFaltasP1 As DataRow() = dtFaltasPeriodo1.Select(queryFaltasAtraso1)
            If rowsFaltasP1.Length > 0 Then
                ' Several rows for the same line and type are summed, and an unreadable Faltas
                ' value counts as 0.
                faltasInjustificadas1Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If

            rowsFaltasP1 = dtFaltasPeriodo1.Select(queryFaltasAusencia)
            If rowsFaltasP1.Length > 0 Then
                faltasInjustificadas1Periodo += rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If

            rowsFaltasP1 = dtFaltasPeriodo1.Select(queryFaltasAusenciaISencao)
            If rowsFaltasP1.Length > 0 Then
                faltasJustificadas1Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If


            ' The second period repeats the same three filters on dtFaltasPeriodo2, reusing
            ' rowsFaltasP1 as scratch.
            rowsFaltasP1 = dtFaltasPeriodo2.Select(queryFaltasAtraso1)
            If rowsFaltasP1.Length > 0 Then
                faltasInjustificadas2Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If


            rowsFaltasP1 = dtFaltasPeriodo2.Select(queryFaltasAusencia)
            If rowsFaltasP1.Length > 0 Then
                faltasInjustificadas2Periodo += rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If

            rowsFaltasP1 = dtFaltasPeriodo2.Select(queryFaltasAusenciaISencao)
            If rowsFaltasP1.Length > 0 Then
                faltasJustificadas2Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If

            ' The third period repeats them on dtFaltasPeriodo3.
            rowsFaltasP1 = dtFaltasPeriodo3.Select(queryFaltasAtraso1)
            If rowsFaltasP1.Length > 0 Then
                faltasInjustificadas3Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If


            rowsFaltasP1 = dtFaltasPeriodo3.Select(queryFaltasAusencia)
            If rowsFaltasP1.Length > 0 Then
                faltasInjustificadas3Periodo += rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If


            rowsFaltasP1 = dtFaltasPeriodo3.Select(queryFaltasAusenciaISencao)
            If rowsFaltasP1.Length > 0 Then
                faltasJustificadas3Periodo = rowsFaltasP1.Sum(Function(x) DataRows.Try(x, "Faltas", 0))
            End If

            ' Arguments are positional and must follow the DTO constructor's order.
            ' SituacoesUnicas is indexed without a check, which relies on listaSituacoes having
            ' been built from this same column of dt.
            lista.Add(New DTOMatriculaAlunosSecundario(pkHabilitacoesSecundario, _
                                           fkAluno, _
                                           fkDisciplina, _
                                           nomeDisciplina, _
                                           Ano10, _
                                           Ano11, _
                                           Ano12, _
                                           exam_fase2, _
                                           Final_Total, _
                                           letraTurno, _
                                           SituacoesUnicas(fkSituacaoMatricula).Abreviatura, _
                                           dataSituacao.To_ddmmyyyy_ZeroPadded(), _
                                           faltasJustificadas1Periodo, _
                                           faltasInjustificadas1Periodo, _
                                           Avaliacao1PeriodoInt, _
                                           faltasJustificadas2Periodo, _
                                           faltasInjustificadas2Periodo, _
                                           Avaliacao2PeriodoInt, _
                                           faltasJustificadas3Periodo, _
                                           faltasInjustificadas3Periodo, _
                                           Avaliacao3PeriodoInt, _
                                           CIF, exame1Fase1, exame2Fase1, Final, CFD, avaliacao, fkSituacaoDaMatricula, _
                                           Avaliacao1Periodo, Avaliacao2Periodo, Avaliacao3Periodo,
                                           fkTipoDisciplina, fkGrupoOpcaoDisciplinar, pkLinhaMatricula, _
                                           exam1Fase1Externo, exam2Fase1Externo _
                                           ))
        Next

        ' One UtilService instance serves the whole second loop.
        Dim util As New GLOBAL_.UtilService()

        ' Added disciplines are not part of the class query. They take their marks, alíneas,
        ' situation and absence counts from their own AdicaoCurriculoAluno columns and are
        ' appended after every row of dt.
        For Each r As DataRow In dtDisciplinasAdicionadas.Rows
            Dim fkDisciplina As Integer

            Dim FkAlinea1Periodo As Integer
            Dim FkAlinea2Periodo As Integer
            Dim FkAlinea3Periodo As Integer

            Dim Avaliacao1Periodo As String = "0"
            Dim Avaliacao2Periodo As String = "0"
            Dim Avaliacao3Periodo As String = "0"
            Dim Avaliacao1PeriodoPositiva As Boolean = False
            Dim Avaliacao1PeriodoDescricao As String = "0"
            Dim Avaliacao2PeriodoDescricao As String = "0"
            Dim Avaliacao3PeriodoDescricao As String = "0"

            ' DataSituacao is read as text with an empty default. It is reformatted only when
            ' IsDate accepts it; otherwise the raw text, possibly empty, goes to the DTO.
            Dim dataSituacao As String = util.TryGetValue(Of String)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.DataSituacao), "")


            If IsDate(dataSituacao) Then
                dataSituacao = CDate(dataSituacao).To_ddmmyyyy_ZeroPadded()
            End If

            ' CInt expects Fk_Disciplina to hold a value. It is used to match the plan's grade
            ' records below.
            fkDisciplina = CInt(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina))

            ' Period marks are taken as stored, with no alinea Valor substitution as in the first
            ' loop.
            Avaliacao1Periodo = DataRows.Try(r, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1P)
            Avaliacao2Periodo = DataRows.Try(r, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2P)
            Avaliacao3Periodo = DataRows.Try(r, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3P)
            Avaliacao1PeriodoPositiva = DataRows.Try(Of Boolean)(r, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PPositiva, False)
            FkAlinea1Periodo = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo), 0)
            FkAlinea2Periodo = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo), 0)
            FkAlinea3Periodo = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo), 0)


            If (FkAlinea1Periodo <> 0) And ((alineas.ContainsKey(FkAlinea1Periodo))) Then
                Avaliacao1PeriodoDescricao = alineas(FkAlinea1Periodo).Valor
            End If

            If (FkAlinea2Periodo <> 0) And ((alineas.ContainsKey(FkAlinea2Periodo))) Then
                Avaliacao2PeriodoDescricao = alineas(FkAlinea2Periodo).Valor
            End If

            If (FkAlinea3Periodo <> 0) And ((alineas.ContainsKey(FkAlinea3Periodo))) Then
                Avaliacao3PeriodoDescricao = alineas(FkAlinea3Periodo).Valor
            End If


            ' Absence counts come straight from the row, 0 when unreadable, instead of from the
            ' period tables, since these disciplines have no line in pkLinhasMatriculas.
            Dim faltasJustificadas1Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo), 0)
            Dim faltasInjustificadas1Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo), 0)
            Dim faltasJustificadas2Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo), 0)
            Dim faltasInjustificadas2Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo), 0)
            Dim faltasJustificadas3Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo), 0)
            Dim faltasInjustificadas3Periodo As Integer = util.TryGetValue(Of Integer)(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo), 0)


            Dim Ano10 As String = ""
            Dim Ano11 As String = ""
            Dim Ano12 As String = ""
            Dim exam_fase2 As String = ""
            Dim Final_Total As String = ""
            Dim pkHabilitacoesSecundario = 0


            If (Not habilitacoesSecundario Is Nothing) Then
                pkHabilitacoesSecundario = habilitacoesSecundario.Pk_HabilitacoesSecundario
                Dim habilitacoesSecundarioNota = New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                     .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, pkHabilitacoesSecundario) _
                     .Load() _
                     .GetList()

                ' Unlike the first loop, the match uses the discipline alone, with no course
                ' condition and no fallback search.
                Dim comPk = habilitacoesSecundarioNota.Find(Function(reg)
                                                                Return reg.Fk_Disciplina = fkDisciplina
                                                            End Function)

                If (Not comPk Is Nothing) Then
                    'vale tudo
                    Ano10 = comPk.Nota10Ano
                    Ano11 = comPk.Nota11Ano
                    Ano12 = comPk.Nota12Ano
                    exam_fase2 = comPk.NotaExame
                    Final_Total = comPk.NotaFinal
                End If

            End If

            ' Same 1 to 5 mapping as in the first loop, with 0 as the default when the column
            ' cannot be read.
            Dim fk_Avaliacao As Integer = DataRows.Try(r, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Avaliacao, 0)
            Dim avaliacaoStr As String = ""
            Select Case fk_Avaliacao
                Case 1
                    avaliacaoStr = "P"
                Case 2
                    avaliacaoStr = "NP"
                Case 3
                    avaliacaoStr = "A"
                Case 4
                    avaliacaoStr = "NA"
                Case 5
                    avaliacaoStr = "AE"
            End Select

            ' The first slot receives the addition's own key where the first loop passes the plan
            ' key, and the turn is fixed at 1. CIF, exam marks, Final, CFD, the descriptive period
            ' texts, discipline type, option group and line key are 0 or empty because the
            ' addition row carries none of them. The situation Abreviatura resolves because the
            ' AddRange above put these ids into SituacoesUnicas.
            lista.Add(New DTOMatriculaAlunosSecundario(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno), _
                           fkAluno, _
                           r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Disciplina), _
                           r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso), _
                           Ano10, _
                           Ano11, _
                           Ano12, _
                           exam_fase2, _
                           Final_Total, _
                           "1", _
                           SituacoesUnicas(r(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula)).Abreviatura, _
                           dataSituacao, _
                           faltasJustificadas1Periodo, faltasInjustificadas1Periodo, _
                           Avaliacao1Periodo, _
                           faltasJustificadas2Periodo, faltasInjustificadas2Periodo, _
                           Avaliacao2Periodo, _
                           faltasJustificadas3Periodo, faltasInjustificadas3Periodo, _
                           Avaliacao3Periodo, _
                           0, 0, 0, "", "", avaliacaoStr, DataRows.Try(r, "FkSituacaoDaMatricula", DataRows.NullValue.Int), _
                           "", "", "", _
                           0, 0, _
                           0, _
                           0, 0 _
                           ))
        Next

        ' The result lists the class's disciplines in Ordem order, followed by the added
        ' disciplines in query order. It is empty only when neither query returns rows.
        Return lista
    End Function

#End Region

End Class
End Namespace
