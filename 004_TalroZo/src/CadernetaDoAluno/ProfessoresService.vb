' Reads and writes teacher data for a class record book. It covers the shift offers (turnos) a
' teacher teaches, student lists with absence percentages, lesson summaries (sumários), and the
' levels and classes a teacher works in. Most methods build a SubSonic query or a raw SQL string,
' run it through SQL.Q or ExecuteDataSet, and map the resulting DataTable rows to DTOs using
' helper services they create themselves. The class keeps no state between calls. Joint-lesson
' summaries are tied together by a shared SumarioAulasConjuntas key, and several methods reuse
' each other. GravaSumarioProfessorAulasConjuntasCaderneta looks up existing rows through
' GetIdSumario, DaListaSumariosCaderneta builds on DaSumariosAulasConjuntas, and the level and
' class listings filter through GetNiveisByProfessor and GetTurmasByProfessor.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions
Imports MilaLia.core.DAL.EB.Detail
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.TurmaService
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno

    ''' <summary>
    ''' Each method opens its own queries and helper objects, so an instance can be shared or
    ''' recreated freely.
    ''' </summary>
    Public Class ProfessoresService

        ''' <summary>
        ''' Walks the chain MatrizCurricular → OfertaCurricular → OfertaTurno → OfertaProfessor to
        ''' find the turnos where this teacher is assigned to the given subject in the given class.
        ''' Returns an empty list when there is no such assignment.
        ''' </summary>
        Public Function GetTurnosProfessorDisciplinaTurma(idDisciplina As Integer, idTurma As Integer, idProfessor As Integer) As List(Of Integer)
            ' Only the OfertaTurno key is selected. Any row multiplication from the joins shows up
            ' as repeated keys, which the next step removes.
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
                                    .From(MatrizCurricular.Schema) _
                                    .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                                    .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

            ' The Distinct extension reduces the column to unique values. For example, key 7 found
            ' twice and key 9 once gives a list holding 7 and 9.
            Return dt.Distinct(OfertaTurno.Columns.Pk_OfertaTurno).ToList
        End Function

        ''' <summary>
        ''' Returns a dictionary keyed by teacher pk, whose value pairs the taxpayer number (Key)
        ''' with the email (Value). It is empty when no teacher has that pk.
        ''' </summary>
        Public Function GetNifEmailProfessor(IDProfessor As Integer) As Dictionary(Of Integer, KeyValuePair(Of String, String))
            Dim hash As New Dictionary(Of Integer, KeyValuePair(Of String, String))
            For Each prof As Professor In InovarDal.DALIDENT.DB.Select _
                                       .From(Professor.Schema) _
                                       .Where(Professor.Columns.Pk_Professor).IsEqualTo(IDProfessor).ExecuteAsCollection(Of ProfessorCollection)

                ' Assigning through the indexer overwrites instead of throwing. A repeated pk
                ' would therefore keep the last row rather than fail.
                hash(prof.Pk_Professor) = New KeyValuePair(Of String, String)(prof.NumeroContribuinte, prof.Email)
            Next

            Return hash
        End Function

        ''' <summary>
        ''' Despite the name, this returns a single number: the first non-zero MaximoFaltas among
        ''' the class's curricular offers. It returns 0 when every offer has 0 or the class has
        ''' none.
        ''' </summary>
        Public Function GetListAlunosComPercentagemFaltas(anoLectivo As Integer, fkTurma As Integer) As Double
            ' Only the MaximoFaltas column is selected, so the other properties of the loaded
            ' entities stay at their defaults and must not be read.
            Dim MaximoFaltas As OfertaCurricularCollection = InovarDal.DALENSINOBASICO.DB.Select(OfertaCurricular.Columns.MaximoFaltas) _
                                                               .From(OfertaCurricular.Schema) _
                                                               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
                                                               .ExecuteAsCollection(Of OfertaCurricularCollection)

            ' Returns from inside the loop on the first match, in the order the rows come back.
            ' For example, offers with 0, 30 and 45 give 30.
            For Each maximo As OfertaCurricular In MaximoFaltas.Where(Function(x) x.MaximoFaltas <> 0)
                Return maximo.MaximoFaltas
            Next

            Return 0
        End Function

        ''' <summary>
        ''' Builds one DTO per distinct student of a class, optionally narrowed to a teacher,
        ''' subject and turno. Each DTO carries age, class number, situation, total absences and an
        ''' absence percentage. When trazDaTurmaSeDT is set and the teacher is the class's DT, every
        ''' enrolment of the class is listed. Otherwise only students in offers taught by
        ''' pkProfessor for pkDisciplina are listed.
        ''' </summary>
        Public Function GetListAlunosProfessor(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, excluiNF As Boolean, trazDaTurmaSeDT As Boolean, _
                                               usaSumarios As Boolean, ByVal lDatasPeriodo As List(Of DateTime), ByVal anoLectivo As Integer, ByVal periodo As Integer) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
            Dim result As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)

            Dim FAulaS As New AulasPrevistaEDadasIntercalaresCaderneta
            Dim service As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout

            ' Stays False unless trazDaTurmaSeDT asks for the check, so the whole-class branch
            ' needs both the flag and a positive VerificaProfDTTurma.
            Dim ehProfDT As Boolean = False

            ' Loaded only to read Fk_Ano and AnoLectivo, which are used for the class-number rule
            ' and the age reference date.
            Dim turmaAtual As New InovarDal.DALENSINOBASICO.Turma(pkTurma)

            If trazDaTurmaSeDT Then
                ehProfDT = service.VerificaProfDTTurma(pkProfessor, pkTurma)
            End If

            Dim sql As SubSonic.SqlQuery

            ' Selects the alternative class-number lookup further down when the class year id is
            ' 14, 15 or 16.
            Dim turmasSecSupHierarquiaPor2Digitos As Boolean = New Integer() {14, 15, 16}.Contains(turmaAtual.Fk_Ano)

            ' Every column is a GroupBy aggregate, so the query returns distinct column
            ' combinations. This branch starts from Matricula, never joins OfertaProfessor, and
            ' does not filter by enrolment situation.
            If ehProfDT Then
                sql = InovarDal.DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)) _
                 .From(Matricula.Schema) _
                 .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                 .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                 .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                 .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                 .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)
            Else
                ' The teacher branch starts from OfertaProfessor, so only enrolments linked to a
                ' taught offer appear. It also keeps only enrolments whose situation id is 1 or 6.
                sql = InovarDal.DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                               New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)) _
                .From(OfertaProfessor.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(New Integer() {1, 6}.ToList)
            End If

            ' In practice this is true whenever the whole-class branch was not taken. It applies
            ' the teacher and subject filters, which rely on the OfertaProfessor join that only
            ' the second query has.
            If trazDaTurmaSeDT = False OrElse ehProfDT = False Then
                sql.And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
            End If

            ' When set, enrolment lines whose own situation id is 5 are dropped.
            If excluiNF Then
                sql.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            End If

            ' A value of 0 or less means all turnos; a positive value keeps only that turno.
            If pkOfertaTurno > 0 Then
                sql.And(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno)
            End If

            ' Sorting by student puts all rows of one student next to each other. The skip test in
            ' the loop depends on that to keep only the first row per student.
            sql.OrderAsc(Matricula.Columns.Fk_Aluno)
            Dim dt As DataTable = sql.ExecuteDataSet.Tables(0)

            ' Holds the previous row's student id. Starting at 0 means the first row is always
            ' processed unless its IDAluno is 0.
            Dim aux As Integer = 0

            ' Identity and situation lookups are fetched once for all distinct ids instead of once
            ' per row. Indexing them later throws if an id is missing from the returned
            ' dictionaries.
            Dim hashAluno As Dictionary(Of Integer, IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
            Dim hashSituacao As Dictionary(Of Integer, SituacaoMatricula) = TalroZo.EnsinoBasico.UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))

            Dim UtilServiceNovoLayout As New TalroZo.GLOBAL_.UtilService
            Dim hashFaltaI As Dictionary(Of Integer, Integer) = (New TalroZo.EnsinoBasico.MatriculaService).Get_PercentagemFaltas(pkTurma, 0)

            For Each dr As DataRow In dt.Rows
                ' Grouping includes the enrolment line and turno, so a student can come back in
                ' several rows. Only the first row is used, and IDLinhaMatricula and IDAnoEscolar
                ' are taken from it.
                If aux = CInt(dr("IDAluno")) Then
                    Continue For
                End If

                aux = dr("IDAluno")

                Dim identAluno As IdentAluno = hashAluno(aux)
                Dim eSituacao As SituacaoMatricula = hashSituacao(dr("IDSituacao"))

                Dim IDade As Integer = 0

                ' Age is computed only when the birth value is a valid date, otherwise 0. The
                ' reference point is 1 September of the class's AnoLectivo, built as a
                ' day-month-year string for CDateMinha.
                If IsDate(identAluno.Nascimento) Then
                    IDade = UtilServiceNovoLayout.CalculaIdade(TalroZo.GLOBAL_.UtilService.CDateMinha(identAluno.Nascimento.ToShortDateString).Date, TalroZo.GLOBAL_.UtilService.CDateMinha("01-09-" & turmaAtual.AnoLectivo))
                End If

                Dim idMatricula As Integer = dr("IDMatricula")
                ' The default class number is the enrolment's NumeroOrdem, falling back to 0 when
                ' the value cannot be read.
                Dim numMec As Integer = UtilServiceNovoLayout.TryGetValue(dr("NumeroOrdem"), 0)
                ' For the year ids listed above, a student whose enrolment belongs to another
                ' class takes the number stored in MatriculaSecundarioExtra for this class. If no
                ' such row exists, NumeroOrdem is kept.
                If turmasSecSupHierarquiaPor2Digitos Then
                    Dim turmaNaMat As Integer = dr("TurmaNaMatricula")
                    If Not pkTurma = turmaNaMat Then
                        ' Runs one query per student that meets the condition, inside the loop.
                        Dim mse = InovarDal.DALENSINOBASICO.DB.Select.From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMatricula).ExecuteSingle(Of MatriculaSecundarioExtra)()
                        If Not mse Is Nothing Then
                            numMec = mse.Numeracao
                        End If
                    End If
                End If

                ' Total absences come from the caderneta attendance helper for this enrolment,
                ' subject, turno and period, using the given period dates and summary setting.
                Dim FI = FAulaS.DaAulasEFaltasAlunoFinal(idMatricula, pkDisciplina, pkOfertaTurno, periodo, usaSumarios, lDatasPeriodo, anoLectivo, False)
                Dim FN = FI.FaltasTotais

                ' Depends only on pkTurma, so it yields the same value for every student in the
                ' loop.
                Dim MaxFA = GetListAlunosComPercentagemFaltas(anoLectivo, pkTurma)
                ' Percentage of the limit already used. For example, 6 absences with a maximum of
                ' 24 gives (6 / 24) * 100 = 25. A maximum of 0 yields 0 instead of dividing by
                ' zero.
                Dim PF As Double = If(MaxFA <> 0, (FN / MaxFA) * 100, 0)

                ' The DTO takes the situation's abbreviation and pk from the situation lookup, and
                ' reads optional columns through Try with 0 as the fallback.
                result.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(numMec, aux, identAluno.Nome, IDade,
                       eSituacao.Abreviatura, identAluno.NumeroProcesso, idMatricula, dr.Try("IDLinhaMatricula", 0), pkTurma, dr.Try("IDAnoEscolar", 0),
                                            PF, eSituacao.Pk_SituacaoMatricula, FN))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Creates or updates one summary row from the DTO and returns its pk. A new row gets a
        ''' creation log entry. An existing row gets an edit log with its previous values, and its
        ''' absences are moved to match the new time and date.
        ''' </summary>
        Public Function GravaSumarioProfessorCaderneta(sum As TalroZo.DALDTOs.DTOSumarios, utilizador As String, ip As String) As Integer
            ' Loads by PK_ProfessorSumario. When no row matches, the entity is new and Save
            ' inserts it.
            Dim es As New ProfessorSumario(sum.PK_ProfessorSumario)
            ' Snapshot taken before any field changes. The edit log and ActualizaFaltas both need
            ' the old date and hours.
            Dim old As ProfessorSumario = es.Clone
            Dim isnew As Boolean = es.IsNew

            es.Fk_Professor = sum.FK_Professor

            ' Only the date part is stored. Other methods match summaries by date with parameters
            ' that are also reduced to .Date.
            es.DataSumario = sum.DataSumario.Date
            es.Fk_Turma = sum.FK_Turma
            es.Fk_Disciplina = sum.FK_Disciplina
            es.DescricaoSumario = sum.DescricaoSumario
            es.DataGravacao = sum.DataGravacao

            es.Fk_OfertaTurno = sum.FK_OfertaTurno

            es.MateriaDaDisciplina = sum.MateriaDaDisciplina

            es.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
            es.Fk_DisciplinaQueFoiSubstituida = sum.FK_DisciplinaQueFoiSubstituida
            es.Fk_OfertaTurnoDiscSubstituida = sum.FK_OfertaTurnoDiscSubstituida

            es.HoraInicio = sum.HoraInicio
            es.HoraTermo = sum.HoraTermo

            ' The joint-lesson key is written only on creation. Editing through this method never
            ' moves a summary into or out of a joint group.
            If es.IsNew Then
                es.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            End If

            ' The user name is cut to 50 characters before it is used for saving, absence updates
            ' and the log service.
            utilizador = Left(utilizador, 50)
            es.Save(utilizador)


            Dim log As New LogService(utilizador, ip)

            '--------------------grava faltas------------------------------------

            If isnew Then
                ' Creation entries are logged under a fixed event identifier together with the
                ' saved entity.
                log.SetLog("C72DD589-B26A-4FF5-88EE-555338D637B8", es)
            Else
                ' Runs after Save, so absences are realigned only once the summary holds its new
                ' values. It passes the old hours and date first and the new ones second.
                log.SumarioEditado(old)
                Dim FFS As New FaltasServiceNovoLayout
                FFS.ActualizaFaltas(old.HoraInicio, old.HoraTermo, old.DataSumario, sum.FK_OfertaTurno, sum.HoraInicio, sum.HoraTermo, sum.DataSumario, utilizador)
            End If

            ' For a new row this is the key assigned by Save.
            Return es.Pk_ProfessorSumario
        End Function

        ''' <summary>
        ''' Fetches summaries in a date range for the given classes, subject and turnos, optionally
        ''' limited to one teacher, newest first. Rows sharing a non-empty joint-lesson key collapse
        ''' into the first (newest) one. The result is a list of DTOs numbered downward from the
        ''' total row count.
        ''' </summary>
        Private Function DaSumariosAulasConjuntas(dataInicio As DateTime, dataTermo As DateTime, pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer,
                                                  pksOfertaTurnos As List(Of Integer), discipconjunta As Boolean) As List(Of TalroZo.DALDTOs.DTOSumarios)

            ' Starts from SubSonic's plain select-all statement and appends the WHERE text by
            ' hand.
            Dim Query As String = InovarDal.DALENSINOBASICO.DB.Select.From(ProfessorSumario.Schema).BuildSqlStatement

            ' Class ids and the subject id are written straight into the SQL through BuildIN and
            ' concatenation. Only the dates and the teacher id go through parameters.
            Query += " WHERE " & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo " _
                      & " AND " & ProfessorSumario.Columns.Fk_Turma & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pksTurmas, "") _
                      & " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = " & pkDisciplina

            ' A teacher pk of 0 or less lists summaries from every teacher.
            If pkProf > 0 Then
                Query += " AND " & ProfessorSumario.Columns.Fk_Professor & " = @pkProf "
            End If

            ' Only a list containing exactly -1 means "all turnos". A list such as -1 and 5 is
            ' passed to IN as given.
            Dim ATodosTurnosSeleccionado As Boolean = pksOfertaTurnos.Count = 1 AndAlso pksOfertaTurnos(0) = -1

            If Not ATodosTurnosSeleccionado Then Query += " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pksOfertaTurnos, "")

            ' Descending date, then descending start hour. This makes the newest summary of each
            ' joint group the one that survives deduplication.
            Query += " ORDER BY " & ProfessorSumario.Columns.DataSumario & " DESC, " & ProfessorSumario.Columns.HoraInicio & " DESC"

            Dim chavesSumario As New List(Of String)

            ' pkProf is always sent as a parameter, even when the query text does not reference
            ' it.
            Dim dtSumarios As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, Query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date),
                SQL.Parameter("pkProf", pkProf))

            Dim u As New TalroZo.GLOBAL_.UtilService

            Dim listSumarios As New List(Of DTOSumarios)

            Dim ofertastIDS As List(Of Integer) = dtSumarios.Distinct(ProfessorSumario.Columns.Fk_OfertaTurno)
            Dim numInicialSumarios As Dictionary(Of Integer, Integer) = (New ProfessorServiceNovoLayout()).DaNumeroInicialSumarios(ofertastIDS)

            '--traz os turnos pra puxar o nome do turno
            Dim hashTurnos As Dictionary(Of Integer, OfertaTurno) = TalroZo.EnsinoBasico.UtilService.HashOfertaTurno(ofertastIDS)

            '***************conta o numero de sumarios totais**************************
            Dim numSumariosTotais As Integer = dtSumarios.Rows.Count

            ' Each kept row is counted down from the total. With 5 rows where the first two share
            ' a key, the kept rows get 5, 4, 3 and 2.
            For Each drSum As DataRow In dtSumarios.Rows

                Dim sumarioaulasconjuntas As String = drSum.Item(ProfessorSumario.Columns.SumarioAulasConjuntas)

                ' Summaries with an empty key are never skipped, so standalone summaries all
                ' appear.
                If chavesSumario.Contains(sumarioaulasconjuntas) AndAlso Not sumarioaulasconjuntas = "" Then
                    Continue For
                End If

                Dim horaInicio As String = drSum.Try(Of String)("HoraInicio", "")
                Dim horaTermo As String = drSum.Try(Of String)("HoraTermo", "")

                ' Missing start or end times are shown as "n/a" instead of an empty string.
                If horaInicio = "" Then
                    horaInicio = "n/a"
                End If

                If horaTermo = "" Then
                    horaTermo = "n/a"
                End If

                Dim fkTurno As Integer = drSum(ProfessorSumario.Columns.Fk_OfertaTurno)
                Dim pksumario As Integer = drSum(ProfessorSumario.Columns.Pk_ProfessorSumario)

                ' The turno number comes from hashTurnos, built from this same result set, so
                ' every fkTurno here has an entry.
                listSumarios.Add(New DTOSumarios(pksumario, drSum(ProfessorSumario.Columns.Fk_Professor), u.CDateMinha(drSum.Try(ProfessorSumario.Columns.DataSumario)), drSum(ProfessorSumario.Columns.Fk_Turma),
                                             drSum(ProfessorSumario.Columns.Fk_Disciplina), u.ReplaceBadChars(drSum.Try(ProfessorSumario.Columns.DescricaoSumario)), u.CDateMinha(drSum.Try(ProfessorSumario.Columns.DataGravacao)),
                                            fkTurno, drSum(ProfessorSumario.Columns.MateriaDaDisciplina), drSum(ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido),
                                             drSum(ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida), drSum(ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida), sumarioaulasconjuntas,
                                             horaInicio, horaTermo, hashTurnos(fkTurno).Numero, drSum.Try(ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0), 0, 0, 0.0,
                                             drSum.Try(ProfessorSumario.Columns.AulaComParteAssincrona, 0), 0) With {.NumeroSumario = numSumariosTotais})

                ' Indexing throws if DaNumeroInicialSumarios returned no entry for this turno.
                numInicialSumarios(fkTurno) += 1

                numSumariosTotais -= 1

                ' Empty keys are added too. This has no effect because the skip test also requires
                ' a non-empty key.
                chavesSumario.Add(sumarioaulasconjuntas)
            Next

            Return listSumarios
        End Function

        ''' <summary>
        ''' Returns the summaries from DaSumariosAulasConjuntas, adding to each one the list of
        ''' teachers recorded as present on it.
        ''' </summary>
        Public Function DaListaSumariosCaderneta(dataInicio As DateTime, dataTermo As DateTime, pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer,
                                                 pksOfertaTurnos As List(Of Integer), aulaConjunta As Boolean, comtodosturnos As Boolean, disciplinaconjunta As Boolean) As List(Of TalroZo.DALDTOs.DTOSumarios)

            ' When -1 is among the turnos, pksTurmas must hold at least one element, because its
            ' first class is queried.
            If pksOfertaTurnos.Contains(-1) Then
                aulaConjunta = (New TurmaServiceNovoLayout).VerificaSeTurmaEDisciplinaSaoConjuntos(pksTurmas(0), pkDisciplina)
            End If

            Dim listSumarios As List(Of DTOSumarios)

            Dim sumariosAulasConjuntas As List(Of DTOSumarios) = DaSumariosAulasConjuntas(dataInicio, dataTermo, pksTurmas, pkDisciplina, pkProf, pksOfertaTurnos, False)

            ' One query fetches the presence rows for all returned summaries. They are then
            ' matched to each summary in memory.
            Dim result As ProfessorPresenteSumarioCollection = InovarDal.DALENSINOBASICO.DB.Select.From(ProfessorPresenteSumario.Schema) _
                       .Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(sumariosAulasConjuntas.Select(Function(x) x.PK_ProfessorSumario)) _
                       .ExecuteAsCollection(Of ProfessorPresenteSumarioCollection)

            ' FKs_Professor is assigned only for summaries that have presence rows. The others
            ' keep whatever the DTO constructor set.
            For Each AC As DTOSumarios In sumariosAulasConjuntas
                Dim RelacoesSumario As IEnumerable(Of ProfessorPresenteSumario) = result.Where(Function(x) x.Fk_ProfessorSumario = AC.PK_ProfessorSumario)

                '------------se não tem relação entre sumários----------------
                If RelacoesSumario.Count() = 0 Then Continue For

                '---se há relação entre sumários, então obter lista de professores que estão envolvidos---
                AC.FKs_Professor = RelacoesSumario.Select(Function(x) x.Fk_Professor).ToList()
            Next

            listSumarios = sumariosAulasConjuntas

            Return listSumarios
        End Function


        ''' <summary>
        ''' Saves a summary shared by several subjects of a joint lesson. The call does nothing
        ''' without a joint-lesson key. If no row carries the key yet, one row is written per entry
        ''' in lDisciplinas. Otherwise every existing row of the group is updated and its absences
        ''' realigned.
        ''' </summary>
        Public Sub GravaSumarioProfessorAulasConjuntasCaderneta(sum As TalroZo.DALDTOs.DTOSumarios, lDisciplinas As List(Of DTOHorarioDatasDetalhesCaderneta), utilizador As String, ip As String)
            If sum.SumarioAulasConjuntas = "" Then
                Return
            End If

            ' Loads the whole joint group by key. Its count decides between creating and updating.
            Dim es As ProfessorSumarioCollection = (New ProfessorSumarioCollection).Where(ProfessorSumario.Columns.SumarioAulasConjuntas, sum.SumarioAulasConjuntas).Load()
            Dim log As New LogService(utilizador, ip)

            If es.Count = 0 Then
                For Each hd In lDisciplinas
                    ' GetIdSumario finds a summary already at the same date, class, subject, start
                    ' hour and turno. That row is reused and overwritten instead of adding a
                    ' duplicate. When the lookup finds nothing, a new record is created.
                    Dim pss As New ProfessorSumario(GetIdSumario(sum.DataSumario, sum.FK_Turma, hd.Fk_disciplina, sum.HoraInicio, hd.Fk_OfertaTurno))
                    pss.Fk_Professor = sum.FK_Professor
                    pss.DataSumario = sum.DataSumario.Date
                    pss.Fk_Turma = sum.FK_Turma
                    pss.Fk_Disciplina = hd.Fk_disciplina
                    pss.DescricaoSumario = sum.DescricaoSumario
                    pss.DataGravacao = sum.DataGravacao
                    pss.Fk_OfertaTurno = hd.Fk_OfertaTurno
                    pss.MateriaDaDisciplina = sum.MateriaDaDisciplina
                    pss.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
                    pss.Fk_DisciplinaQueFoiSubstituida = sum.FK_DisciplinaQueFoiSubstituida
                    pss.Fk_OfertaTurnoDiscSubstituida = sum.FK_OfertaTurnoDiscSubstituida
                    pss.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
                    pss.HoraInicio = sum.HoraInicio
                    pss.HoraTermo = sum.HoraTermo
                    es.Add(pss)
                Next

                ' All rows are saved before logging, so each log entry sees the stored entity.
                es.SaveAll(utilizador)

                For Each p In es
                    log.SetLog("EE49B6C5-D1FA-42A9-A071-F5F346EB99AF", p)
                Next
            Else
                '-------------------se ja tem sumario com mesmo id---------atualiza----
                Dim accol As New ProfessorSumarioCollection
                Dim FFS As New FaltasServiceNovoLayout

                ' es keeps the rows as loaded. pssUp reloads each one, so the old date and hours
                ' stay available for ActualizaFaltas and the edit log.
                For Each pss In es
                    Dim pssUp As ProfessorSumario

                    pssUp = New ProfessorSumario(pss.Pk_ProfessorSumario)
                    pssUp.Fk_Professor = sum.FK_Professor
                    pssUp.DataSumario = sum.DataSumario.Date
                    ' Each row keeps its own subject. Only the shared fields are copied from sum,
                    ' and Fk_Turma is not changed.
                    pssUp.Fk_Disciplina = pss.Fk_Disciplina
                    ' Every row in the group receives the DTO's single turno, whatever turno it
                    ' had before.
                    pssUp.Fk_OfertaTurno = sum.FK_OfertaTurno
                    pssUp.DescricaoSumario = sum.DescricaoSumario
                    pssUp.DataGravacao = sum.DataGravacao
                    pssUp.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
                    pssUp.HoraInicio = sum.HoraInicio
                    pssUp.HoraTermo = sum.HoraTermo

                    '------preciso isto pra quantdo mudar a faalta de sumario, atualizar faltas, se mudar de tuirmna-----
                    FFS.ActualizaFaltas(pss.HoraInicio, pss.HoraTermo, pss.DataSumario, sum.FK_OfertaTurno, sum.HoraInicio, sum.HoraTermo, sum.DataSumario, utilizador)

                    accol.Add(pssUp)
                Next
                ' The rows are written together after the loop, so absences were realigned against
                ' the old values of each row first.
                accol.BatchSave(utilizador)

                ' Logs each row with its pre-update values, taken from the untouched es entities.
                es.ToList.ForEach(AddressOf log.SumarioEditado)

            End If

        End Sub

        ''' <summary>
        ''' Reports whether any absences fall on the same date and hours as the summary. Pre-school
        ''' classes are delegated to another service. For other classes, absences are matched
        ''' through the enrolment line's turno and, when the summary has a turno, only absences in
        ''' that turno count.
        ''' </summary>
        Public Function VerificaSeSumarioTemFaltasCaderneta(pkSumario As Integer) As Boolean
            Dim ProfessorSumario As New ProfessorSumario(pkSumario)
            Dim sumarioAulasConjuntas = ProfessorSumario.SumarioAulasConjuntas
            Dim AnosEnsinoObj As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout()
            ' Indexing with NivelEnsino.Pre below throws if the returned dictionary lacks that
            ' key.
            Dim AnosPertence As Dictionary(Of TalroZo.EnsinoBasico.NivelEnsino, Boolean) = AnosEnsinoObj.VerificaAnoTurmaPelaTurma(ProfessorSumario.Fk_Turma)

            If AnosPertence.Item(TalroZo.EnsinoBasico.NivelEnsino.Pre) Then
                Return (New ProfessorServiceNovoLayout()).VerificaSeSumarioPreTemFaltas(pkSumario)
            End If

            ' Absences are joined to the summary by equal start time, end time and date, and then
            ' linked up through LinhaMatricula, OfertaTurno, OfertaCurricular and
            ' MatrizCurricular.
            Dim query As String = "SELECT DISTINCT " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " AS Fk_OfertaTurno" & " FROM " & InovarDal.DALENSINOBASICO.Tables.ProfessorSumario & " JOIN " & InovarDal.DALENSINOBASICO.Tables.MatriculaFaltum &
                                " ON " & ProfessorSumario.HoraInicioColumn.QualifiedName & " = " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " AND " & ProfessorSumario.HoraTermoColumn.QualifiedName & " = " &
                                                                                                     MatriculaFaltum.HoraTermoColumn.QualifiedName & " AND " & ProfessorSumario.Columns.DataSumario & " = " & MatriculaFaltum.Columns.DataFalta &
                                " JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                                " JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                                " JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                                " JOIN " & InovarDal.DALENSINOBASICO.Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular


            ' These AND clauses extend the ON condition of the last JOIN. They must be appended
            ' before the WHERE added below, or the SQL would be malformed.
            If Not sumarioAulasConjuntas = "" Then
                query &= " AND " & ProfessorSumario.SumarioAulasConjuntasColumn.QualifiedName & " = @sumarioAulasConjuntas"
            End If

            ' Restricts matched absences to lines in the summary's own turno.
            If ProfessorSumario.Fk_OfertaTurno <> 0 Then
                query &= " AND " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName
            End If

            query &= " WHERE " & ProfessorSumario.Columns.Pk_ProfessorSumario & " = @pkSumario"
            Dim UtilServiceNovoLayout As New TalroZo.GLOBAL_.UtilService
            ' The joint-key parameter is always supplied, as an empty string when the value is
            ' Nothing. The DataTable.Select filter keeps only rows whose turno equals the
            ' summary's turno, so a summary with turno 0 matches only rows whose turno is 0.
            Dim faltas As DataRow() = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkSumario", pkSumario),
                                            SQL.Parameter("sumarioAulasConjuntas", If(sumarioAulasConjuntas, ""))).Select("Fk_OfertaTurno = " & ProfessorSumario.Fk_OfertaTurno)

            Return faltas.Length > 0
        End Function
        ''' <summary>
        ''' Counts the distinct days with a daily summary for a class between two dates, both dates
        ''' included by BETWEEN. Returns 0 when no row comes back or the value cannot be read.
        ''' </summary>
        Public Function DaNumeroDiasSumariosDiariosPrePriCiclo(ByVal pkTurma As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As Integer
            Dim query As String = "SELECT COUNT(DISTINCT " & ProfessorSumarioDiario.Columns.DataSumario & ")" & " AS AulasDadas FROM " & InovarDal.DALENSINOBASICO.Tables.ProfessorSumarioDiario &
            " WHERE " & ProfessorSumarioDiario.Columns.Fk_Turma & " = @pkTurma" &
            " AND " & ProfessorSumarioDiario.Columns.DataSumario & " BETWEEN  @dataInicio AND  @dataTermo "


            Dim UtilServiceNovoLayout As New TalroZo.GLOBAL_.UtilService
            Dim DT As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))
            If DT.Rows.Count = 0 Then Return 0

            Return UtilServiceNovoLayout.TryGetValue(DT.Rows(0).Item("AulasDadas"), 0)
        End Function
        ''' <summary>
        ''' Returns one row per enrolment and absence type, with the number of distinct days on
        ''' which daily absences were recorded in the range. Enrolment ids are written into the SQL
        ''' through BuildIN.
        ''' </summary>
        Public Function DaNumeroDiasFaltasDiariasPrePriCiclo(ByVal pksMatricula As List(Of Integer), ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal soFIeFJ As Boolean) As DataTable

            Dim query As String = "SELECT COUNT(DISTINCT " & MatriculaFaltaDiarium.Columns.DataFalta & ")" & " AS Faltas, " & LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula, " & MatriculaFaltaDiarium.Columns.Fk_TipoFalta & " AS Fk_TipoFalta" &
                " FROM " & InovarDal.DALENSINOBASICO.Tables.MatriculaFaltaDiarium & " JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatricula & " ON " & MatriculaFaltaDiarium.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pksMatricula, "") &
                " AND " & MatriculaFaltaDiarium.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo " &
                " GROUP BY " & LinhaMatricula.Columns.Fk_Matricula & ", " & MatriculaFaltaDiarium.Columns.Fk_TipoFalta
            ' HAVING filters the grouped rows, keeping only absence type ids 1 and 4.
            If soFIeFJ Then
                query += " HAVING Fk_TipoFalta IN (1, 4)"
            End If

            Return SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))
        End Function
        ''' <summary>
        ''' Returns the pk of a summary that matches exactly on date part, class, start-hour text,
        ''' subject and turno, with 0 passed to FirstCell as the fallback. If several rows match,
        ''' which one is returned is not fixed, because the query has no ORDER BY.
        ''' </summary>
        Public Function GetIdSumario(dataSumario As DateTime, fkTurma As Integer, fkDisciplinas As Integer, horainicio As String, idOfertaTurno As Integer) As Integer
            Dim query As String = InovarDal.DALENSINOBASICO.DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement()


            query += " WHERE " & ProfessorSumario.Columns.DataSumario & " = @dataSumario " _
                 & " AND " & ProfessorSumario.Columns.Fk_Turma & " = @fkTurma " _
                 & " AND " & ProfessorSumario.Columns.HoraInicio & " = @horainicio " _
                 & " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @fkDisciplinas " _
                 & " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " = @idOfertaTurno "

            ' Using disposes the DataTable once the cell has been read.
            Using SumariosDisciplinaSelect As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataSumario", dataSumario.Date), SQL.Parameter("fkTurma", fkTurma),
                                                                SQL.Parameter("horainicio", horainicio), SQL.Parameter("fkDisciplinas", fkDisciplinas), SQL.Parameter("idOfertaTurno", idOfertaTurno))
                Return SumariosDisciplinaSelect.FirstCell(Of Integer)(0)
            End Using

        End Function
        ''' <summary>
        ''' Lists the distinct teaching levels of the courses behind every offer this teacher holds,
        ''' across all school years. Unreadable values become 0.
        ''' </summary>
        Public Function GetNiveisByProfessor(idProfessor As Integer) As List(Of Integer)
            ' The "Distinct " prefix is placed inside the column text so the generated SELECT
            ' returns each level once.
            Dim Query As DataTable = InovarDal.DALENSINOBASICO.DB.Select("Distinct " & Curso.Columns.Fk_NivelEnsino).From(OfertaProfessor.Schema) _
                                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                       .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                       .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                       .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).ExecuteDataSet.Tables(0)

            Dim Result As New List(Of Integer)

            For Each DR As DataRow In Query.Rows
                Result.Add(DR.Try(Curso.Columns.Fk_NivelEnsino, 0))
            Next

            Return Result
        End Function
        ''' <summary>
        ''' Lists the distinct classes in which this teacher holds any offer, across all school
        ''' years.
        ''' </summary>
        Public Function GetTurmasByProfessor(idProfessor As Integer) As List(Of Integer)
            Dim Query As DataTable = InovarDal.DALENSINOBASICO.DB.Select("Distinct " & OfertaCurricular.Columns.Fk_Turma).From(OfertaProfessor.Schema) _
                                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                       .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).ExecuteDataSet.Tables(0)

            Dim Result As New List(Of Integer)

            For Each DR As DataRow In Query.Rows
                Result.Add(DR.Try(OfertaCurricular.Columns.Fk_Turma, 0))
            Next

            Return Result
        End Function
        ''' <summary>
        ''' Groups courses under teaching levels, ordered by each level's Ordem. Only this school's
        ''' non-official courses are used, at the levels the teacher works in, and only if active in
        ''' the given school year. Levels left without a course are omitted.
        ''' </summary>
        Public Function DaListaNivelEnsinoComOfertaDaEscola(pkEscola As Integer, anoLectivo As Integer, idProfessor As Integer) As List(Of DALDTOs.DTONiveisEnsinoECursos)
            Dim result As New List(Of DALDTOs.DTONiveisEnsinoECursos)

            Dim dtNiveisEnsino = (New NivelEnsinoCollection).Load _
                            .OrderBy(Function(x) x.Ordem)

            ' A course counts as active when it starts no later than anoLectivo and either has an
            ' end year of 0 or ends no earlier. For example, a start two years earlier with an end
            ' of 0 is included.
            Dim DTOCursos As List(Of DALDTOs.DTOCursos) = SQL.Q(BdItem.Basico, _
                                                                    InovarDal.DALENSINOBASICO.DB.Select.From(Curso.Schema).BuildSqlStatement & " WHERE " & Curso.Columns.Fk_NivelEnsino & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(GetNiveisByProfessor(idProfessor), "") & " AND " &
                                                                            Curso.Columns.Fk_Escola & " = @pkEscola " & _
                                                                " AND " & Curso.Columns.CursoOficial & " = 0 AND " & Curso.Columns.AnoLectivoInicio & " <= @anoLectivo " & _
                                                                " AND (" & Curso.Columns.AnoLectivoFim & " = 0 OR " & Curso.Columns.AnoLectivoFim & " >= @anoLectivo" & ")", _
                                                                    SQL.Parameter("pkEscola", pkEscola), SQL.Parameter("anoLectivo", anoLectivo)).ToTypedList(Of DALDTOs.DTOCursos)()

            ' Courses are matched to levels in memory, and a level's position in the result
            ' follows the Ordem sort.
            For Each ne In dtNiveisEnsino

                Dim ltCursos As IEnumerable(Of DALDTOs.DTOCursos) = DTOCursos.Where(Function(x) x.FK_NivelEnsino = ne.Pk_NivelEnsino)

                If ltCursos.Count = 0 Then
                    Continue For
                End If

                result.Add(New DALDTOs.DTONiveisEnsinoECursos(ne.Pk_NivelEnsino, ne.Designacao, ne.Abreviatura, ne.Tipo, ne.Ordem, ltCursos.ToList))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Lists the given year's classes that the teacher holds offers in, for the chosen level
        ''' and the school's agrupamento entries. Results are sorted by school, year and
        ''' designation, and each class is enriched with year names, school name and course data.
        ''' </summary>
        Public Function DaListaTurmasByNivelPRofessor(pkEscola As Integer, anoLectivo As Integer, idNivel As Integer, idProfessor As Integer) As List(Of DALDTOs.DTOTurmas)

            Dim result As New List(Of DALDTOs.DTOTurmas)

            Dim anos As NomeAnoEscolarCollection = InovarDal.DALIDENT.DB.Select.From(NomeAnoEscolar.Schema) _
                             .Where(NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel) _
                             .ExecuteAsCollection(Of NomeAnoEscolarCollection)

            Dim pksAno As New List(Of Integer)

            For Each nae As NomeAnoEscolar In anos
                pksAno.Add(nae.Pk_NomeAnoEscolar)
            Next

            ' Turma.Fk_Escola is compared with EscolasAgrupamento primary keys, so these keys are
            ' looked up from the school pk first.
            Dim pksAgrupamento As List(Of Integer) = InovarDal.DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).From(EscolasAgrupamento.Schema) _
                                                            .Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteDataSet.Tables(0).Distinct(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)

            ' Adding 0 keeps the IN list from being empty when the school has no agrupamento rows.
            If pksAgrupamento.Count = 0 Then
                pksAgrupamento.Add(0)
            End If

            Dim turmas As TurmaCollection = InovarDal.DALENSINOBASICO.DB.Select.From(Turma.Schema) _
                                           .Where(Turma.Columns.Fk_Escola).In(pksAgrupamento) _
                                           .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                           .And(Turma.Columns.Fk_Ano).In(pksAno) _
                                           .And(Turma.Columns.Pk_Turma).In(GetTurmasByProfessor(idProfessor)) _
                                           .OrderAsc(Turma.Columns.Fk_Escola) _
                                           .OrderAsc(Turma.Columns.Fk_Ano) _
                                           .OrderAsc(Turma.Columns.Designacao) _
                                           .ExecuteAsCollection(Of TurmaCollection)
            '---traz a nova coleccao de dadoscursos que precisam--------------------------
            Dim u As New TalroZo.GLOBAL_.UtilService
            Dim TurmasService = New TalroZo.EnsinoBasico.CurriculosServiceNovoLayout

            ' Year, school and course data are fetched in bulk for the loaded classes. Indexing
            ' throws for any class missing from these dictionaries.
            Dim AnosHash As Dictionary(Of Integer, NomeAnoEscolar) = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(turmas.Select(Function(x) x.Fk_Ano).ToList)
            Dim EscolasHash As Dictionary(Of Integer, EscolasAgrupamento) = TalroZo.EnsinoBasico.UtilService.HashEscolaAgrupamento(turmas.Select(Function(x) x.Fk_Escola).ToList)
            Dim TurmasCursoHash As Dictionary(Of Integer, List(Of String)) = TurmasService.DaDadosCursosPelasTurmas(turmas.Select(Function(x) x.Pk_Turma).ToList)


            For Each t As Turma In turmas
                '--------------------------------organiza os dados--------------------------
                Dim Agrupamento As EscolasAgrupamento = EscolasHash(t.Fk_Escola)
                Dim nae As NomeAnoEscolar = AnosHash(t.Fk_Ano)
                ' The loop reads element 0, converted to Integer, and element 1, so each class's
                ' course list must have at least two entries.
                Dim linhaCurso As List(Of String) = TurmasCursoHash(t.Pk_Turma)

                result.Add(New DALDTOs.DTOTurmas(t.Pk_Turma, t.Fk_Ano, t.Fk_Escola, t.Designacao, nae.Designacao,
                      nae.NomeAbreviadoParaTurma, Agrupamento.NomeEscola, t.MigrouTurmaParaNovoAno, CInt(linhaCurso(0)), linhaCurso(1),
                                                 t.Fk_ProfessorDirectorTurma, t.DTDiaSemanaAtende, t.Fk_Gestor, t.HoraInicioDTAtende, t.HoraTermoDTAtende, t.AnoLectivo))
            Next


            Return result
        End Function
        ''' <summary>
        ''' Returns one row per teacher offer in classes of the given school year, giving the
        ''' teacher, the class year and that year's level. The rows are not made distinct, so a
        ''' teacher appears once per offer.
        ''' </summary>
        Public Function DaProfessorNivelAnos(ByVal anoLetivo As Integer) As List(Of ProfessoresPorAnoENivel)
            Dim Result As New List(Of ProfessoresPorAnoENivel)

            Dim Query As DataTable = InovarDal.DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Fk_Professor, Turma.Columns.Fk_Ano).From(OfertaProfessor.Schema) _
                                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                       .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                       .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)

            ' Maps every year id to its level. Indexing below throws if a class's year id is
            ' missing from this table.
            Dim AnoNivel As Dictionary(Of Integer, Integer) = InovarDal.DALENSINOBASICO.DB.Select.From(NomeAnoEscolar.Schema).ExecuteAsCollection(Of NomeAnoEscolarCollection) _
            .ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(u) u.Fk_NivelEnsino)

            For Each row As DataRow In Query.Rows
                Result.Add(New ProfessoresPorAnoENivel With {.IDProfessor = row.Try(OfertaProfessor.Columns.Fk_Professor, 0),
                                                             .IDAno = row.Try(Turma.Columns.Fk_Ano, 0),
                                                             .IDNivel = AnoNivel.Item(row.Try(Turma.Columns.Fk_Ano, 0))})
            Next

            Return Result
        End Function
        ''' <summary>
        ''' Plain result row for DaProfessorNivelAnos.
        ''' </summary>
        Public Class ProfessoresPorAnoENivel
            Public Property IDProfessor As Integer
            Public Property IDAno As Integer
            Public Property IDNivel As Integer
        End Class

    End Class
End Namespace
