' Reads and saves the data needed to carry school enrolments (matrículas) into a new school year,
' using SubSonic queries over the DALENSINOBASICO and DALIDENT databases and DALMISI reference
' tables, and returns dictionaries, lists and DTOs to the caller. GetListaMatriculas drives the
' main path: it loads current-year matriculas and pre-registered new students, adds renewal
' choices, foreign-language lines, next-year matriculas and parish names, and merges everything
' into one sorted list of DTOMatriculaAProcessar. SaveAluno writes a new student to both
' PreRegistoAluno and IdentAluno under one process number, which is what lets ListaAlunosNovos
' later join the two tables. GetListaNovasTurmasCicloEscolhido builds per-turma counts from one
' raw SQL join. The class has no fields, so each call works only from its arguments and the
' database.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports System.Data.SqlClient
Imports TalroZo.Consulta
Imports MilaLia.Core
Imports InovarDal
Imports System.Linq
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico
    Public Class ProcessarMatriculasService
        ''' <summary>
        ''' Maps FK_Ano values 5 to 16 to the labels "1º" to "12º", so the label number is always
        ''' fkano - 4. For example, FK_Ano 9 gives "5º". This is the same shift used for anoescolar
        ''' in GetListaNovasTurmasCicloEscolhido. Any value outside 5–16, including 0 or a negative
        ''' number, falls through the Select Case and returns an empty string.
        ''' </summary>
        Private Function GetNomeAno(fkano As Integer) As String
            Select Case fkano
                Case 5
                    Return "1º"
                Case 6
                    Return "2º"
                Case 7
                    Return "3º"
                Case 8
                    Return "4º"
                Case 9
                    Return "5º"
                Case 10
                    Return "6º"
                Case 11
                    Return "7º"
                Case 12
                    Return "8º"
                Case 13
                    Return "9º"
                Case 14
                    Return "10º"
                Case 15
                    Return "11º"
                Case 16
                    Return "12º"
            End Select
            Return ""
        End Function


        ''' <summary>
        ''' Returns the disciplines that appear in a curriculum matrix with option group 22 for a
        ''' course of teaching level 3, keyed by discipline id with the full name as value.
        ''' </summary>
        Function GetListaLinguasEstrangeirasI() As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)

            ' The two inner joins can return the same discipline once for each course matrix it
            ' belongs to. The dictionary indexer further down overwrites the entry, so duplicates
            ' collapse into one key instead of throwing, as Add would.
            Dim queryLinguas As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso) _
               .From(Disciplina.Schema) _
               .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
               .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
               .Where(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(22). _
                    And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(3)
            Dim dst As DataSet = queryLinguas.ExecuteDataSet

            For Each rw As DataRow In dst.Tables(0).Rows
                ' Try falls back to 0 for a missing id and to "" for a missing name. A row with no
                ' id would therefore be stored under key 0.
                result(rw.Try(Disciplina.Columns.Pk_Disciplina, 0)) = rw.Try(Disciplina.Columns.NomeExtenso, "")
            Next

            Return result
        End Function

        ''' <summary>
        ''' Works the same way as GetListaLinguasEstrangeirasI but filters on option group 24 and
        ''' teaching level 4. Duplicate disciplines from several course matrices collapse into one
        ''' key in the same way.
        ''' </summary>
        Function GetListaLinguasEstrangeirasII() As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)

            Dim queryLinguas As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso) _
               .From(Disciplina.Schema) _
               .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
               .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
               .Where(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(24). _
                    And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(4)
            Dim dst As DataSet = queryLinguas.ExecuteDataSet

            For Each rw As DataRow In dst.Tables(0).Rows
                result(rw.Try(Disciplina.Columns.Pk_Disciplina, 0)) = rw.Try(Disciplina.Columns.NomeExtenso, "")
            Next

            Return result
        End Function

        ''' <summary>
        ''' Returns the disciplines offered by the school in panolectivo that are flagged for use in
        ''' the year given by anofuturo. That year picks which of the three Uso columns is read.
        ''' </summary>
        Function GetListaAreaCurricular(panolectivo As Integer, anofuturo As Integer) As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)
            Dim ColumnName As String = ""
            ' All three Uso flags are fetched in one query so that the Select Case below only has
            ' to choose a column name. It does not need another query for each year.
            Dim dtb As DataTable = DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, DisciplinasOfertaEscola.Columns.Uso7Ano, DisciplinasOfertaEscola.Columns.Uso8Ano, DisciplinasOfertaEscola.Columns.Uso9Ano) _
            .From(Disciplina.Schema) _
            .InnerJoin(DisciplinasOfertaEscola.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(panolectivo).ExecuteDataSet.Tables(0)

            ' Only anofuturo 7, 8 and 9 set ColumnName. Any other value leaves it as the empty
            ' string set above, and the loop then indexes the row by that name. Callers therefore
            ' need to pass 7, 8 or 9.
            Select Case anofuturo
                Case 7
                    ColumnName = DisciplinasOfertaEscola.Columns.Uso7Ano
                Case 8
                    ColumnName = DisciplinasOfertaEscola.Columns.Uso8Ano
                Case 9
                    ColumnName = DisciplinasOfertaEscola.Columns.Uso9Ano
            End Select


            For Each rw As DataRow In dtb.Rows
                ' A DBNull flag is skipped outright. Only a flag that reads as True adds the
                ' discipline, so both null and False leave it out.
                If rw(ColumnName) IsNot DBNull.Value Then
                    If rw.Try(Of Boolean)(ColumnName, False) Then
                        result(rw.Try(Disciplina.Columns.Pk_Disciplina, 0)) = rw.Try(Disciplina.Columns.NomeExtenso, "")
                    End If
                End If

            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns the teaching levels 1–4 that some school of the agrupamento offers and that have
        ''' at least one matricula. Each level maps to its abbreviation, and level 1 gets a
        ''' "Creche/" prefix.
        ''' </summary>
        Function GetNiveisEnsinoEscolaComMatricula() As Dictionary(Of Integer, String)
            Const CRECHE As Integer = 1

            Dim result As New Dictionary(Of Integer, String)

            ' Asks for DISTINCT in SQL and also applies the Distinct extension, so each level id
            ' appears once in the list that is filtered next.
            Dim lniveisensino As List(Of Integer) = DALIDENT.DB.Select("DISTINCT " & EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).From(EscolasAgrupamentoNivelEnsino.Schema) _
                .Where(EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).In({1, 2, 3, 4}) _
                .ExecuteDataSet.Tables(0).Distinct(Of Integer)(EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).ToList

            ' Removes every level with no matricula. VerificaSeExisteMatriculasNoNivel runs its
            ' own queries for each candidate level, so this line may cost up to one query per
            ' school year of each of the four levels.
            lniveisensino.RemoveAll(Function(x) VerificaSeExisteMatriculasNoNivel(x) = False)

            ' Level names come from the DALMISI reference table rather than DALIDENT. Only ids
            ' left after the RemoveAll are requested.
            Dim dst As DataSet = DALMISI.DB.Select(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino, DALMISI.NivelEnsino.Columns.Abreviatura) _
                .From(DALMISI.NivelEnsino.Schema) _
                .Where(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino).In(lniveisensino) _
                .ExecuteDataSet

            For Each rw As DataRow In dst.Tables(0).Rows
                Dim ifensino As Integer = rw.Try(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino, 0)
                ' For level 1 (CRECHE) the abbreviation is prefixed, so an abbreviation A becomes
                ' "Creche/A". Every other level keeps its abbreviation unchanged.
                result(ifensino) =
                    If(ifensino = CRECHE, "Creche/", "") &
                    rw.Try(DALMISI.NivelEnsino.Columns.Abreviatura, "")
            Next

            Return result
        End Function

        ''' <summary>
        ''' Returns True as soon as one matricula is found whose Fk_Nivel equals one of the
        ''' NomeAnoEscolar ids of level pknivel. It returns False when the level has no school
        ''' years, or when none of its years has a matricula.
        ''' </summary>
        Function VerificaSeExisteMatriculasNoNivel(pknivel As Integer) As Boolean
            For Each nae As NomeAnoEscolar In New NomeAnoEscolarCollection().Where(NomeAnoEscolar.Columns.Fk_NivelEnsino, pknivel).Load()
                ' The Matricula constructor that takes a column and a value loads a row matching
                ' that column. IsNew = False means a row was found. Using disposes the object even
                ' when the loop returns early from inside it.
                Using dm As New Matricula(Matricula.Columns.Fk_Nivel, nae.Pk_NomeAnoEscolar)
                    If dm.IsNew = False Then
                        Return True
                    End If
                End Using
            Next

            Return False
        End Function

        ''' <summary>
        ''' Returns school years 1 to 13 keyed by id with their Designacao. BETWEEN in SQL includes
        ''' both ends, so ids 1 and 13 are part of the result.
        ''' </summary>
        Function GetListaAnosEscolares() As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)

            Dim dst As DataSet = DALIDENT.DB.Select(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, NomeAnoEscolar.Columns.Designacao) _
                .From(NomeAnoEscolar.Schema) _
                .Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).IsBetweenAnd(1, 13) _
                .ExecuteDataSet

            For Each rw As DataRow In dst.Tables(0).Rows
                result(rw.Try(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)) = rw.Try(NomeAnoEscolar.Columns.Designacao, "")
            Next

            Return result
        End Function

        ''' <summary>
        ''' Looks up the process number of the student whose alternative identity document equals
        ''' docid, read as a single scalar from IdentAluno.
        ''' </summary>
        Function GetNProcessoDocID(docid As String) As Integer
            Return DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso) _
                .From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.OutroDocIdent).IsEqualTo(docid) _
                .ExecuteScalar(Of Integer)


        End Function

        ''' <summary>
        ''' Gives a new student a free process number for pkEscola and saves them twice: first as a
        ''' PreRegistoAluno row for anolectivo, then as an IdentAluno row. The DTO is passed ByRef
        ''' and its NProcesso is overwritten, so the caller sees the number that was assigned. Both
        ''' rows share that number, which ListaAlunosNovos uses to join them. GetPKALunoCriado can
        ''' look the student up by it once this method returns.
        ''' </summary>
        Sub SaveAluno(ByRef nA As DTONovoAluno, sexofeminino As Boolean, anolectivo As Integer, pkEscola As Integer)
            Dim ALunoSErvice As New TalroZo.GLOBAL_.AlunoService

            ' The number must be taken before either save, because it is written to both tables
            ' and is also the key used to load the IdentAluno row further down.
            nA.NProcesso = ALunoSErvice.DaNumeroProcessoDisponivel(pkEscola)

            ' Loaded by nA.PK_NovoAluno, so an existing pre-registo with that key is updated, not
            ' duplicated.
            Dim pra As New PreRegistoAluno(nA.PK_NovoAluno)
            pra.NProcesso = nA.NProcesso
            pra.DocID = nA.DocID
            pra.Nome = nA.Nome
            pra.AnoAnterior = nA.AnoAnterior
            pra.Transita = nA.Transita
            pra.Lei = nA.LEI
            pra.Leii = nA.LEII
            pra.Rm = nA.RM
            pra.RMDesc = nA.RMDesc
            pra.Distrito = nA.Distrito
            pra.Concelho = nA.Concelho
            pra.Freguesia = nA.Freguesia
            pra.Id_TipoDocID = nA.TipoDocID
            pra.AnoLectivo = anolectivo
            pra.CodMisiEscolaOrigem = nA.CodMisiEscolaOrigem
            pra.NomeEscolaOrigem = nA.NomeEscolaOrigem
            pra.Save()

            ' IdentAluno is loaded by NumeroProcesso, not by primary key. If a row with the newly
            ' assigned number already exists, its fields are overwritten; otherwise a new row is
            ' filled.
            Dim di As New IdentAluno(IdentAluno.Columns.NumeroProcesso, nA.NProcesso)
            di.OutroDocIdent = nA.DocID
            di.NumeroProcesso = nA.NProcesso
            di.Nome = nA.Nome
            di.Id_Freguesia_Residencia = nA.Freguesia
            di.Nascimento = nA.DataNascimento
            di.Id_TipoDocIdent = nA.TipoDocID
            ' Sex is stored as "F" or "M". GetListaNovasTurmasCicloEscolhido counts only "M" as
            ' male and every other value, including a missing one, as female.
            di.Sexo = If(sexofeminino, "F", "M")
            di.Fk_Escola = pkEscola
            di.Save()
        End Sub

        ''' <summary>
        ''' Returns the IdentAluno primary key for a process number. It is meant to be called after
        ''' SaveAluno, which stores the student under that number.
        ''' </summary>
        Function GetPKALunoCriado(nprocesso As Integer) As Integer
            Return DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno) _
            .From(IdentAluno.Schema) _
            .Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(nprocesso) _
            .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Reads the parish name from the DALMISI reference table. Using disposes the record once
        ''' the name has been returned.
        ''' </summary>
        Function GetNomeFreguesiaAlunoCriado(pkfreguesia As Integer) As String
            Using df As New DALMISI.Freguesias_Misi(pkfreguesia)
                Return df.Freguesia
            End Using

        End Function

        ''' <summary>
        ''' Deletes every LinhaMatricula of the given matriculas before the matriculas themselves.
        ''' This order means no line is left pointing at a deleted matricula. The two deletes run as
        ''' separate commands with no shared transaction in this code.
        ''' </summary>
        Sub ApagarMatriculasErradas(lremovermats As List(Of Integer))
            DALENSINOBASICO.DB.Delete.From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Fk_Matricula).In(lremovermats).Execute()
            DALENSINOBASICO.DB.Delete.From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).In(lremovermats).Execute()
        End Sub

        ''' <summary>
        ''' Builds one DTOCountInfoTurmas for each turma that has active matriculas
        ''' (FK_SituacaoMatricula = 1) in the given level and year. It counts students by sex,
        ''' repetition, disciplines 12 to 16, and discipline/option-group pairs. All data is read up
        ''' front in a few queries and then filtered in memory for each turma.
        ''' </summary>
        Function GetListaNovasTurmasCicloEscolhido(anolectivo As Integer, nivelensino As Integer) As List(Of DTOCountInfoTurmas)
            Dim res As New List(Of DTOCountInfoTurmas)
            Dim servicetur As New TurmaService
            Dim lanos = New List(Of Integer)
            Select Case nivelensino
                Case 1
                    lanos.AddRange({1, 2, 3, 4})
                Case 2
                    lanos.AddRange({5, 6, 7, 8})
                Case 3
                    lanos.AddRange({9, 10})
                Case 4
                    lanos.AddRange({11, 12, 13})
            End Select

            ' Returns one row per matricula line, so a student appears once for every discipline
            ' they take. The loops below therefore use Distinct on FK_Aluno to count people, and
            ' filter by FK_Disciplina for discipline counts.
            Dim sqlview = "select PK_Turma, FK_Ano, Designacao, M_Matricula.FK_Aluno, FK_Disciplina, FK_GrupoOpcaoDisciplinar from M_Turma " &
                  "join M_Matricula  on PK_Turma = FK_Turma " &
                  "join M_LinhaMatricula on PK_Matricula = FK_Matricula " &
                  "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " &
                  "join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular " &
                  "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
                  "join C_Curso on FK_Curso = PK_Curso " &
                  "where FK_NivelEnsino = @nivelensino and AnoLectivo = @anolectivo and FK_SituacaoMatricula = " & 1 & "order by FK_Ano"

            Dim GSrv As New TalroZo.GLOBAL_.UtilService

            ' nivelensino and anolectivo are passed as SQL parameters rather than concatenated
            ' into the text.
            Dim dts As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlview,
                                          SQL.Parameter(Of Integer)("nivelensino", nivelensino),
                                          SQL.Parameter(Of Integer)("anolectivo", anolectivo))
            Dim lidsturmas = dts.Distinct(Of Integer)("PK_Turma")
            Dim lidsalunos = dts.Distinct(Of Integer)("FK_Aluno")
            ' Sex and previous-year matriculas are fetched once for every student of the level.
            ' They are then looked up with DataTable.Select inside the loop, which avoids one
            ' query per student.
            Dim dtsex As DataTable = GetSexoAlunos(lidsalunos)

            ' The repetition check compares this year's turma against the student's matricula in
            ' the year before. So anolectivo N looks at matriculas in turmas of year N - 1.
            Dim anoanterior As Integer = anolectivo - 1

            Dim dtre As DataTable = GetSituacaoReprovacaoAlunos(lidsalunos, anoanterior)

            ' The keys of this dictionary are the discipline ids that get per-group counts in
            ' dmatquant below. Lines for other disciplines are not counted there.
            Dim lidsdisciplinas = servicetur.DaListaIdsDisciplinasVariasTurmas(lidsturmas)
            For Each idturma As Integer In lidsturmas
                ' Maps discipline id to option-group id to number of students. It is rebuilt for
                ' each turma and handed to the DTO.
                Dim dmatquant As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
                Dim totalm As Integer = 0
                Dim totalf As Integer = 0
                Dim totaltransita As Integer = 0
                Dim totalrepetentes As Integer = 0
                Dim totalart As Integer = 0
                Dim totalcom As Integer = 0
                Dim totalcie As Integer = 0
                Dim totalfili As Integer = 0
                Dim totaloutros As Integer = 0
                Dim totalfhi As Integer = 0

                Dim drws As DataRow() = dts.Select(Turma.Columns.Pk_Turma & " = " & idturma)

                ' A turma id taken from the same table always has rows, so this skip only guards
                ' against an empty filter result.
                If drws.Length = 0 Then
                    Continue For
                End If
                Dim drw As DataRow = drws(0)

                Dim fkAno As Integer = drw("FK_Ano")
                ' FK_Ano 5 and above is shifted down by 4, so FK_Ano 9 gives year 5. Values below 5
                ' are kept as they are.
                Dim anoescolar = If(fkAno > 4, fkAno - 4, fkAno)
                Dim designacao As String = drw("Designacao")
                ' totaltransita goes up once for each distinct student, so it ends equal to the
                ' number of students in the turma.
                Dim lidsalclasse = drws.Distinct("FK_Aluno").ToList()
                For Each idaluno As Integer In lidsalclasse
                    totaltransita += 1
                    ' A student missing from IdentAluno keeps asexo = "" and is therefore counted
                    ' in totalf by the Else branch.
                    Dim drws2 As DataRow() = dtsex.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idaluno)
                    Dim asexo As String = ""
                    If drws2.Length > 0 Then
                        asexo = GSrv.TryGetValue(Of String)(drws2(0)("Sexo"), "")
                    End If

                    If asexo = "M" Then
                        totalm += 1
                    Else
                        totalf += 1
                    End If

                    Dim rowsReprovacao As DataRow() = dtre.Select(Matricula.Columns.Fk_Aluno & " = " & idaluno)
                    ' Only the first previous-year matricula is checked. The student counts as
                    ' repeating when its Fk_Nivel equals this turma's FK_Ano. For example, a
                    ' student in an FK_Ano 7 turma with a previous-year Fk_Nivel of 7 adds 1 to
                    ' totalrepetentes.
                    If rowsReprovacao.Length > 0 AndAlso rowsReprovacao(0).Try(Matricula.Columns.Fk_Nivel, 0) = fkAno Then
                        totalrepetentes += 1
                    End If

                    ' These are all of this student's discipline lines in this turma. The checks
                    ' below only ask whether at least one line exists, so each student adds at
                    ' most 1 to each of the four totals.
                    Dim drwsaluno As IEnumerable(Of DataRow) = From x In drws
                                                               Where x.Try("FK_Aluno", 0) = idaluno

                    ' Discipline ids map to counters as follows: 13 to totalart, 14 to totalcom,
                    ' 15 to totalfili and 16 to totalcie.
                    Dim grepele = From x In drwsaluno
                                  Where x.Try("FK_Disciplina", 0) = 13
                    If grepele.Count > 0 Then
                        totalart += 1
                    End If
                    grepele = From x In drwsaluno
                              Where x.Try("FK_Disciplina", 0) = 14
                    If grepele.Count > 0 Then
                        totalcom += 1
                    End If
                    grepele = From x In drwsaluno
                              Where x.Try("FK_Disciplina", 0) = 15
                    If grepele.Count > 0 Then
                        totalfili += 1
                    End If
                    grepele = From x In drwsaluno
                              Where x.Try("FK_Disciplina", 0) = 16
                    If grepele.Count > 0 Then
                        totalcie += 1
                    End If

                    Dim dvrws As IEnumerable(Of DataRow) = From x In drwsaluno
                                                           Where lidsdisciplinas.Keys.Contains(x.Try("FK_Disciplina", 0))

                    For Each drwdiscana As DataRow In dvrws
                        Dim pkdisc As Integer = drwdiscana("FK_Disciplina")
                        ' A null option group is read as 0, so those lines are counted under group
                        ' key 0. Both dictionary levels are created on first use so that the +=
                        ' never finds a missing key.
                        Dim pkgrupod As Integer = drwdiscana.Try("FK_GrupoOpcaoDisciplinar", 0)
                        If Not dmatquant.ContainsKey(pkdisc) Then
                            dmatquant(pkdisc) = New Dictionary(Of Integer, Integer)
                        End If
                        If Not dmatquant(pkdisc).ContainsKey(pkgrupod) Then dmatquant(pkdisc).Add(pkgrupod, 0)
                        dmatquant(pkdisc)(pkgrupod) += 1

                    Next

                    ' Any line with discipline 12 adds the student once to totalfhi.
                    Dim dvrws2 As IEnumerable(Of DataRow) = From x In drwsaluno
                                                            Where x.Try("FK_Disciplina", 0) = 12
                    If dvrws2.Count() > 0 Then
                        totalfhi += 1
                    End If
                Next

                res.Add(New DTOCountInfoTurmas(idturma, anoescolar, designacao, totalm, totalf, totaltransita, totalrepetentes, totalart, totalcom, totalcie, totalfili, totaloutros, dmatquant, totalfhi))
            Next

            ' Enumerable.OrderBy is a stable sort, so the second OrderBy sets the primary key
            ' AnoTurma and keeps the earlier DesignacaoTurma order inside each year. The result is
            ' turmas sorted by year, then by designation.
            Return res.OrderBy(Function(X) X.DesignacaoTurma).OrderBy(Function(y) y.AnoTurma).ToList()

        End Function

        ''' <summary>
        ''' Maps each discipline to the option groups it has in the curriculum matrices offered to
        ''' the given turmas. A discipline in several groups gets several entries in its list.
        ''' </summary>
        Function GetDcDisciplinaGrupoOpcaoDisciplinar(lidsdisciplinas As List(Of Integer), lidsturmas As List(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
            Dim dcdiscgrup As New Dictionary(Of Integer, List(Of Integer))
            Dim dtgrupodisc As DataTable = DALENSINOBASICO.DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
           .From(MatrizCurricular.Schema) _
           .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
           .Where(OfertaCurricular.Columns.Fk_Turma).In(lidsturmas). _
            And(MatrizCurricular.Columns.Fk_Disciplina).In(lidsdisciplinas) _
           .ExecuteDataSet.Tables(0)
            dtgrupodisc.UnNullify()
            For Each drw As DataRow In dtgrupodisc.Rows
                Dim fkdisc As Integer = drw.Try("Fk_Disciplina", 0)
                ' A group missing from the row reads as 0, so 0 can appear in a discipline's list.
                Dim fkgrupodisc As Integer = drw.Try("Fk_GrupoOpcaoDisciplinar", 0)
                If Not dcdiscgrup.ContainsKey(fkdisc) Then dcdiscgrup.Add(fkdisc, New List(Of Integer))
                dcdiscgrup(fkdisc).Add(fkgrupodisc)
            Next

            Return dcdiscgrup
        End Function

        ''' <summary>
        ''' Returns each discipline id offered by the school in anolectivo once. The result is the
        ''' type GetListaOfertasEscola takes as its filter.
        ''' </summary>
        Function GetListaIdsDiscOferta(anolectivo As Integer) As List(Of Integer)
            Return DALENSINOBASICO.DB.Select(DisciplinasOfertaEscola.Columns.Fk_Disciplina).From(DisciplinasOfertaEscola.Schema) _
                    .Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                    .ExecuteDataSet().Tables(0).Distinct(DisciplinasOfertaEscola.Columns.Fk_Disciplina)
        End Function

        ''' <summary>
        ''' Returns the short names of the disciplines offered in anolectivo, limited to the ids in
        ''' lDiscOferta and keyed by discipline id.
        ''' </summary>
        Function GetListaOfertasEscola(anolectivo As Integer, lDiscOferta As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)

            Using dst As DataTable = DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeReduzido) _
                    .From(Disciplina.Schema) _
                    .InnerJoin(DisciplinasOfertaEscola.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                    .Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                    .And(Disciplina.Columns.Pk_Disciplina).In(lDiscOferta) _
                    .ExecuteDataSet.Tables(0)


                For Each rw As DataRow In dst.Rows
                    res(rw.Try(Disciplina.Columns.Pk_Disciplina, 0)) = _
                        rw.Try(Disciplina.Columns.NomeReduzido, "")
                Next
            End Using

            Return res
        End Function

        ''' <summary>
        ''' Returns only the id and Sex columns, used for the DataTable.Select lookups in
        ''' GetListaNovasTurmasCicloEscolhido.
        ''' </summary>
        Private Function GetSexoAlunos(lIDalunos As List(Of Integer)) As DataTable
            Return DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Sexo) _
                .From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(lIDalunos) _
                .ExecuteDataSet.Tables(0)

        End Function

        ''' <summary>
        ''' Returns each student's matriculas in turmas of the given year with their Fk_Nivel. A
        ''' student with several matriculas that year gets several rows.
        ''' </summary>
        Private Function GetSituacaoReprovacaoAlunos(lIDalunos As List(Of Integer), anolectivoanterior As Integer) As DataTable
            Return DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Nivel) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(lIDalunos).
                 And(Turma.Columns.AnoLectivo).IsEqualTo(anolectivoanterior) _
                .ExecuteDataSet.Tables(0)
        End Function


        ''' <summary>
        ''' Returns every turma of anolectivo as typed Turma objects, with no filter on level.
        ''' </summary>
        Function GetListaNovasTurmas(anolectivo As Integer) As List(Of Turma)
            Return DALENSINOBASICO.DB.Select().From(Turma.Schema) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                .ExecuteAsCollection(Of TurmaCollection)().GetList()
        End Function

        Private Function GetListaAlunos(lIDalunos As List(Of Integer)) As List(Of IdentAluno)
            Return DALIDENT.DB.Select().From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(lIDalunos) _
                .ExecuteAsCollection(Of IdentAlunoCollection)().GetList()
        End Function

        Private Function GetListaTurmas(lIdTurmas As List(Of Integer)) As List(Of Turma)
            Return DALENSINOBASICO.DB.Select().From(Turma.Schema) _
                .Where(Turma.Columns.Pk_Turma).In(lIdTurmas) _
                .ExecuteAsCollection(Of TurmaCollection)().GetList()
        End Function

        ''' <summary>
        ''' Main entry point. It combines students already enrolled in anolectivo with
        ''' pre-registered new students for the given level and returns them sorted by
        ''' ComparadorDTOMatriculasaProcessar. Only level 1 sets recriar, which also merges in the
        ''' students and new students of level id 22 and switches GetInfoAlunos to its epre
        ''' handling.
        ''' </summary>
        Function GetListaMatriculas(anolectivo As Integer, nivelEnsino As Integer, lturmas As List(Of Turma)) As List(Of DTOMatriculaAProcessar)
            Dim recriar As Boolean = If(nivelEnsino = 1, True, False)

            Dim listaalunos = ListaAlunosTodos(anolectivo, nivelEnsino)
            Dim listanovos = ListaAlunosNovos(nivelEnsino, anolectivo)

            If recriar Then
                ' DataTable.Merge appends the level 22 rows to the same table, so GetInfoAlunos
                ' handles both sets in one pass.
                listaalunos.Merge(ListaAlunosTodos(anolectivo, 22))
                listanovos.Merge(ListaAlunosNovos(22, anolectivo))
            End If

            Dim lmatrics = GetInfoAlunos(listaalunos, anolectivo, recriar, nivelEnsino, lturmas)
            ' New students are built separately because their data comes from PreRegistoAluno
            ' columns rather than from a current matricula and turma.
            Dim lnovos = GetInfoAlunosNovos(listanovos, lturmas, anolectivo)

            lmatrics.AddRange(lnovos)
            lmatrics.Sort(New ComparadorDTOMatriculasaProcessar)

            Return lmatrics
        End Function

        ''' <summary>
        ''' Returns the students' matriculas in anolectivo for the school years of the given level,
        ''' excluding situacao values 3, 5, 7 and 11. Fk_Nivel is aliased as Fk_Ano, so
        ''' GetInfoAlunos reads the matricula's year under the turma's column name.
        ''' </summary>
        Private Function ListaAlunosTodos(anolectivo As Integer, nivelEnsino As Integer) As DataTable
            Dim lanos = (New CurriculosServiceNovoLayout).DaListaAnosNivelEnsino(nivelEnsino, False, 0)
            Dim iQry As SubSonic.Constraint = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Turma.Columns.Pk_Turma, Matricula.Columns.Fk_Nivel + " Fk_Ano", Matricula.Columns.Fk_EncarregadoEducacao, Turma.Columns.Fk_Escola, Matricula.Columns.TransitaExtenso) _
               .From(Turma.Schema) _
               .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
               .Where(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                    And(Matricula.Columns.Fk_Nivel)

            ' The school-year ids come from the NomeAnoEscolar records returned by
            ' CurriculosServiceNovoLayout for this level.
            Using dts2 As DataTable = iQry.In(lanos.Select(Function(x) x.PK_NomeAnoEscolar)).And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn({3, 5, 7, 11}).ExecuteDataSet.Tables(0)
                Return dts2
            End Using

        End Function

        ''' <summary>
        ''' Returns students pre-registered for anolectivo whose previous year falls in the level's
        ''' year range: 1–4 for level 1, 5–8 for level 2, 9–10 for level 3 and 11–13 for level 4.
        ''' Any other level leaves lanos empty.
        ''' </summary>
        Function ListaAlunosNovos(nivelEnsino As Integer, anolectivo As Integer) As DataTable
            Dim lanos As New List(Of Integer)
            Select Case nivelEnsino
                Case 1
                    lanos.AddRange({1, 2, 3, 4})
                Case 2
                    lanos.AddRange({5, 6, 7, 8})
                Case 3
                    lanos.AddRange({9, 10})
                Case 4
                    lanos.AddRange({11, 12, 13})
            End Select

            ' The inner join on process number returns a pre-registo only once SaveAluno has
            ' written the matching IdentAluno row. DISTINCT collapses duplicate join rows.
            Dim dtnovos As DataTable = DALENSINOBASICO.DB.Select(" DISTINCT " & IdentAluno.Columns.Pk_IdentAluno,
                                                 PreRegistoAluno.Columns.NProcesso, PreRegistoAluno.Columns.DocID, PreRegistoAluno.Columns.Nome,
                                                 PreRegistoAluno.Columns.AnoAnterior, PreRegistoAluno.Columns.Transita, PreRegistoAluno.Columns.Lei,
                                                 PreRegistoAluno.Columns.Leii, PreRegistoAluno.Columns.Rm, PreRegistoAluno.Columns.Freguesia, PreRegistoAluno.Columns.RMDesc) _
               .From(PreRegistoAluno.Schema) _
                .InnerJoin(IdentAluno.NumeroProcessoColumn, PreRegistoAluno.NProcessoColumn) _
               .Where(PreRegistoAluno.Columns.AnoAnterior).In(lanos) _
               .And(PreRegistoAluno.Columns.AnoLectivo).IsEqualTo(anolectivo) _
               .ExecuteDataSet.Tables(0)

            Return dtnovos
        End Function

        ''' <summary>
        ''' Turns each current matricula row into a DTOMatriculaAProcessar for the next year. All
        ''' lookups are fetched in batches before the loop. For each row it picks one of three
        ''' sources: a 9th-year renewal with a school change, no renewal at all, or a normal renewal
        ''' record.
        ''' </summary>
        Private Function GetInfoAlunos(listaalunos As DataTable, anolectivo As Integer, epre As Boolean, nivelensino As Integer, lturmas As List(Of Turma)) As List(Of DTOMatriculaAProcessar)
            Dim ESrv As New EstatisticaService
            Dim CSrv As New CurriculosService
            ' Caches the excellence data per turma. The key is idturma, so
            ' DaListaDeDadosExcelencia runs once for each turma, not once for each student.
            Dim dtsporano As New Dictionary(Of Integer, DataTable)

            Dim result As New List(Of DTOMatriculaAProcessar)

            Dim lrm As List(Of RenovacaoMatricula) = (New RenovacaoMatriculaCollection).Where(RenovacaoMatricula.Columns.AnoLectivo, anolectivo).Load.GetList
            Dim lrm9 As List(Of RenovacaoMatricula9ano) = (New RenovacaoMatricula9anoCollection).Where(RenovacaoMatricula9ano.Columns.AnoLectivo, anolectivo).Load.GetList

            Dim lidsturmas As List(Of Integer) = listaalunos.Distinct(Turma.Columns.Pk_Turma)
            Dim ltur As List(Of Turma) = GetListaTurmas(lidsturmas)
            Dim lidsalunos As List(Of Integer) = listaalunos.Distinct(Matricula.Columns.Fk_Aluno)
            Dim lalu As List(Of IdentAluno) = GetListaAlunos(lidsalunos)
            Dim lidsmat As List(Of Integer) = listaalunos.Distinct(Matricula.Columns.Pk_Matricula)
            ' Both dictionaries start with every matricula id mapped to 0 and are then overwritten
            ' from the language lines. The lookups relei(idmat) and releii(idmat) below always
            ' find their key.
            Dim relei As Dictionary(Of Integer, Integer) = GetRelacoesLEAlunos(lidsmat, True)
            Dim releii As Dictionary(Of Integer, Integer) = GetRelacoesLEAlunos(lidsmat, False)
            Dim lmatriculasfuturas = GetMatriculasFuturas(lidsalunos, anolectivo + 1)

            ' Parish records are hashed by id for the distinct residence parishes of the loaded
            ' students. This avoids one lookup query per student.
            Dim lfreg As Dictionary(Of Integer, DALMISI.Freguesias_Misi) = UtilService.HashFrequesia(Lists.Distinct(Of IdentAluno, Integer)(lalu, IdentAluno.Columns.Id_Freguesia_Residencia))
            Dim gsrv As New TalroZo.GLOBAL_.UtilService

            Dim msrv As New MatriculaService

            Dim usrv As New UtilService
            For Each dr As DataRow In listaalunos.Rows
                Dim idmat As Integer = dr(Matricula.Columns.Pk_Matricula)
                Dim fkano As Integer = dr(Turma.Columns.Fk_Ano)
                Dim idturma As Integer = dr(Turma.Columns.Pk_Turma)
                Dim idaluno As Integer = dr(Matricula.Columns.Fk_Aluno)
                Dim fkescola As Integer = dr(Turma.Columns.Fk_Escola)

                Dim nibee As Double = 0

                Dim dtsaluno As New DataTable()
                ' Only years 9 to 13 read an excellence average (Media3). Every other year, and
                ' any student missing from the turma's data, keeps nibee = 0.
                If fkano > 8 And fkano < 14 Then
                    If dtsporano.Keys.Contains(idturma) Then
                        dtsaluno = dtsporano(idturma)
                    Else
                        Dim dtCurso = CSrv.DaCursoDaTurma(idturma)
                        Dim dt As DataTable = ESrv.DaListaDeDadosExcelencia(dtCurso.PK_Curso, fkescola, anolectivo, idturma, fkano)
                        dtsaluno = dt
                        dtsporano.Add(idturma, dt)
                    End If

                    Dim drfilt As DataRow() = dtsaluno.Select("IDAluno = " & idaluno)
                    If drfilt.Length = 0 Then
                        nibee = 0
                    Else
                        nibee = drfilt(0).Try("Media3", 0.0)
                    End If

                End If


                Dim rmat As RenovacaoMatricula = lrm.Find(Function(x) x.Fk_Matricula = idmat)
                Dim rmat9 As RenovacaoMatricula9ano = lrm9.Find(Function(x) x.Fk_Matricula = idmat)
                Dim tur As Turma = ltur.Find(Function(x) x.Pk_Turma = idturma)

                Dim al As IdentAluno = lalu.Find(Function(x) x.Pk_IdentAluno = idaluno)
                ' A matricula whose student is not in IdentAluno gives no DTO.
                If al Is Nothing Then
                    Continue For
                End If

                ' When epre is False, the year is shifted by 4 and the next year by 3. For
                ' example, fkano 9 gives anoescolar 5 and anoescolarproximo 6. A branch below
                ' lowers anoescolarproximo by 1 when the student does not pass, so 6 becomes 5
                ' again.
                Dim anoescolar = If(epre, fkano, fkano - 4)
                Dim mudaescola As Boolean = False
                Dim anoescolarproximo = If(epre, 0, fkano - 3)

                ' When the parish is not in the hash, an empty Freguesias_Misi is used, and
                ' TryGetValue then copes with its missing name.
                Dim freg As DALMISI.Freguesias_Misi = lfreg.Try(al.Id_Freguesia_Residencia, New DALMISI.Freguesias_Misi)

                Dim incentivoemr = If(Enumerable.Contains({5, 6, 7, 8}, fkano), True, False)
                Dim transita = dr.Try("TransitaExtenso")

                ' For years 5–8, an empty or missing TransitaExtenso is replaced by the text
                ' UtilService builds for manual records. VerificarSeTransita then reads that text
                ' like any stored value.
                If ("" = transita Or transita = Nothing) And incentivoemr Then
                    transita = usrv.DaTextoTransicaoRegistosManuais(True, fkano)
                End If

                Dim alunotransita As Integer = If(usrv.VerificarSeTransita(transita), 1, 0)
                ' A year-13 student who passes is not carried into the next year and is left out
                ' of the result.
                If fkano = 13 And alunotransita = 1 Then
                    Continue For
                End If

                Dim lei As Integer = 0
                Dim leii As Integer = 0
                Dim fkoferta As Integer = 0

                ' Links to the student's matricula in anolectivo + 1, if one exists. Otherwise
                ' both future ids stay 0.
                Dim matriculafutura = lmatriculasfuturas.Find(Function(x) x.IDAluno = idaluno)
                Dim fkturmafutura As Integer = 0
                Dim pkmatriculafutura As Integer = 0
                If matriculafutura IsNot Nothing Then
                    fkturmafutura = matriculafutura.PkTurmaFutura
                    pkmatriculafutura = matriculafutura.PkMatriculaFutura

                End If


                ' A 9th-year renewal that asks for a school change takes priority over the normal
                ' renewal. Its DTO carries no language or area choices (0, 0, 0), but does carry
                ' the five school-change options from RenovacaoMatricula9ano.
                If (rmat9 IsNot Nothing) AndAlso rmat9.MudarEscola Then
                    anoescolarproximo = If(alunotransita = 1, anoescolarproximo, anoescolarproximo - 1)

                    result.Add(New DTOMatriculaAProcessar(
                                                             dr.Try(Matricula.Columns.Fk_Aluno, 0),
                                                             anoescolarproximo, tur.Designacao, al.NumeroProcesso, al.OutroDocIdent, al.Nome, alunotransita, nibee,
                                                             0, 0, 0, rmat9.EMRStatus, al.Id_Freguesia_Residencia, gsrv.TryGetValue(Of String)(freg.Freguesia), anoescolarproximo,
                                                             fkturmafutura, dr.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0), True,
                                                             rmat9.MudarEscola, rmat9.EMRDesc, pkmatriculafutura, 0, transita,
                                                             {rmat9.MudarEscola1, rmat9.MudarEscola2, rmat9.MudarEscola3,
                                                                    rmat9.MudarEscola4, rmat9.MudarEscola5}.ToList, rmat9.Observacoes, rmat9.CreatedOn, rmat9.ModifiedOn))
                Else
                    If rmat Is Nothing Then
                        ' With no renewal record, epre rows are marked with alunotransita 2. Other
                        ' rows take their languages from the current matricula's lines through
                        ' relei and releii, and get EMRStatus.NaoEscolheu and null dates.
                        If epre Then
                            alunotransita = 2
                        Else
                            lei = relei(idmat)
                            leii = releii(idmat)
                        End If

                        anoescolarproximo = If(alunotransita = 1, anoescolarproximo, anoescolarproximo - 1)

                        result.Add(New DTOMatriculaAProcessar(
                                                                     dr.Try(Matricula.Columns.Fk_Aluno, 0),
                                                                     anoescolarproximo, tur.Designacao, al.NumeroProcesso, al.OutroDocIdent, al.Nome, alunotransita, nibee,
                                                                     lei, leii, 0, EMRStatus.NaoEscolheu, al.Id_Freguesia_Residencia, gsrv.TryGetValue(Of String)(freg.Freguesia), anoescolarproximo,
                                                                     fkturmafutura, dr.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0), False,
                                                                     False, "", pkmatriculafutura, 0, transita, New List(Of String), "", DateValues.NullSQLDate, DateValues.NullSQLDate))
                    Else
                        ' A renewal record supplies the languages, curricular area, EMR status,
                        ' complementary offer and school-change options that were recorded for it.
                        anoescolarproximo = If(alunotransita = 1, anoescolarproximo, anoescolarproximo - 1)

                        result.Add(New DTOMatriculaAProcessar(
                                                                     dr.Try(Matricula.Columns.Fk_Aluno, 0),
                                                                     anoescolarproximo, tur.Designacao, al.NumeroProcesso, al.OutroDocIdent, al.Nome, alunotransita, nibee,
                                                                     rmat.Lei, rmat.Leii, rmat.IDAreaCurricular, rmat.EMRStatus, al.Id_Freguesia_Residencia, gsrv.TryGetValue(Of String)(freg.Freguesia), anoescolarproximo,
                                                                     fkturmafutura, dr.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0), True,
                                                                     rmat.MudarEscola, rmat.EMRDesc, pkmatriculafutura, rmat.IdOfertaComplementar, transita,
                                                                     {rmat.MudarEscola1, rmat.MudarEscola2, rmat.MudarEscola3,
                                                                    rmat.MudarEscola4, rmat.MudarEscola5}.ToList, rmat.Observacoes, rmat.CreatedOn, rmat.ModifiedOn))
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Builds DTOs for pre-registered students with no current matricula in this school. The
        ''' year and pass status come from AnoAnterior. Below 5, the student is treated as repeating
        ''' and stays in the same year with alunotransita 2. From 5 on, the year is shifted down by
        ''' 4.
        ''' </summary>
        Function GetInfoAlunosNovos(listanovos As DataTable, lturmas As List(Of Turma), anolectivo As Integer) As List(Of DTOMatriculaAProcessar)
            Dim result As New List(Of DTOMatriculaAProcessar)
            Dim lfreg As Dictionary(Of Integer, DALMISI.Freguesias_Misi) = UtilService.HashFrequesia(listanovos.Distinct(Of Integer)(PreRegistoAluno.Columns.Freguesia))
            Dim lidsalunos As List(Of Integer) = listanovos.Distinct(Of Integer)(IdentAluno.Columns.Pk_IdentAluno)
            Dim lmatriculasfuturas = GetMatriculasFuturas(lidsalunos, anolectivo + 1)

            Dim gsrv As New TalroZo.GLOBAL_.UtilService
            For Each dr As DataRow In listanovos.Rows
                Dim idaluno As Integer = dr(IdentAluno.Columns.Pk_IdentAluno)
                Dim anoanterior As Integer = dr(PreRegistoAluno.Columns.AnoAnterior)

                Dim isrepetente As Boolean = If(anoanterior < 5, True, False)

                Dim anoatual As Integer = If(isrepetente, anoanterior, anoanterior - 4)

                ' For AnoAnterior 5–8 the student is always marked as passing. For example,
                ' AnoAnterior 6 gives anoatual 2, alunotransita 1 and anoFuturo 3. AnoAnterior 9
                ' gives anoatual 5, and the pre-registo's Transita flag decides between 6 and 5.
                Dim incentivoemr As Boolean = If(Enumerable.Contains({5, 6, 7, 8}, anoanterior), True, False)

                Dim alunotransita As Integer = 0
                If isrepetente Then
                    alunotransita = 2
                ElseIf incentivoemr Then
                    alunotransita = 1
                Else
                    alunotransita = If(dr.Try(PreRegistoAluno.Columns.Transita, False), 1, 0)
                End If


                ' Only alunotransita 1 moves the student up a year. Both 0 and the repeating value
                ' 2 keep anoatual and produce the text "Não Transita".
                Dim anoFuturo As Integer = If(alunotransita = 1, anoatual + 1, anoatual)
                Dim transita = If(alunotransita = 1, "Transita", "Não Transita")

                ' The parish hash was built from these same rows' parish ids, so each row's id is
                ' among its keys.
                Dim fregdesignacao As DALMISI.Freguesias_Misi = lfreg(dr.Try(PreRegistoAluno.Columns.Freguesia, 0))
                Dim matriculafutura = lmatriculasfuturas.Find(Function(x) x.IDAluno = idaluno)
                Dim fkturmafutura As Integer = 0
                Dim pkmatriculafutura As Integer = 0
                If matriculafutura IsNot Nothing Then
                    fkturmafutura = matriculafutura.PkTurmaFutura
                    pkmatriculafutura = matriculafutura.PkMatriculaFutura
                End If

                ' For new students the current year goes in the slot where GetInfoAlunos passes
                ' the next year. The turma designation is empty, and the dates are set to
                ' #1/1/1900#.
                result.Add(New DTOMatriculaAProcessar(
                                                         idaluno,
                                                         anoatual, "", dr.Try(PreRegistoAluno.Columns.NProcesso, 0), dr.Try(Of String)(PreRegistoAluno.Columns.DocID, ""), dr.Try(Of String)(PreRegistoAluno.Columns.Nome, ""), alunotransita, 0.0,
                                                         dr.Try(PreRegistoAluno.Columns.Lei, 0), dr.Try(PreRegistoAluno.Columns.Leii, 0), 0, dr.Try(Of EMRStatus)(PreRegistoAluno.Columns.Rm, EMRStatus.NaoEscolheu),
                                                       dr.Try(PreRegistoAluno.Columns.Freguesia, 0), gsrv.TryGetValue(Of String)(fregdesignacao.Freguesia, ""), anoFuturo, fkturmafutura, 0, False, False,
                                                        dr.Try(Of String)(PreRegistoAluno.Columns.RMDesc, ""), pkmatriculafutura, 0, transita, New List(Of String), "", #1/1/1900#, #1/1/1900#))


            Next

            Return result

        End Function

        ''' <summary>
        ''' Maps every given matricula to 12 if it has a line for discipline 12, and to 0 otherwise.
        ''' Ids are pre-filled with 0 so that every one of them is a key.
        ''' </summary>
        Private Function GetRelacoesEMRALunos(lIDmatriculas As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim result As New Dictionary(Of Integer, Integer)

            Dim dtemr As DataTable = DALENSINOBASICO.DB.Select(LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina) _
            .From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).In(lIDmatriculas) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(12). _
            ExecuteDataSet.Tables(0)

            result = lIDmatriculas.Distinct.ToDictionary(Function(k) k, Function(v) 0)

            For Each rw As DataRow In dtemr.Rows
                result(rw.Try(LinhaMatricula.Columns.Fk_Matricula, 0)) = rw.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Maps each matricula to the course of its turma's curriculum when that course is of
        ''' teaching level 4 and has CursoOficial = 0. Every other matricula stays at 0.
        ''' </summary>
        Private Function GetRelacoesACAlunos(lIDmatriculas As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim result As New Dictionary(Of Integer, Integer)

            Dim dts As DataSet = DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula, Curso.Columns.Pk_Curso) _
            .From(Curso.Schema) _
            .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Curso.Columns.Fk_NivelEnsino).IsEqualTo(4) _
            .And(Matricula.Columns.Pk_Matricula).In(lIDmatriculas) _
            .And(Curso.Columns.CursoOficial).IsEqualTo(0). _
            ExecuteDataSet

            result = lIDmatriculas.Distinct.ToDictionary(Function(k) k, Function(v) 0)

            For Each rw As DataRow In dts.Tables(0).Rows
                result(rw.Try(Matricula.Columns.Pk_Matricula, 0)) = rw.Try(Curso.Columns.Pk_Curso, 0)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Maps each matricula to the discipline of its line in option groups 21 or 22 (lei True)
        ''' or group 24 (lei False), with 0 when there is no such line. If a matricula has several
        ''' matching lines, the row read last wins.
        ''' </summary>
        Private Function GetRelacoesLEAlunos(lIDmatriculas As List(Of Integer), lei As Boolean) As Dictionary(Of Integer, Integer)
            Dim result As New Dictionary(Of Integer, Integer)

            Dim dtle As DataTable = DALENSINOBASICO.DB.Select(LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina) _
              .From(MatrizCurricular.Schema) _
              .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
              .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
              .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
              .Where(LinhaMatricula.Columns.Fk_Matricula).In(lIDmatriculas) _
              .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).In(If(lei, {21, 22}, {24})). _
              ExecuteDataSet.Tables(0)

            result = lIDmatriculas.Distinct.ToDictionary(Function(k) k, Function(v) 0)

            For Each rw As DataRow In dtle.Rows
                result(rw.Try(LinhaMatricula.Columns.Fk_Matricula, 0)) = rw.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
            Next
            Return result

        End Function

        ''' <summary>
        ''' Reads one pass flag per matricula from its lines, with a null TransitaAno counted as 0.
        ''' When a matricula's lines disagree, DISTINCT keeps both rows and the one read last sets
        ''' the value.
        ''' </summary>
        Private Function GetEstadosTransicaoAlunos(lIDMatriculas As List(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim result As New Dictionary(Of Integer, Boolean)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula, "ISNULL(" & LinhaMatricula.Columns.TransitaAno & ", 0) Transita") _
            .From(LinhaMatricula.Schema) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).In(lIDMatriculas) _
            .ExecuteDataSet.Tables(0)

            For Each rw As DataRow In dt.Rows
                result(rw.Try(LinhaMatricula.Columns.Fk_Matricula, 0)) = rw.Try(Of Boolean)(LinhaMatricula.Columns.TransitaAno, False)
            Next

            Return result

        End Function

        ''' <summary>
        ''' Returns the students' matriculas in turmas of anolectivofuturo, with the matricula and
        ''' turma ids. GetInfoAlunos and GetInfoAlunosNovos both call it with anolectivo + 1 and
        ''' take the first match for each student with Find.
        ''' </summary>
        Private Function GetMatriculasFuturas(lIDalunos As List(Of Integer), anolectivofuturo As Integer) As List(Of DTOMatriculaFutura)
            Dim result As New List(Of DTOMatriculaFutura)

            Dim dtm As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Turma) _
            .From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anolectivofuturo) _
            .And(Matricula.Columns.Fk_Aluno).In(lIDalunos) _
            .ExecuteDataSet.Tables(0)

            For Each rw As DataRow In dtm.Rows
                result.Add(New DTOMatriculaFutura(rw.Try(Matricula.Columns.Fk_Aluno, 0), rw.Try(Matricula.Columns.Pk_Matricula, 0), rw.Try(Matricula.Columns.Fk_Turma, 0)))
            Next

            Return result

        End Function

        ''' <summary>
        ''' True when the matricula has at least one line whose curriculum discipline is 12. It uses
        ''' the same join chain as GetRelacoesEMRALunos, but for a single matricula.
        ''' </summary>
        Private Function VerificaEMR(pkmatricula As Integer) As Boolean
            Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina) _
             .From(MatrizCurricular.Schema) _
             .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
             .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
             .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
             .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula). _
             And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(12). _
             ExecuteDataSet.Tables(0)

            Return If(dt.Rows.Count > 0, True, False)
        End Function

    End Class


End Namespace
