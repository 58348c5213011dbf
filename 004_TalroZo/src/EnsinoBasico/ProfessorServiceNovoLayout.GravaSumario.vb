' Counts and saves lesson summaries (ProfessorSumario rows), along with the records that hang off
' them: the reason a summary is unnumbered, professor signatures, planning links and absence
' module IDs. Both save paths first load a record by the primary key in the DTO. When that record
' does not exist yet, they search for a row with the same identifying fields (date, professor,
' class, discipline, shift offering, substitution keys and times) and adopt its key, so a repeated
' submission updates that row instead of inserting a second one.
' GravaSumarioProfessorAulasConjuntas spreads one joint-lesson summary over several class/offering
' pairs by calling GravaSumarioProfessor once per pair, and it rewrites fields of the same DTO on
' each call. The SumariosNaoIntegrado path repeats this load-lookup-save-log sequence on its own
' table.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

#Region "SUMÁRIOS"

        ''' <summary>
        ''' Counts summaries for one class, shift offering and discipline whose date passes the
        ''' SQLDateLess test against the given date. The time of day is removed through data.Date,
        ''' so every call on the same day gives the same count.
        ''' </summary>
        Public Function DaNumeroSumariosAte(ByVal data As DateTime, ByVal pkTurma As Integer, ByVal pkOfertaTurno As Integer, ByVal pkDisciplina As Integer) As Integer
            Dim uti = New GLOBAL_.UtilService()
            Dim s = "SELECT COUNT(*) AS NSumarios FROM " + Tables.ProfessorSumario _
                + " WHERE " + uti.SQLDateLess(ProfessorSumario.Columns.DataSumario, "@data") _
                + " AND " + ProfessorSumario.Columns.Fk_Turma + " = @pkTurma " _
                + " AND " + ProfessorSumario.Columns.Fk_OfertaTurno + " = @pkOfertaTurno " _
                + " AND " + ProfessorSumario.Columns.Fk_Disciplina + " = @pkDisciplina"
            Dim t = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, s,
                          SQL.Parameter(Of DateTime)("data", data.Date),
                          SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                          SQL.Parameter(Of Integer)("pkOfertaTurno", pkOfertaTurno),
                          SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina))
            ' A plain COUNT(*) still returns a row when nothing matches. This guard therefore only
            ' covers an empty result table, and TryGetValue turns a value it cannot read into 0.
            If t.Rows.Count = 0 Then Return 0
            Return uti.TryGetValue(Of Integer)(t.Rows(0)("NSumarios"), 0)
        End Function

        ''' <summary>
        ''' Returns a count of summaries per class between the two dates, with one entry for every
        ''' class requested. The class list goes into the SQL as an IN list built by BuildIN, not as
        ''' parameters. Example: pksTurma {5, 7} where only class 5 has 3 summaries gives {5: 3, 7:
        ''' 0}.
        ''' </summary>
        Public Function DaNumeroSumariosDeAteTurmas(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal pksTurma As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim uti = New GLOBAL_.UtilService()
            Dim s = "SELECT COUNT(*) AS NSumarios, " + ProfessorSumario.Columns.Fk_Turma + " AS Fk_Turma FROM " + Tables.ProfessorSumario _
                + " WHERE " + uti.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "@dataInicio", "@dataTermo") _
                + " AND " + ProfessorSumario.Columns.Fk_Turma + " IN " + GLOBAL_.UtilService.BuildIN(pksTurma, "") _
                + " GROUP BY " + ProfessorSumario.Columns.Fk_Turma
            Dim t = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, s,
                          SQL.Parameter(Of DateTime)("dataInicio", dataInicio.Date),
                          SQL.Parameter(Of DateTime)("dataTermo", dataTermo.Date))
            Dim dic = New Dictionary(Of Integer, Integer)

            For Each row As DataRow In t.Rows
                ' GROUP BY yields one row per class, and the indexer overwrites instead of adding,
                ' so this line cannot throw on a repeated key.
                dic(row.Try("Fk_Turma", 0)) = row.Try("NSumarios", 0)
            Next

            ' Classes that had no rows in the result get an explicit zero, so callers can index
            ' the dictionary with any requested class without a missing-key exception.
            For Each pkTurma In pksTurma.Where(Function(v) Not dic.ContainsKey(v))
                dic(pkTurma) = 0
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Finds an existing summary with the same identifying fields as the DTO. Nullable foreign
        ''' keys are compared through ISNULL(...,0), so a DTO value of 0 matches a NULL column. The
        ''' description, subject matter and flags are not part of the match. GravaSumarioProfessor
        ''' treats a returned 0 as no match.
        ''' </summary>
        Public Function ListarPKSumario(sum As DALDTOs.DTOSumarios) As Integer
            Using v = SQL.Q(BdItem.BASICO,
                            $"{DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement()} WHERE {ProfessorSumario.Columns.DataSumario} = @DataSumario " _
                            & $" AND {ProfessorSumario.Columns.Fk_Professor} = @FK_Professor " _
                            & $" AND {ProfessorSumario.Columns.Fk_Turma} = @FK_Turma " _
                            & $" AND {ProfessorSumario.Columns.Fk_Disciplina} = @FK_Disciplina " _
                            & $" AND ISNULL({ProfessorSumario.Columns.Fk_OfertaTurno}, 0) = @FK_OfertaTurno " _
                            & $" AND ISNULL({ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido}, 0) = @FK_ProfessorQueFoiSubstituido " _
                            & $" AND ISNULL({ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida}, 0) = @FK_DisciplinaQueFoiSubstituida " _
                            & $" AND ISNULL({ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida}, 0) = @FK_OfertaTurnoDiscSubstituida " _
                            & $" AND {ProfessorSumario.Columns.HoraInicio} = @HoraInicio " _
                            & $" AND {ProfessorSumario.Columns.HoraTermo} = @HoraTermo " _
                            & $" AND ISNULL({ProfessorSumario.Columns.Fk_MatrizModuloVocacional}, 0) = @FK_MatrizModuloVocacional ",
                            SQL.Parameter(Of DateTime)("DataSumario", sum.DataSumario.Date),
                            SQL.Parameter(Of Integer)("FK_Professor", sum.FK_Professor),
                            SQL.Parameter(Of Integer)("FK_Turma", sum.FK_Turma),
                            SQL.Parameter(Of Integer)("FK_Disciplina", sum.FK_Disciplina),
                            SQL.Parameter(Of Integer)("FK_OfertaTurno", sum.FK_OfertaTurno),
                            SQL.Parameter(Of Integer)("FK_ProfessorQueFoiSubstituido", sum.FK_ProfessorQueFoiSubstituido),
                            SQL.Parameter(Of Integer)("FK_DisciplinaQueFoiSubstituida", sum.FK_DisciplinaQueFoiSubstituida),
                            SQL.Parameter(Of Integer)("FK_OfertaTurnoDiscSubstituida", sum.FK_OfertaTurnoDiscSubstituida),
                            SQL.Parameter(Of String)("HoraInicio", sum.HoraInicio),
                            SQL.Parameter(Of String)("HoraTermo", sum.HoraTermo),
                            SQL.Parameter(Of Integer)("FK_MatrizModuloVocacional", sum.FK_MatrizModuloVocacional))
                Return v.FirstCell(Of Integer)(0)
            End Using
        End Function

        ''' <summary>
        ''' Inserts or updates one summary and returns its primary key. The DTO's
        ''' PK_ProfessorSumario is written back when an existing row is adopted, so callers see the
        ''' key that was actually used. The save stamps DataGravacao with the current time and then
        ''' keeps the unnumbered-reason row in step with the numbering flag. It logs only edits,
        ''' never inserts, and links planning items only when there are some.
        ''' </summary>
        Public Function GravaSumarioProfessor(sum As DALDTOs.DTOSumarios, utilizador As String, ip As String, idMotivo As Integer, lPlanificacoes As List(Of PlanificacaoParaSumario)) As Integer
            Dim sumario = New ProfessorSumario(sum.PK_ProfessorSumario)
            If sumario.IsNew Then
                Dim temSumario = ListarPKSumario(sum)

                ' Example: the DTO carries PK 0 and row 42 matches on every identifying field, so
                ' the DTO is set to 42, the record is reloaded and the save updates row 42. With
                ' no match, the lookup returns 0, the keys are equal and no reload happens.
                If sum.PK_ProfessorSumario <> temSumario Then
                    sum.PK_ProfessorSumario = temSumario
                    sumario = New ProfessorSumario(sum.PK_ProfessorSumario)
                End If
            End If
            ' The clone must be taken before the fields are overwritten below, because the edit
            ' log receives these pre-edit values.
            Dim antigoSumario = sumario.Clone()
            Dim sucessoIntegracao = sumario.IsNew
            sumario.Fk_Professor = sum.FK_Professor
            sumario.DataSumario = sum.DataSumario.Date
            sumario.Fk_Turma = sum.FK_Turma
            sumario.Fk_Disciplina = sum.FK_Disciplina
            sumario.DescricaoSumario = sum.DescricaoSumario
            sumario.DataGravacao = Now
            sumario.Fk_OfertaTurno = sum.FK_OfertaTurno
            sumario.MateriaDaDisciplina = sum.MateriaDaDisciplina
            sumario.Fk_ProfessorQueFoiSubstituido = sum.FK_ProfessorQueFoiSubstituido
            sumario.Fk_DisciplinaQueFoiSubstituida = sum.FK_DisciplinaQueFoiSubstituida
            sumario.Fk_OfertaTurnoDiscSubstituida = sum.FK_OfertaTurnoDiscSubstituida
            sumario.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            sumario.HoraInicio = sum.HoraInicio
            sumario.HoraTermo = sum.HoraTermo
            sumario.Fk_MatrizModuloVocacional = sum.FK_MatrizModuloVocacional
            sumario.SemNumeracao = sum.sumarioSemNumeracao
            sumario.NumeracaoCanceladaPelaGestao = sum.sumarioSemNumeracaoPelaGestao
            sumario.AulaComParteAssincrona = sum.SessaoSincrona
            sumario.Fk_HorarioAlunosDisciplinaProfessor = sum.FK_HorarioAlunosDisciplinaProfessor
            sumario.ListaAlunos = sum.ListaAlunos
            ' The same audit value u is used for the summary, the reason row, the planning save
            ' and the log, so all of them record the same user and IP.
            Dim u = UtilService.BuildBySubSonic(utilizador, ip, 50)
            sumario.Save(u)
            If sum.sumarioSemNumeracao Then
                If idMotivo > 0 Then
                    ' Loads the reason row already linked to this summary through its Fk_Sumario,
                    ' or gets an empty instance. Setting the foreign key again links a new
                    ' instance as well. This step uses Pk_ProfessorSumario, so it must run after
                    ' the summary save above.
                    Dim motivoNaoNumerado = New SumarioMotivoNaoNumerado(SumarioMotivoNaoNumerado.Columns.Fk_Sumario, sumario.Pk_ProfessorSumario)
                    motivoNaoNumerado.Fk_Sumario = sumario.Pk_ProfessorSumario
                    motivoNaoNumerado.Fk_Motivo = idMotivo
                    motivoNaoNumerado.Save(u)
                End If
            Else
                ' A numbered summary must not keep a reason for being unnumbered, so any linked
                ' reason row is deleted. An unnumbered summary with idMotivo 0 or less keeps
                ' whatever reason row it already had.
                SubSonic.ActiveRecord(Of SumarioMotivoNaoNumerado).Delete(SumarioMotivoNaoNumerado.Columns.Fk_Sumario, sumario.Pk_ProfessorSumario)
            End If
            Dim log = New LogService(u, ip)
            ' sucessoIntegracao is True only when the row was new before the save, so a newly
            ' inserted summary writes no log entry here.
            If Not sucessoIntegracao Then
                log.SumarioEditado(antigoSumario)
            End If
            ' A Nothing or empty list skips the planning save, which leaves existing planning
            ' links untouched.
            If Not lPlanificacoes Is Nothing AndAlso lPlanificacoes.Any() Then
                PlanificacaoParaSumarioService.SavePlanificacao(lPlanificacoes, sumario.Pk_ProfessorSumario, sumario.Fk_Turma, sumario.Fk_OfertaTurno, u, ip)
            End If
            Return sumario.Pk_ProfessorSumario
        End Function

        ''' <summary>
        ''' Single-professor form: it wraps the professor in a one-element array and replaces the
        ''' summary's signatures with that one professor.
        ''' </summary>
        Public Sub GravaAssinaturasProfsDosSumarios(pkSumario As Integer, pkProfessor As Integer, user As String, ip As String)
            GravaAssinaturasProfsDoSumario(pkSumario, {pkProfessor}, user, ip)
        End Sub
        ''' <summary>
        ''' Applies the same professor list to each summary in turn. Each summary's earlier
        ''' signatures are replaced, not merged.
        ''' </summary>
        Public Sub GravaAssinaturasProfsDosSumarios(pksSumario As IEnumerable(Of Integer), lPksProfs As IEnumerable(Of Integer), user As String, ip As String)
            For Each pkSumario In pksSumario
                GravaAssinaturasProfsDoSumario(pkSumario, lPksProfs, user, ip)
            Next
        End Sub
        ''' <summary>
        ''' Replaces all signature rows of a summary with one row per professor in the list. Key 0
        ''' is ignored. An empty list leaves the summary with no signatures. A professor listed
        ''' twice gets two rows. The delete and each insert are separate operations, so an error
        ''' partway through leaves only the rows written so far.
        ''' </summary>
        Public Sub GravaAssinaturasProfsDoSumario(pkSumario As Integer, lPksProfs As IEnumerable(Of Integer), user As String, ip As String)
            If pkSumario = 0 Then Exit Sub

            ApagaAssinaturasDoSumario(pkSumario)
            Dim u = UtilService.BuildBySubSonic(user, ip, 50)
            For Each pkProf In lPksProfs
                Dim assProf = New ProfessorPresenteSumario()
                assProf.Fk_Professor = pkProf
                assProf.Fk_ProfessorSumario = pkSumario
                assProf.Save(u)
            Next
        End Sub

        ''' <summary>
        ''' Sets the vocational module ID on a summary and on the absence records of its students.
        ''' If the summary belongs to a joint lesson, the change applies to every summary that
        ''' shares its joint key, and a module ID is resolved for each one. Nothing is done when
        ''' idSumario does not load an existing row.
        ''' </summary>
        Public Sub AlteraIDMatrizModuloVocacionalSumario(idSumario As Integer, IDMatrizModuloVocacional As Integer, numeroModulo As Integer, user As String, ip As String)
            Dim sumario = New ProfessorSumario(idSumario)
            Dim sum = sumario.SumarioAulasConjuntas
            ' VB string comparison treats Nothing as "", so a NULL joint key and an empty one both
            ' mark the summary as not joint.
            Dim temSumarioMultiplo = sum <> ""
            Dim u = UtilService.BuildBySubSonic(user, ip, 50)
            If sumario.IsNew Then Return

            Dim lSumarios As List(Of ProfessorSumario) = New List(Of ProfessorSumario)({sumario})
            If temSumarioMultiplo Then
                ' The collection is filtered on the same joint key, so the list also holds the
                ' starting summary itself.
                lSumarios = New ProfessorSumarioCollection().Where(ProfessorSumario.Columns.SumarioAulasConjuntas, sum).Load().GetList
            End If
            Dim servCurso = New Vocacional.CursoService()
            For Each s In lSumarios
                If temSumarioMultiplo Then
                    ' The resolved ID is written back into IDMatrizModuloVocacional and passed as
                    ' the last argument of the next lookup. Each summary's lookup therefore starts
                    ' from the previous summary's result, not from the value the caller passed.
                    IDMatrizModuloVocacional = servCurso.GetPk_MatrizModuloVocacional(s.Fk_Disciplina, s.Fk_Turma, numeroModulo, IDMatrizModuloVocacional)
                End If
                Dim turmaOfertaTurnos = {Tuple.Create(s.Fk_Turma, s.Fk_OfertaTurno)}.ToList()
                ' Fetches the students, with their absences, of this summary's single
                ' class/offering pair and time slot. The boolean argument passes whether this
                ' summary is part of a joint lesson.
                Dim lAlunos = GetAlunosDisciplinaComFaltas(turmaOfertaTurnos, s.Fk_Disciplina, s.DataSumario, s.HoraInicio, s.HoraTermo, {s.Fk_OfertaTurno}.ToList, s.SumarioAulasConjuntas <> "", s.Fk_OfertaTurno)
                ' Keeps only absences that have a primary key set, with each key taken once, so
                ' the IN list of the update below has no duplicates.
                Dim lFaltaIDs = lAlunos.SelectMany(Function(x) x.Faltas).Where(Function(x) x.PK_MatriculaFalta <> Nothing).Distinct(Function(x) x.PK_MatriculaFalta)
                ' Updates the matching absence rows directly. ModifiedOn is written as text in the
                ' form yyyyMMdd HH:mm:ss.fff, and ModifiedBy is set to the same audit value as the
                ' summary save.
                DB.Update(Of MatriculaFaltum)() _
                 .Set(MatriculaFaltum.Columns.Fk_MatrizModuloVocacional).EqualTo(IDMatrizModuloVocacional) _
                 .Set(MatriculaFaltum.Columns.ModifiedBy).EqualTo(u) _
                 .Set(MatriculaFaltum.Columns.ModifiedOn).EqualTo(Now.ToString("yyyyMMdd HH:mm:ss.fff")).
                 Where(MatriculaFaltum.Columns.Pk_MatriculaFalta).In(lFaltaIDs).
                 Execute()
                s.Fk_MatrizModuloVocacional = IDMatrizModuloVocacional
                s.Save(u)
            Next
        End Sub

        ''' <summary>
        ''' Deletes every signature row that points at the summary. GravaAssinaturasProfsDoSumario
        ''' calls this before it re-inserts signatures.
        ''' </summary>
        Public Sub ApagaAssinaturasDoSumario(pkSumario As Integer)
            SubSonic.ActiveRecord(Of ProfessorPresenteSumario).Delete(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario, pkSumario)
        End Sub

        ''' <summary>
        ''' Saves a joint-lesson summary for each class/offering pair and returns the resulting keys
        ''' in processing order. It returns an empty list when the DTO is not marked as a joint
        ''' lesson. The DTO's class, offering, key and module ID are overwritten on each pass, so
        ''' afterwards they hold the values of the last pair saved.
        ''' </summary>
        Public Function GravaSumarioProfessorAulasConjuntas(sum As DALDTOs.DTOSumarios, IdsTurmasEOfertasTurno As List(Of Tuple(Of Integer, Integer)), utilizador As String, ip As String, idMotivo As Integer, lPlanificacoes As List(Of PlanificacaoParaSumario)) As List(Of Integer)
            Dim pks = New List(Of Integer)
            If Not sum.AulaConjunta Then Return pks
            Dim u = UtilService.BuildBySubSonic(utilizador, ip, 50)
            Dim svSumario = New SumariosService()
            Dim normal = svSumario.Get_SumarioNormal(sum.FK_Disciplina, sum.FK_OfertaTurno, sum.FK_Turma, sum.DataSumario, sum.HoraInicio, sum.HoraTermo)
            ' If the ordinary summary for the DTO's own class and slot has no joint key yet, it is
            ' stamped with this one. The query below then picks it up and reuses it instead of
            ' inserting a duplicate. A key that does not load a row is skipped.
            If normal.SumarioAulasConjuntas = "" Then
                Dim sN = New ProfessorSumario(normal.PK_ProfessorSumario)
                If Not sN.IsNew Then
                    sN.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
                    sN.Save(u)
                End If
            End If
            Dim servCurso = New Vocacional.CursoService()
            ' VB anonymous types declared without Key are mutable. This is what lets Find return
            ' an item whose idSumario can be assigned in place. It also lets the items built below
            ' share this list's element type.
            Dim added = IdsTurmasEOfertasTurno.Select(Function(ids) New With {.idTurma = ids.Item1, .idOfertaTurno = ids.Item2, .idSumario = 0}).ToList()
            Dim dt = DB.Select($"{ProfessorSumario.Columns.Pk_ProfessorSumario} PK", $"{ProfessorSumario.Columns.Fk_Turma} Fk_Turma", $"{ProfessorSumario.Columns.Fk_OfertaTurno} Fk_OfertaTurno").From(ProfessorSumario.Schema) _
                .Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(sum.SumarioAulasConjuntas).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                Dim fkTurma = r.Try("Fk_Turma", 0)
                Dim fkOfertaTurno = r.Try("Fk_OfertaTurno", 0)
                Dim pkSumario = r.Try("PK", 0)
                ' Example: targets (10,3) and (11,4), and rows with this joint key PK 50 (10,3)
                ' and PK 51 (12,5). The list becomes (10,3,50), (11,4,0), (12,5,51), so 50 and 51
                ' are updated and (11,4) goes through the lookup or is inserted.
                Dim sa = added.Find(Function(x) x.idTurma = fkTurma AndAlso x.idOfertaTurno = fkOfertaTurno)
                If sa Is Nothing Then
                    Dim novoItem = New With {.idTurma = fkTurma, .idOfertaTurno = fkOfertaTurno, .idSumario = pkSumario}
                    added.Add(novoItem)
                Else
                    sa.idSumario = pkSumario
                End If
            Next

            For Each ot In added
                ' Pairs whose offering reads as 0 are never saved, and that includes existing rows
                ' with no offering value.
                If ot.idOfertaTurno = 0 Then
                    Continue For
                End If
                sum.FK_Turma = ot.idTurma
                sum.FK_OfertaTurno = ot.idOfertaTurno
                ' A pair with no known summary passes key 0, which makes GravaSumarioProfessor run
                ' its identifying-field lookup before inserting.
                sum.PK_ProfessorSumario = ot.idSumario
                If sum.FK_MatrizModuloVocacional > 0 Then
                    ' The module ID is re-resolved for each class from the module number. As in
                    ' AlteraIDMatrizModuloVocacionalSumario, each pass starts from the ID left by
                    ' the previous pass.
                    sum.FK_MatrizModuloVocacional = servCurso.GetPk_MatrizModuloVocacional(sum.FK_Disciplina, sum.FK_Turma, sum.NumeroModulo, sum.FK_MatrizModuloVocacional)
                End If
                pks.Add(GravaSumarioProfessor(sum, utilizador, ip, idMotivo, lPlanificacoes))
            Next
            Return pks
        End Function

        ''' <summary>
        ''' Works like ListarPKSumario but on SumariosNaoIntegrado, whose column names differ. The
        ''' vocational module is not part of the match here.
        ''' </summary>
        Private Function ListarPKSumarioNaoIntegrado(sum As DALDTOs.DTOSumarios) As Integer
            Using v = SQL.Q(BdItem.BASICO,
                            $"{DB.Select(SumariosNaoIntegrado.Columns.Pk_SumarioNaoIntegrado).From(SumariosNaoIntegrado.Schema).BuildSqlStatement()} WHERE {SumariosNaoIntegrado.Columns.DataSumario} = @DataSumario " _
                            & $" AND {SumariosNaoIntegrado.Columns.Fk_ProfessorDoSumario} = @FK_Professor " _
                            & $" AND {SumariosNaoIntegrado.Columns.Fk_Turma} = @FK_Turma " _
                            & $" AND {SumariosNaoIntegrado.Columns.Fk_DisciplinaDoSumario} = @FK_Disciplina " _
                            & $" AND ISNULL({SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario}, 0) = @FK_OfertaTurno " _
                            & $" AND ISNULL({SumariosNaoIntegrado.Columns.Fk_ProfessorAQuemVaiSubstituir}, 0) = @FK_ProfessorQueFoiSubstituido " _
                            & $" AND ISNULL({SumariosNaoIntegrado.Columns.Fk_DisciplinaSubstituida}, 0) = @FK_DisciplinaQueFoiSubstituida " _
                            & $" AND ISNULL({SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDiscSubstituida}, 0) = @FK_OfertaTurnoDiscSubstituida " _
                            & $" AND {SumariosNaoIntegrado.Columns.HoraInicio} = @HoraInicio " _
                            & $" AND {SumariosNaoIntegrado.Columns.HoraTermo} = @HoraTermo ",
                            SQL.Parameter(Of DateTime)("DataSumario", sum.DataSumario.Date),
                            SQL.Parameter(Of Integer)("FK_Professor", sum.FK_Professor),
                            SQL.Parameter(Of Integer)("FK_Turma", sum.FK_Turma),
                            SQL.Parameter(Of Integer)("FK_Disciplina", sum.FK_Disciplina),
                            SQL.Parameter(Of Integer)("FK_OfertaTurno", sum.FK_OfertaTurno),
                            SQL.Parameter(Of Integer)("FK_ProfessorQueFoiSubstituido", sum.FK_ProfessorQueFoiSubstituido),
                            SQL.Parameter(Of Integer)("FK_DisciplinaQueFoiSubstituida", sum.FK_DisciplinaQueFoiSubstituida),
                            SQL.Parameter(Of Integer)("FK_OfertaTurnoDiscSubstituida", sum.FK_OfertaTurnoDiscSubstituida),
                            SQL.Parameter(Of String)("HoraInicio", sum.HoraInicio),
                            SQL.Parameter(Of String)("HoraTermo", sum.HoraTermo))
                Return v.FirstCell(Of Integer)(0)
            End Using
        End Function

        ''' <summary>
        ''' Mirrors GravaSumarioProfessor for SumariosNaoIntegrado. Here PK_ProfessorSumario in the
        ''' DTO holds a SumariosNaoIntegrado key. DataGravacao comes from the DTO with its time
        ''' removed, not from the current time. NumeroSumario is copied, and there is no handling of
        ''' reason rows or planning.
        ''' </summary>
        Public Function GravaSumarioProfessorNaoIntegrado(sum As DALDTOs.DTOSumarios, utilizador As String, ip As String) As Integer
            Dim sumario = New SumariosNaoIntegrado(sum.PK_ProfessorSumario)
            If sumario.IsNew Then
                Dim temSumario = ListarPKSumarioNaoIntegrado(sum)
                If sum.PK_ProfessorSumario <> temSumario Then
                    sum.PK_ProfessorSumario = temSumario
                    sumario = New SumariosNaoIntegrado(sum.PK_ProfessorSumario)
                End If
            End If
            Dim antigoSumarioNaoIntegrado = sumario.Clone()
            Dim sucessoIntegracao = sumario.IsNew
            sumario.Fk_ProfessorDoSumario = sum.FK_Professor
            sumario.DataSumario = sum.DataSumario.Date
            sumario.Fk_Turma = sum.FK_Turma
            sumario.Fk_DisciplinaDoSumario = sum.FK_Disciplina
            sumario.NumeroSumario = sum.NumeroSumario
            sumario.DescricaoSumario = sum.DescricaoSumario
            sumario.DataGravacao = sum.DataGravacao.Date
            sumario.Fk_OfertaTurnoDoSumario = sum.FK_OfertaTurno
            sumario.Fk_ProfessorAQuemVaiSubstituir = sum.FK_ProfessorQueFoiSubstituido
            sumario.Fk_DisciplinaSubstituida = sum.FK_DisciplinaQueFoiSubstituida
            sumario.Fk_OfertaTurnoDiscSubstituida = sum.FK_OfertaTurnoDiscSubstituida
            sumario.SumarioAulasConjuntas = sum.SumarioAulasConjuntas
            sumario.HoraInicio = sum.HoraInicio
            sumario.HoraTermo = sum.HoraTermo
            Dim u = UtilService.BuildBySubSonic(utilizador, ip, 50)
            sumario.Save(u)
            Dim log = New LogService(u, ip)
            ' Unlike GravaSumarioProfessor, both cases are logged. A new record is logged after
            ' the save, so the logged record carries its new key, and an edit logs the pre-edit
            ' clone.
            If sucessoIntegracao Then
                log.SumarioNaoIntegradoNovo(sumario)
            Else
                log.SumarioNaoIntegradoEditado(antigoSumarioNaoIntegrado)
            End If
            Return sumario.Pk_SumarioNaoIntegrado
        End Function
#End Region

    End Class
End Namespace
