' Reads enrolment data for one class or set of enrolments by joining Matricula, LinhaMatricula,
' OfertaTurno, OfertaCurricular and MatrizCurricular, and tells whether students repeat a level or
' year. Some methods build queries with the SubSonic fluent builder and run them directly. Others
' turn the builder output into a SQL string, append their own joins and WHERE text, and run it
' through SQL.Q with named parameters. The methods share no state and can be called in any order.
' DaListaAlunosDaTurmaEDisciplina is the largest: it runs one query, then reads the students'
' identities and the situation labels in bulk, and builds one DTO per enrolment from the resulting
' rows.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal.DALDOC
Imports InovarDal
Imports InovarDal.DALMISI
Imports System.Data.DataRowExtensions
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports System.Runtime.CompilerServices
Imports InovarDal.SEA
Imports InovarDal.DALEXAME
Imports System.ServiceModel


Namespace EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' Returns Pk_Matricula to Fk_Aluno for the enrolments in situations 1, 6 or 8 that reach
        ''' this class through any offer line. The class is matched on OfertaCurricular.Fk_Turma,
        ''' not on Matricula's own class column.
        ''' </summary>
        Public Function Get_PKsMatriculaEAlunoDaTurma_Matriculados(pkTurma As Integer) As Dictionary(Of Integer, Integer)

            ' Every selected column comes from Matricula, so DISTINCT collapses the several
            ' LinhaMatricula rows of one enrolment into one row. NumeroOrdemTurma is selected
            ' because SQL Server requires ORDER BY columns to appear in the select list when
            ' DISTINCT is used.
            Dim dt = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " Pk_Matricula", Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.NumeroOrdemTurma) _
                     .From(Matricula.Schema) _
                     .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                     .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                     .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                     .And(Matricula.Columns.Fk_SituacaoDaMatricula).[In]({1, 6, 8}) _
                     .OrderAsc(Matricula.Columns.NumeroOrdemTurma) _
                     .ExecuteDataSet.Tables(0)

            Return dt.ToDictionary(Of Integer, Integer)("Pk_Matricula", "Fk_Aluno")


        End Function

        Public Function Get_PKsMatriculaEAlunoDaTurma(pkTurma As Integer) As Dictionary(Of Integer, Integer)

            Dim [sELECT] As String = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " Pk_Matricula", Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.NumeroOrdemTurma) _
                     .From(Matricula.Schema) _
                     .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                     .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                     .BuildSqlStatement & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma" & " ORDER BY " & Matricula.Columns.NumeroOrdemTurma
            Dim S = New GLOBAL_.UtilService()

            ' The Using block disposes the DataTable once the dictionary has been copied out of
            ' it.
            Using dt = SQL.Q(SubsonicProviderHelpers.Basico, [sELECT], SQL.Parameter("pkTurma", pkTurma))
                Return dt.ToDictionary(Of Integer, Integer)("Pk_Matricula", "Fk_Aluno")
            End Using


        End Function

        ''' <summary>
        ''' Maps each shift offer's Numero to its primary key for one curricular offer, so callers
        ''' can look up a shift id by its number.
        ''' </summary>
        Public Function DaListaFksOfertaTurno(pkOfertaCurricular As Integer) As Dictionary(Of Integer, Integer)

            Dim query = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno & " PK", OfertaTurno.Columns.Numero & " Numero") _
                            .From(OfertaTurno.Schema) _
                            .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular)

            Using dt = query.ExecuteDataSet.Tables(0)
                Return dt.ToDictionary(Of Integer, Integer)("Numero", "PK")
            End Using

        End Function

        ''' <summary>
        ''' Builds one DTOAlunoDaTurmaEDisciplina per enrolment that has a line in an offer of this
        ''' class for this discipline. The lines can be limited to the given shift offers, and lines
        ''' in situation 5 can be dropped. The situation labels, dates and order number come from
        ''' the enrolment row, its line, or a secondary-class numbering record.
        ''' </summary>
        Public Function DaListaAlunosDaTurmaEDisciplina(pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), excluiNF As Boolean) As List(Of DTOAlunoDaTurmaEDisciplina)

            ' Ids of zero or less are dropped. The result is a lazy query, enumerated again at
            ' Count and again in BuildIN.
            Dim lOfertas = pksOfertaTurno.Where(Function(x) x > 0)

            Dim dto As New List(Of DTOAlunoDaTurmaEDisciplina)

            Dim turma As New Turma(pkTurma)

            ' FK_TurmaNaTurma aliases the class stored on the enrolment itself. The WHERE below
            ' filters on the offer's class instead, so the two can differ for students who take
            ' this discipline in another class.
            Dim [SELECT] As String = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " Pk_Matricula", Matricula.Columns.NumeroOrdemTurma & " NumeroOrdemTurma", Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_SituacaoDaMatricula", Matricula.Columns.DataMatricula & " DataMatricula", Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula", Matricula.Columns.AlunoPIEF & " PIEF",
                                        Matricula.Columns.AlunoComNEE & " NEE",
                                        Matricula.Fk_TurmaColumn.QualifiedName & " FK_TurmaNaTurma",
                                        LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula", LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
                                        LinhaMatricula.Columns.TransitaAno & " TransitaAno",
                                        LinhaMatricula.Columns.DataSituacao & " DataSituacao",
                                        DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " Fk_TipoAvaliacao", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                       Matricula.Columns.Fk_Nivel & " Fk_Nivel", Matricula.Columns.CurriculoAlternativo & " CurriculoAlternativo", Matricula.Columns.Cei & " CEI",
                                        OfertaCurricular.Fk_TurmaColumn.QualifiedName, OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName, LinhaMatricula.Columns.Grau) _
                                        .From(Matricula.Schema) _
                                        .BuildSqlStatement
            [SELECT] &= " INNER JOIN " & Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula
            [SELECT] &= " INNER JOIN " & Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno
            [SELECT] &= " INNER JOIN " & Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular
            [SELECT] &= " INNER JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular
            [SELECT] &= " INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName
            ' Both ids are bound as parameters when SQL.Q runs. Only the optional IN list further
            ' down is spliced into the SQL text.
            [SELECT] &= " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma" & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina"

            ' With no positive shift ids, no shift filter is added, so lines from every shift of
            ' the class are returned.
            If lOfertas.Count > 0 Then
                [SELECT] &= " AND " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(lOfertas, "")
            End If

            If excluiNF Then
                [SELECT] &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"
            End If

            ' The join to DistribuicaoCurricular and the per-line join can give several rows for
            ' one enrolment. The loop below keeps only the first of them.
            Dim dt = SQL.Q(SubsonicProviderHelpers.Basico, [SELECT], SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina))

            ' Student identities are fetched in one call for all distinct students, instead of one
            ' call per row.
            Dim lPksAlunos = dt.Distinct(Matricula.Columns.Fk_Aluno)

            Dim aDic = UtilService.DaIdentAlunos(lPksAlunos)

            ' The lookup is built from both the enrolment and line situation columns, so that
            ' every code read in the loop, fkSM and fkSML alike, has a key.
            Dim hDic = UtilService.HashSituacao(dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).Concat(dt.Distinct(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula)).ToList)

            Dim util As New GLOBAL_.UtilService

            For Each r As DataRow In dt.Rows
                Dim tAluno = CInt(r.Item(DALENSINOBASICO.Matricula.Columns.Fk_Aluno))
                Dim _FKMatricula = DataRows.Try(r, Matricula.Columns.Pk_Matricula, 0)

                ' Exists scans the whole list, so the first row seen decides the line data kept
                ' for each enrolment. Later rows for it, even from other lines, are ignored.
                If dto.Exists(Function(x) x.FK_Matricula = _FKMatricula) Then
                    Continue For
                End If
                Dim iDAluno = aDic.Item(tAluno)
                ' Students whose identity has no name, or an empty one, are left out of the
                ' result.
                If util.TryGetValue(iDAluno.Nome, "") = "" Then Continue For

                ' A null situation becomes 1 before the label lookup.
                Dim fkSM = util.TryGetValue(r.Item(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula), 1)
                Dim fkSML = util.TryGetValue(r.Item(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula), 1)

                Dim STR_NF = hDic.Item(fkSM).Abreviatura
                Dim STR_NF_COMPLETA = hDic.Item(fkSM).Descricao
                Dim STR_NF_LINHAMATRICULA = hDic.Item(fkSML).Abreviatura

                ' 1900-01-01 stands for a missing date. For example, a null DataSituacao gives
                ' year 1900, which is not above 1900, so dataNF is "". A value such as 2015-03-07
                ' becomes the zero-padded day, month and year text.
                Dim dLM = DataRows.Try(r, DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao, New Date(1900, 1, 1))
                Dim dataNF = If(dLM.Year > 1900, dLM.To_ddmmyyyy_ZeroPadded, "")
                Dim numOrdemTurma = util.TryGetValue(r.Item(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma), 0)

                Dim FK_TurmaNaTurma = CType(r.Item("FK_TurmaNaTurma"), Integer)

                ' The enrolment belongs to another class, so its order number there does not
                ' apply. When a MatriculaSecundarioExtra row exists for this class and enrolment,
                ' its Numeracao is used. Otherwise NumeroOrdemTurma is kept. This runs one extra
                ' query for each such row.
                If pkTurma <> FK_TurmaNaTurma Then

                    Dim mse = DB.Select().From(MatriculaSecundarioExtra.Schema) _
                               .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                               .And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(CType(r.Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula), Integer)) _
                               .ExecuteSingle(Of MatriculaSecundarioExtra)()

                    If mse IsNot Nothing Then
                        numOrdemTurma = mse.Numeracao
                    End If

                End If
                ' In situation 3 the line label and date are replaced by the enrolment's own
                ' situation abbreviation and DataSituacaoDaMatricula, so the line shows the
                ' enrolment-level change.
                If fkSM = 3 Then

                    STR_NF_LINHAMATRICULA = hDic.Item(fkSM).Abreviatura
                    Dim dlnf = DataRows.Try(r, DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
                    dataNF = If(dlnf.Year > 1900, dlnf.To_ddmmyyyy_ZeroPadded, "")
                End If

                Dim DATA_DEVOL_CC As String = ""
                ' This test uses <> 1900 rather than > 1900, so any enrolment situation date not
                ' in year 1900 is formatted into DATA_DEVOL_CC.
                If DataRows.Try(r, Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1)).Year <> 1900 Then
                    DATA_DEVOL_CC = DataRows.Try(r, Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                ' Arguments are positional and must follow the DTO constructor's parameter order.
                ' DataSituacaoDaMatricula is passed twice: once as formatted text and once as a
                ' raw date with 1900-01-01 as the default.
                dto.Add(New DTOAlunoDaTurmaEDisciplina(tAluno, iDAluno.Nome, _FKMatricula, iDAluno.NumeroProcesso, numOrdemTurma, fkSM, STR_NF, util.TryGetValue(r.Item(DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno), False),
                                                      CType(r.Item(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula), Integer), pkTurma, fkSML, STR_NF_LINHAMATRICULA, dataNF,
                                                      DataRows.Try(r, DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, 0), util.TryGetValue(r.Item(DALENSINOBASICO.Matricula.Columns.DataMatricula), ""), DATA_DEVOL_CC,
                                                      util.TryGetValue(r.Item("PIEF"), False), util.TryGetValue(r.Item("NEE"), False), DataRows.Try(r, "Fk_Disciplina", 0), DataRows.Try(r, "Fk_Nivel", 0), DataRows.Try(Of Boolean)(r, "CurriculoAlternativo", False),
                                                      DataRows.Try(Of Boolean)(r, "CEI", False), DataRows.Try(r, "Fk_GrupoOpcaoDisciplinar", 0),
                                                      DataRows.Try(Of Date)(r, DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New DateTime(1900, 1, 1)),
                                                      STR_NF_COMPLETA, DataRows.Try(r, "Grau", 0)))
            Next

            Return dto
        End Function

        ''' <summary>
        ''' Combines AlunoService's answer with this school year's enrolments. Keys have the form
        ''' "student#level". A key is marked repeating when the student already has an enrolment
        ''' this year at that level in a situation other than 7. Otherwise the AlunoService value is
        ''' kept.
        ''' </summary>
        Public Function VerificaAlunosRepetentes1Ciclo(lPksAlunos As IEnumerable(Of Integer), anoLectivo As Integer, lPksNivelActual As IEnumerable(Of Integer)) As Dictionary(Of String, Boolean)

            Dim dic = New Dictionary(Of String, Boolean)

            ' The join to Turma restricts rows to classes of the given school year. The level is
            ' read from the enrolment, not from the class.
            Dim dt = DB.Select(Matricula.Columns.Fk_Nivel & " Fk_Nivel", Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).[In](lPksAlunos).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
             .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet.Tables(0)

            For Each kvp In New AlunoService().VerificaSeAlunosTiveramAnosEscolares(lPksAlunos.ToList, lPksNivelActual.ToList, anoLectivo)

                Dim templist = kvp.Key.Split("#".ToCharArray)
                ' For example, key "42#3" gives the filter "Fk_Aluno = 42 AND Fk_Nivel = 3". Any
                ' matching row makes the result True. CInt throws if either part of the key is not
                ' numeric.
                Dim rows = dt.Select("Fk_Aluno = " & CInt(templist(0)) & " AND Fk_Nivel = " & CInt(templist(1)))
                Dim repetente As Boolean = False
                If rows.Length > 0 Then
                    repetente = True
                Else
                    repetente = kvp.Value
                End If

                dic.Item(kvp.Key) = repetente
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Same combination as VerificaAlunosRepetentes1Ciclo, but it matches on the class's Fk_Ano
        ''' instead of the enrolment's level, and it does not exclude any enrolment situation.
        ''' </summary>
        Public Function VerificaAlunosRepetentesMaior1Ciclo(lPksAlunos As IEnumerable(Of Integer), anoLectivo As Integer, lPksAnoActual As IEnumerable(Of Integer)) As Dictionary(Of String, Boolean)

            Dim dic = New Dictionary(Of String, Boolean)

            Dim dt = DB.Select(Turma.Columns.Fk_Ano & " AS " & "Fk_Ano", Matricula.Columns.Fk_Aluno & " AS " & "Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).[In](lPksAlunos).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)

            For Each kvp In New AlunoService().VerificaSeAlunosTiveramAnosEscolares(lPksAlunos.ToList, lPksAnoActual.ToList, anoLectivo)

                Dim templist = kvp.Key.Split("#".ToCharArray)
                ' A key "42#7" matches rows for student 42 in a class of year 7 within this school
                ' year.
                Dim rows = dt.Select("Fk_Aluno = " & CInt(templist(0)) & " AND Fk_Ano = " & CInt(templist(1)))
                Dim repetente As Boolean = False
                If rows.Length > 0 Then
                    repetente = True
                Else
                    repetente = kvp.Value
                End If

                dic.Item(kvp.Key) = repetente
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Returns one untyped row per enrolment line of the given enrolments, with its shift offer
        ''' and discipline. Callers read the columns by the AS aliases.
        ''' </summary>
        Public Function DaListaDisciplinasMatricula(pksMatricula As IEnumerable(Of Integer)) As DataTable

            Return DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula & " AS " & "Pk_LinhaMatricula", OfertaTurno.Columns.Pk_OfertaTurno & " AS " & "Pk_OfertaTurno", MatrizCurricular.Columns.Fk_Disciplina & " AS " & "Fk_Disciplina", Matricula.Columns.Pk_Matricula & " AS " & "Pk_Matricula") _
                 .From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(Matricula.Columns.Pk_Matricula).[In](pksMatricula).ExecuteDataSet.Tables(0)
        End Function

        ''' <summary>
        ''' Lists the lines of one enrolment, with offer, matrix, discipline, option group,
        ''' situation and shift number. The aliases are the column names the table passes to
        ''' ToTypedList when it fills DisciplinaMatricula.
        ''' </summary>
        Public Function DaListaDisciplinasMatricula(pkMatricula As Integer) As List(Of DisciplinaMatricula)

            Return DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula & " LinhaMatriculaId", OfertaTurno.Columns.Pk_OfertaTurno & " OfertaTurnoId", OfertaCurricular.Columns.Pk_OfertaCurricular & " OfertaCurricularId", MatrizCurricular.Columns.Pk_MatrizCurricular & " MatrizCurricularId",
                            MatrizCurricular.Columns.Fk_Disciplina & " DisciplinaId", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " GrupoOpcaoDisciplinarId", LinhaMatricula.Columns.Fk_SituacaoMatricula & " SituacaoId", LinhaMatricula.Columns.DataSituacao & " DataSituacao", OfertaTurno.Columns.Numero & " Turno"
                            ).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet.Tables(0).ToTypedList(Of DisciplinaMatricula)()
        End Function

    End Class

End Namespace
