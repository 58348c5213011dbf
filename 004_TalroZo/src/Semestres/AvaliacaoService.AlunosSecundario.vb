' Builds the per-student grade and absence records for one class and one subject at the secondary
' level. GetAlunosSecundario first calls Secundario_GetDatatableAlunosParaAvaliacoes to get the
' enrolment lines for that class, subject and option group. It then builds lookups of student
' identity and enrolment situation from that table, and loads the exam grades for the class. Each
' row is merged with those lookups into one DTOAlunoNotasFaltasDisciplina. Only the row table is
' read from the database per row; the identity, situation and exam data are each fetched once and
' then looked up in memory.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALAVALIACOES
Imports InovarDal.DALGLOBAL
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports SubSonic
Imports i9.Services.CredentialManager
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Namespace Semestres
    Partial Public Class AvaliacaoService

#Region "Secundario"

        ''' <summary>
        ''' Returns one DTO per row of the query table, in the table's row order. It returns an
        ''' empty list when the class has no matching enrolment lines.
        ''' </summary>
        Private Shared Function GetAlunosSecundario(pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer) As List(Of DTOAlunoNotasFaltasDisciplina)
            Dim RESULT As New List(Of DTOAlunoNotasFaltasDisciplina)

            ' Rows are restricted to the class, subject and option group, and exclude line
            ' situation 5. They are also limited to the given shift offers when any positive ids
            ' are passed.
            Dim dt = Secundario_GetDatatableAlunosParaAvaliacoes(pkTurma, pkDisciplina, pksOfertaTurno, pkGrupoOpcaoDisciplinar)

            'ident aluno
            Dim cacheAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))

            'situação matricula
            Dim cacheSit = EnsinoBasico.UtilService.HashSituacao((From i As Integer In dt.Distinct("Fk_SituacaoMatricula") Select i).Concat(From i As Integer In dt.Distinct("Fk_SituacaoDaMatricula") Select i))

            'NOTAS DO EXAME A CINF
            Dim DataNotaExame As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & RegistoExame.Fk_AlunoColumn.QualifiedName & " Fk_Aluno", ' 0
                                              RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame", ' 1
                                              RegistoExame.Columns.AlunoExterno & " Externo", '2
                                              RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase" '3
                                             ).From(RegistoExame.Schema).
                InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
                And(RegistoExame.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                And(RegistoExame.Columns.Fk_NivelEnsino).In(dt.Distinct("Fk_NivelEnsino")).
                And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                ExecuteDataSet.Tables(0)

            Dim srvExame As New EnsinoBasico.ExamesService

            ' The Fk_Aluno value of each row is the key into cacheAluno and into the exam table
            ' filter further down.
            For Each dr As DataRow In dt.Rows
                Dim numeroProcesso As Integer = 0
                Dim nomeAluno As String = ""
                ' A student missing from the identity cache still gets a DTO, with process number
                ' 0 and an empty name.
                If cacheAluno.ContainsKey(dr.Try("Fk_Aluno", 0)) Then
                    Dim ident = cacheAluno(dr.Try("Fk_Aluno", 0))
                    numeroProcesso = ident.NumeroProcesso
                    nomeAluno = ident.Nome
                End If

                Dim idMatricula As Integer = dr.Try("FK_Matricula", 0)

                ' The enrolment situation and the line situation both default to 1 when the column
                ' cannot be read.
                Dim idSituacaoDaMatricula As Integer = dr.Try("Fk_SituacaoDaMatricula", 1)
                Dim situacao = GetAbreviaturaEDescricaoSituacao(idSituacaoDaMatricula, cacheSit)

                Dim idSituacao As Integer = dr.Try("Fk_SituacaoMatricula", 1)
                ' 1900-01-01 marks a missing date; the DTO turns that year into an empty string
                ' further down.
                Dim dataSituacao = dr.Try(Of Date)("DataSituacao", New Date(1900, 1, 1))

                Dim situacaoMatricula = GetAbreviaturaEDescricaoSituacao(idSituacao, cacheSit)

                ' Enrolment situation 3 overrides the line situation. For example, line situation
                ' 1 with enrolment situation 3 gives the name suffix " (TR)" and idSituacao 3.
                ' Because idSituacao is no longer 1, the enrolment date does not replace the
                ' situation date in the next step.
                If idSituacaoDaMatricula = 3 Then
                    nomeAluno &= " (TR)"
                    idSituacao = 3
                    situacaoMatricula = GetAbreviaturaEDescricaoSituacao(idSituacao, cacheSit)
                End If

                ' For line situation 1 the displayed date is the enrolment date rather than the
                ' situation date.
                If idSituacao = 1 Then
                    dataSituacao = dr.Try(Of Date)("DataMatricula", New Date(1900, 1, 1))
                End If

                Dim notaFinal As String = dr.Try("ClassificacaoFinal")


                ' These grade columns default to 0. The two exam values reach the DTO through
                ' CStr, so a missing value arrives as "0" rather than an empty string.
                Dim CIF = dr.Try("CIF", 0)
                Dim exame1F = dr.Try("Exame1F", 0)
                Dim exame2F = dr.Try("Exame2F", 0)

                Dim ee As String = ""
                Dim ee2 As String = ""
                Dim externo As Boolean = False

                ' The exam table came from one query made before the loop. That query covers
                ' students whose enrolment in this class has situation 1 or 6, for this subject
                ' and for the teaching levels present in dt. Only the first matching row is used
                ' when a student has several distinct exam rows. A student with no exam row keeps
                ' empty exam grades and externo False.
                Dim actualNotas = DataNotaExame.Select("Fk_Aluno = " & dr.Try("Fk_Aluno", 0) & "")
                If actualNotas.Count > 0 Then
                    ee = actualNotas(0).Try("Fk_NotaExame")
                    ee2 = actualNotas(0).Try("NotaExame2Fase")
                    externo = actualNotas(0).Try("Externo", False)
                End If

                Dim pkTurmaAluno = dr.Try("Pk_Turma", 0)

                ' NumeroOrdem is the order number within the class named on the enrolment. That
                ' class can differ from pkTurma when the subject offer belongs to another class.
                Dim numeroOrdemTurma As Integer = dr.Try("NumeroOrdem", 0)

                ' Students enrolled in a different class get an order number resolved by
                ' GetOrdemTurmaExtraSecundario. That call receives the requested class, the
                ' enrolment and the enrolment's own number.
                If pkTurma <> pkTurmaAluno Then
                    numeroOrdemTurma = GetOrdemTurmaExtraSecundario(pkTurma, idMatricula, numeroOrdemTurma)
                End If

                Dim pkTipoAvaliacao As Integer = dr.Try("Fk_TipoAvaliacao", 0)

                ' For both the line situation and the enrolment situation, Item2 of the tuple is
                ' passed before Item1. Keep this order if the constructor or
                ' GetAbreviaturaEDescricaoSituacao changes.
                Dim dto As New DTOAlunoNotasFaltasDisciplina(pkDisciplina, pkGrupoOpcaoDisciplinar, idTipoDisciplina,
                              dr.Try("Fk_Aluno", 0), idMatricula, dr.Try("Pk_LinhaMatricula", 0),
                              dr.Try(Of Boolean)("TransitaAno", False), dr.Try(Of Boolean)("PIEF", False),
                              dr.Try(Of Boolean)("NEE", False), dr.Try(Of Boolean)("CEI", False),
                              dr.Try(Of Boolean)("CurriculoAlternativo", False),
                              pkTipoAvaliacao, dr.Try("FK_Nivel", 0), idSituacao, situacaoMatricula.Item2, situacaoMatricula.Item1, idSituacaoDaMatricula, situacao.Item2, situacao.Item1, CStr(exame1F), CStr(exame2F), externo, False)
                dto.NotaFinal = notaFinal
                dto.NotaCIF = CIF
                ' A date whose year is 1900 becomes an empty string; any other date is written
                ' zero-padded as day, month, year.
                dto.Data = If(dataSituacao.Year = 1900, "", dataSituacao.To_ddmmyyyy_ZeroPadded)
                dto.Ordem = numeroOrdemTurma
                dto.Processo = numeroProcesso
                dto.Aluno = nomeAluno

                RESULT.Add(dto)

            Next

            Return RESULT

        End Function
        ''' <summary>
        ''' Every selected column is grouped, so the query returns distinct combinations of
        ''' enrolment line, enrolment, grades and evaluation type. The inner join to
        ''' DistribuicaoCurricular can give more than one row per enrolment line when several
        ''' evaluation types exist for the same curricular matrix entry. The left joins keep lines
        ''' that have no grade records, and their grade columns come back null.
        ''' </summary>
        Private Shared Function Secundario_GetDatatableAlunosParaAvaliacoes(pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkGrupoOpcaoDisciplinar As Integer) As DataTable

            ' Zero and negative shift offer ids are ignored. If none remain, no shift filter is
            ' added and every shift offer of the class is included.
            Dim _pksOfertaTurno = (From x In pksOfertaTurno Where x > 0)

            ' The filters are appended as a HAVING clause after the generated statement. This is
            ' valid because each filtered column (class, subject, option group, line situation,
            ' shift offer) is also one of the grouped columns. Removing any of them from the
            ' select would make the HAVING invalid.
            Dim sql = DALENSINOBASICO.DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy), '0
                             New Aggregate(LinhaMatricula.TransitaAnoColumn, "TransitaAno", AggregateFunction.GroupBy), '1
                             New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy), '2
                             New Aggregate(LinhaMatricula.Fk_OfertaTurnoColumn, "Fk_OfertaTurno", AggregateFunction.GroupBy), '3
                             New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy), '4
                             New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy), '5
                             New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy), '6
                             New Aggregate(MatrizCurricular.OrdemColumn, AggregateFunction.GroupBy), '7
                             New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy), '8
                             New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy), '9
                             New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy), '10
                             New Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy), '11
                             New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula", AggregateFunction.GroupBy), '12
                             New Aggregate(Matricula.Fk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy), '13
                             New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy), '14
                             New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), '15
                             New Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", AggregateFunction.GroupBy), '16
                             New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.GroupBy), '17
                             New Aggregate(Matricula.CeiColumn, "CEI", AggregateFunction.GroupBy), '18
                             New Aggregate(Matricula.AlunoPIEFColumn, "PIEF", AggregateFunction.GroupBy), '19
                             New Aggregate(Matricula.AlunoComNEEColumn, "NEE", AggregateFunction.GroupBy), '20
                             New Aggregate(Matricula.CurriculoAlternativoColumn, "CurriculoAlternativo", AggregateFunction.GroupBy), '21
                             New Aggregate(Matricula.Fk_NivelColumn, "FK_Nivel", AggregateFunction.GroupBy), '22
                             New Aggregate(Curso.Fk_NivelEnsinoColumn, "Fk_NivelEnsino", AggregateFunction.GroupBy), '23
                             New Aggregate(LinhaMatriculaNotasSecundario.Nota_CifColumn, "CIF", AggregateFunction.GroupBy), '24
                             New Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_1_1Column, "Exame1F", AggregateFunction.GroupBy), '25
                             New Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_2Column, "Exame2F", AggregateFunction.GroupBy), '26
                             New Aggregate(LinhaMatriculaNotasSecundario.NotaCFColumn, "ClassificacaoFinal", AggregateFunction.GroupBy), '27
                             New Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_TurmaOfertaCurricular", AggregateFunction.GroupBy), '28
                             New Aggregate(DistribuicaoCurricular.Fk_TipoAvaliacaoColumn, "Fk_TipoAvaliacao", AggregateFunction.GroupBy) '29
                            ).From(LinhaMatricula.Schema).
                                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                                    InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                                    InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                                    LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
                                                    LeftOuterJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn).
                                                    BuildSqlStatement & " HAVING " &
                                                    OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " &
                                                    MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " &
                                                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar AND " &
                                                    LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

            ' The shift ids are written into the SQL text through BuildIN rather than as
            ' parameters. For example, input {0, 12, 15} filters on offers 12 and 15 only, while
            ' input {0} adds no filter.
            If _pksOfertaTurno.Count > 0 Then sql &= " AND " & LinhaMatricula.Columns.Fk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(_pksOfertaTurno, "")

            ' Only the class, subject and option group values are bound as named parameters,
            ' matching the @ names in the HAVING clause. The query runs against the Basico
            ' provider connection.
            Dim dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                    sql,
                    Parameter("pkTurma", pkTurma),
                    Parameter("pkDisciplina", pkDisciplina),
                    Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar))

            ' UnNullify("") is applied before the table is returned, so callers read the table
            ' after this step rather than the raw query result.
            dt.UnNullify("")

            Return dt

        End Function

#End Region


    End Class
End Namespace
