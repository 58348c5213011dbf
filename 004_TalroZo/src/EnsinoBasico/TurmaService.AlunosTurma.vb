' Reads and writes class (turma) data in the basic-education database through SubSonic query
' builders, often appending raw SQL clauses to the builder's output. Three functions list a
' class's subjects: one straight from its curricular offers, and two from the enrolment lines, so
' that only offers that students attend appear; the last of these also gathers active teachers,
' turn number and weekly load. DaListaAlunosTurma builds one DTO per student of the class, keeping
' the most recent enrolment. DaListaAlunosTurmaComComportamentos maps each student to one
' behaviour grade from a given date. GravaTurma inserts or updates a class and seeds its lesson
' times and default assessment configuration when it is new.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports InovarDal
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Web
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class TurmaService

        ''' <summary>
        ''' Returns one entry per curricular offer of the class, joined offer to curricular matrix
        ''' to subject and sorted ascending by the matrix Ordem. Nothing is grouped, so a subject
        ''' reached through two offers appears twice. A class with no offers yields an empty list.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaEstatistica(ByVal pkTurma As Integer) As List(Of DisciplinasOrdem)
            Dim lst = New List(Of DisciplinasOrdem)



            ' The AS aliases are the names the loop below reads with DataRows.Try, so renaming one
            ' here means changing the matching read.
            Dim qry = DALENSINOBASICO.DB _
                .Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina", DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS NomeExtenso", DALENSINOBASICO.MatrizCurricular.Columns.Ordem + " AS Ordem") _
                        .From(DALENSINOBASICO.OfertaCurricular.Schema) _
                        .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                        .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)

            qry.OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)

            ' Only the first table of the returned dataset is read.
            Dim dt As DataTable = qry.ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                ' Ordem and PK_Disciplina are read with 0 as the fallback, and the subject name is
                ' read without one.
                lst.Add(
                    New DisciplinasOrdem() _
                        With {.Disciplina = DataRows.Try(row, "NomeExtenso"),
                              .Ordem = DataRows.Try(row, "Ordem", 0),
                              .PK_Disciplina = DataRows.Try(row, "Pk_Disciplina", 0)}
                )
            Next

            Return lst
        End Function

        ''' <summary>
        ''' Lists the subjects that students of the class attend. It starts from enrolment lines
        ''' (LinhaMatricula) and walks up through turn offer, curricular offer and matrix to
        ''' subject. Every selected column is a GROUP BY column, including the enrolment and its
        ''' situation. So when pkMatricula is not given, one offer can come back once for each
        ''' distinct enrolment and situation pair.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaAlunosFrequentam(ByVal pkTurma As Integer,
                                                                Optional ByVal pkMatricula As Integer = 0) As List(Of DTODisciplinasTurma)

            Dim lst = New List(Of DTODisciplinasTurma)
            Dim utils = New UtilService


            Dim qry As SqlQuery = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy)
                                 ) _
                            .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn)

            ' The filters are appended as text after the builder's statement as a HAVING clause.
            ' They can name Fk_Turma, Fk_SituacaoMatricula and Fk_Matricula because all three are
            ' among the grouped columns above.
            Dim strSql As String = qry.BuildSqlStatement()
            strSql &= " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & _
                                        " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

            ' A pkMatricula of 0 (the default) or less leaves out the enrolment filter and returns
            ' the rows of every enrolment in the class.
            If pkMatricula > 0 Then strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula "

            ' ORDER BY is appended last, after HAVING, as SQL clause order requires.
            strSql &= " ORDER BY " & DALENSINOBASICO.MatrizCurricular.Columns.Ordem
            ' Both parameters are always passed, but @pkMatricula only appears in the text when
            ' the filter above was appended.
            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql,
                            SQL.Parameter("pkTurma", pkTurma),
                            SQL.Parameter("pkMatricula", pkMatricula)
                           )

            For Each row As DataRow In dt.Rows
                ' The display name is the subject's full name followed by whatever
                ' ConstroiGrupoOpcaoDisciplinar returns for the option-group id, with 0 when that
                ' column is null.
                Dim nome = CStr(row("NomeExtenso")) &
                    UtilService.ConstroiGrupoOpcaoDisciplinar(
                        DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0), False)
                ' The constructor is positional. Compared with the Consulta version below, the
                ' empty string, the first 1 and the 0 fill the teacher-names, turn-number and
                ' weekly-load positions, which this query does not read.
                lst.Add(
                    New DTODisciplinasTurma(
                        row("Pk_Disciplina"),
                        row("Pk_OfertaCurricular"),
                        row("Pk_MatrizCurricular"),
                        0,
                        row("Fk_GrupoOpcaoDisciplinar"),
                        nome,
                        row("NomeReduzido"), row("Ordem"),
                        "", 1, 1, 0, False, "", 0, False, 0, 0))
            Next

            Return lst
        End Function 'DaListaDisciplinasTurmaAlunosFrequentam

        ''' <summary>
        ''' Runs the same grouped enrolment-line query as DaListaDisciplinasTurmaAlunosFrequentam,
        ''' and adds the weekly load as a MAX aggregate, so the load is not part of the grouping
        ''' key. A second query then collects the active teachers of the offers found. The teacher
        ''' names and turn number are attached to each subject row.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaAlunosFrequentamConsulta(
                ByVal pkTurma As Integer,
                Optional ByVal pkMatricula As Integer = 0) As List(Of DTODisciplinasTurma)

            'Versão mais atual da função, atualmente só utilizada no WebServiceApps
            'Caso seja necessário utilizar noutros WS, verificar que não podiam parar de ser utilizadas as outras...


            Dim lst = New List(Of DTODisciplinasTurma)
            Dim utils = New UtilService


            ' CargaHorariaSemanal is the only non-GroupBy column here. The highest stored value
            ' per group is returned.
            Dim qry As SqlQuery = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.OfertaCurricular.CargaHorariaSemanalColumn, "CargaHorariaSemanal", AggregateFunction.Max),
                                 New Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy),
                                 New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy)
                                 ) _
                            .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn)

            Dim strSql As String = qry.BuildSqlStatement()
            strSql &= " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & _
                                        " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

            ' As in the function above, a pkMatricula of 0 or less keeps every enrolment in the
            ' class.
            If pkMatricula > 0 Then strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula"

            strSql &= " ORDER BY " & DALENSINOBASICO.MatrizCurricular.Columns.Ordem

            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql,
                            SQL.Parameter("pkTurma", pkTurma),
                            SQL.Parameter("pkMatricula", pkMatricula)
                           )

            ' The distinct offer ids drive the teacher query's In filter. Returning early when
            ' there are none gives an empty list and avoids an In filter with no values.
            Dim lstOfCurrs As List(Of Integer) = dt.Distinct("Pk_OfertaCurricular")
            If lstOfCurrs.Count = 0 Then Return lst

            ' Selects the teachers whose assignment is active (Activo not 0) for the listed
            ' offers. Rows are grouped by teacher, offer and Activo, with the highest turn Numero
            ' per group. For example, a teacher assigned to turns 1 and 2 of one offer yields one
            ' row with Numero 2.
            Dim dtProfs = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                    New Aggregate(DALENSINOBASICO.OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max),
                                    New Aggregate(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy),
                                    New Aggregate(DALENSINOBASICO.OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy)) _
                            .From(DALENSINOBASICO.OfertaProfessor.Schema) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
                            .Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).In(lstOfCurrs) _
                            .And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
                            .ExecuteDataSet().Tables(0)

            ' The teacher ids are collected once, so that all identities come from a single
            ' DaIdentProfs call. The result is then indexed by professor id inside the loop.
            Dim identProfsToSearch = dtProfs.Distinct("FK_Professor")
            Dim identsProfs = UtilService.DaIdentProfs(identProfsToSearch)
            Dim objUtilService As New UtilService
            For Each row As DataRow In dt.Rows
                Dim currId As Integer = row("Pk_OfertaCurricular")

                Dim nome = CStr(row("NomeExtenso")) &
                    UtilService.ConstroiGrupoOpcaoDisciplinar(
                        DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0), False)

                Dim professoresStr As String = ""
                Dim numTurno As Integer = 1
                ' The filter text is built from an integer id, so no quoting is needed. Names are
                ' joined with ", " in the order DataTable.Select returns them; for example,
                ' teachers A and B give "A, B".
                For Each profRow As DataRow In dtProfs.Select("Fk_OfertaCurricular = " & CInt(row("Pk_OfertaCurricular")))
                    Dim nomeProf As String = identsProfs(CInt(profRow("FK_Professor"))).Nome
                    professoresStr &= If(professoresStr = "", "", ", ") & nomeProf
                Next
                ' numTurno stays 1 when the offer has no active teacher. Otherwise it takes Numero
                ' from the first matching teacher row, or 0 if that value is null. For example,
                ' rows with Numero 3 and 2, in that order, give 3.
                Dim rowsNumero As DataRow() = dtProfs.Select("Fk_OfertaCurricular = " & currId)
                If rowsNumero.Length > 0 Then
                    numTurno = DataRows.Try(rowsNumero(0), "Numero", 0)
                End If


                ' The weekly load is converted with TryGetValue and falls back to 0. The remaining
                ' literal arguments stay fixed as in the function above.
                lst.Add(
                    New DTODisciplinasTurma(
                        row("Pk_Disciplina"),
                        row("Pk_OfertaCurricular"),
                        row("Pk_MatrizCurricular"),
                        0,
                        row("Fk_GrupoOpcaoDisciplinar"),
                        nome,
                        row("NomeReduzido"),
                        row("Ordem"),
                        professoresStr,
                        numTurno,
                        1,
                        objUtilService.TryGetValue(Of Double)(row("CargaHorariaSemanal"), 0), False,
                        "", 0, False, 0, 0))
            Next

            Return lst
        End Function

        ''' <summary>
        ''' Builds one DTOAlunosTurma per student with any enrolment line in the class. DISTINCT
        ''' collapses the several lines an enrolment has across offers. Transita is part of the
        ''' selected row, so one enrolment can still appear twice, once per transit value. The
        ''' ordering and the Exists check in the loop keep only the first row per student.
        ''' </summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer) As List(Of DTOAlunosTurma)

            Dim lst = New List(Of DTOAlunosTurma)

            ' DISTINCT is prefixed to the first column text, and the WHERE and ORDER BY are
            ' appended to the built statement. Newest DataMatricula comes first, then Transita
            ' true before false within the same date.
            Dim dt As DataTable = SQL.Q(BdItem.Basico, DALENSINOBASICO.DB _
                            .Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.EscalaoAse & " Ase",
                                    DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula",
                                    DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IDAluno",
                                    DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " NumeroOrdem",
                                    DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacao",
                                    DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao",
                                    "ISNULL(" & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & ", 0) Transita",
                                    DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                    DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " IDNivel",
                                    DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma & " IDAnoNaTurma",
                                    DALENSINOBASICO.Matricula.Columns.RepresentanteDosPais & " RepresentanteDosPais",
                                    DALENSINOBASICO.Matricula.Columns.IDMatriculaMISI & " IDMatriculaMISI",
                                    DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " Fk_EncarregadoEducacao",
                                    DALENSINOBASICO.Matricula.Columns.DataInicioContrato & " DataInicioContrato",
                                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE",
                                    DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF",
                                    DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo & " CurriculoAlternativo",
                                    DALENSINOBASICO.Matricula.Columns.AdmitidoExameCasosEspeciais & " AEEspeciais",
                                    DALENSINOBASICO.Matricula.Columns.DataMatricula & " DataMatricula",
                                    DALENSINOBASICO.Matricula.Columns.DataConclusaoPIEF & " DataConclusaoPIEF",
                                    DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI & " ExportaAlunoMISI",
                                    DALENSINOBASICO.Matricula.Columns.TemComputador & " TemComputador",
                                    DALENSINOBASICO.Matricula.Columns.TemInternet & " TemInternet",
                                    DALENSINOBASICO.Matricula.Columns.Fk_EscolaRegular _
                                    ) _
                            .From(DALENSINOBASICO.Matricula.Schema) _
                            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                            .BuildSqlStatement() & " WHERE " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & _
                    " ORDER BY DataMatricula desc, Transita DESC", SQL.Parameter("pkTurma", pkTurma))


            ' Student identities and situation records are fetched in batches keyed by id, before
            ' the loop, rather than once per row.
            Dim identAlunosToSearch = dt.Distinct("IDAluno")
            Dim idents = UtilService.DaIdentAlunos(identAlunosToSearch)

            Dim HashSituacaoAlunos = UtilService.HashSituacao(dt.Distinct("IDSituacao"))

            Dim objUtilService As New UtilService

            ' The class's school year is read once and given to every DTO.
            Dim anoLectivoTurma As Integer = Me.GetAnoLectivoTurma(pkTurma)

            For Each row As DataRow In dt.Rows
                ' Because rows arrive newest-first, the first row seen for a student is kept and
                ' later ones are skipped. For example, with an earlier and a later enrolment date,
                ' the later enrolment is kept, and among rows of the same date the one with
                ' Transita true is kept.
                Dim idAluno As Integer = DataRows.Try(row, "IDAluno", 0)
                ' especical para qd ha alunos com mais do que uma matricula no mm ano... tem de filtar apenas a mais recente
                If lst.Exists(Function(n) n.ID_Aluno = idAluno) Then
                    Continue For
                End If

                Dim alu As GalmelioDal.DALIDENT.IdentAluno = idents(idAluno)

                ' The situation date is blanked when the situation id is 1, and kept as read for
                ' every other id.
                Dim dtEstadoMatricula = DataRows.Try(row, "DataSituacao")
                If Not dtEstadoMatricula = "" AndAlso CInt(row("IDSituacao")) = 1 Then
                    dtEstadoMatricula = ""
                End If

                Dim idSituacao As Integer = row("IDSituacao")


                ' The situation abbreviation is looked up by id in the hash built from the
                ' distinct ids of this same result set.
                Dim dsSituacao As String = HashSituacaoAlunos(idSituacao).Abreviatura
                ' The constructor is positional: the three empty strings and the fallbacks given
                ' to DataRows.Try fill what the row lacks. The export flag falls back to True.
                ' TemComputador and TemInternet stay Nothing when absent, so "unknown" stays
                ' distinct from False.
                Dim dto As New DTOAlunosTurma(alu.Pk_IdentAluno, row("PK_Matricula"), alu.Nome,
                                              objUtilService.ReduzNomeEColocaPriLetraMaiuscula(alu.Nome),
                                              alu.Nascimento,
                                              alu.NumeroProcesso,
                                              DataRows.Try(row, "NumeroOrdem", 0),
                                              idSituacao, dsSituacao, dtEstadoMatricula,
                                              DataRows.Try(Of Boolean)(row, "Transita", False), row("IDNivel"),
                                              "", row("IDAnoNaTurma"), "", "",
                                              DataRows.Try(Of Boolean)(row, "RepresentanteDosPais", False),
                                              DataRows.Try(row, "DataMatricula"),
                                              DataRows.Try(Of String)(row, "IDMatriculaMISI", "0"),
                                              DataRows.Try(row, "Fk_EncarregadoEducacao", 0),
                                              DataRows.Try(row, "DataInicioContrato"),
                                              DataRows.Try(Of Boolean)(row, "NEE", False),
                                              DataRows.Try(Of Boolean)(row, "PIEF", False),
                                              DataRows.Try(Of Boolean)(row, "CurriculoAlternativo", False),
                                              DataRows.Try(Of Boolean)(row, "AEEspeciais", False),
                                              anoLectivoTurma,
                                              DataRows.Try(Of DateTime)(row, "DataConclusaoPIEF", New DateTime(1900, 1, 1)),
                                              DataRows.Try(Of Boolean)(row, "ExportaAlunoMISI", True),
                                              DataRows.Try(Of Boolean?)(row, "TemComputador", Nothing),
                                              DataRows.Try(Of Boolean?)(row, "TemInternet", Nothing))

                ' DataMatricula is given to the constructor as read and is also stored here as a
                ' DateTime, with a fixed fallback date when it is null.
                dto.DataMatriculaAsDate = DataRows.Try(Of DateTime)(row, "DataMatricula", New DateTime(1900, 1, 1))

                dto.Ase = DataRows.Try(Of String)(row, "Ase", "")
                ' FK_EscolaRegular is read without an alias in the select and falls back to 0.
                dto.FK_EscolaRegular = DataRows.Try(row, "FK_EscolaRegular", 0)
                lst.Add(
                    dto
                )
            Next

            Return lst

        End Function


        ''' <summary>
        ''' Maps each student id to one behaviour grade from the records of the class dated on or
        ''' after DataLimiteComportamento. The query groups by student and grade and sorts grades
        ''' descending. The loop keeps the first pair per student, so the grade that sorts highest
        ''' wins. For example, student 7 with grades 2 and 4 maps to 4.
        ''' </summary>
        Public Function DaListaAlunosTurmaComComportamentos(ByVal IDTurma As Integer,
                                                            DataLimiteComportamento As Date) As Dictionary(Of Integer, Integer)

            Dim Lista = New Dictionary(Of Integer, Integer)
            Dim objUtil = New UtilService
            Dim strSql As String = DALIDENT.DB _
                          .Select(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Aluno,
                                  DALIDENT.MatriculaComportamentoAluno.Columns.Grau
                          ) _
                          .From(DALIDENT.MatriculaComportamentoAluno.Schema) _
            .BuildSqlStatement

            ' The date condition is produced by SQLDateGreaterOrEqual against the parameter name,
            ' so the limit date reaches the SQL as a parameter and is not written into the text.
            strSql = strSql + "WHERE (" & DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Turma & " = @IDTurma ) AND (" & objUtil.SQLDateGreaterOrEqual(DALIDENT.MatriculaComportamentoAluno.Columns.Data, "@DataLimiteComportamento") & ") "

            strSql = strSql + "GROUP BY " & DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Aluno & ", " & DALIDENT.MatriculaComportamentoAluno.Columns.Grau & " "
            strSql = strSql + "ORDER BY " & DALIDENT.MatriculaComportamentoAluno.Columns.Grau & " DESC"


            ' This query runs against the Ident database, not the basic-education one used
            ' elsewhere in this class.
            Dim dt = SQL.Q(BdItem.Ident, strSql,
                           SQL.Parameter("IDTurma", IDTurma),
                           SQL.Parameter("DataLimiteComportamento", DataLimiteComportamento)
                          )

            For Each dr As DataRow In dt.Rows
                ' Rows are ordered by grade descending, so skipping keys already present keeps
                ' each student's highest grade.
                If Not Lista.ContainsKey(dr(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Aluno)) Then
                    Lista.Add(dr(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Aluno),
                              dr(DALIDENT.MatriculaComportamentoAluno.Columns.Grau))
                End If
            Next

            Return Lista


        End Function


        ''' <summary>
        ''' Inserts or updates a class and returns its key. The Turma record is built from pkTurma;
        ''' when no row is loaded for it, IsNew is true and Save inserts one. A new class is then
        ''' seeded with lesson times and a default assessment configuration.
        ''' </summary>
        Public Function GravaTurma(ByVal pkTurma As Integer,
                                    ByVal fkEscola As Integer,
                                    ByVal fkAno As Integer,
                                    ByVal anoLectivo As Integer,
                                    ByVal nome As String,
                                    ByVal fkProfTitular As Integer,
                                    ByVal diaAtendimentoDT As Integer,
                                    ByVal horainicioAtendimentoDT As String,
                                    ByVal horatermoAtendimentoDT As String,
                                    ByVal fkGestor As Integer,
                                    ByVal fkSubDT As Integer,
                                    ByVal user As String,
                                    fkProfessorSecretario As Integer) As Integer


            Dim turma As New DALENSINOBASICO.Turma(pkTurma)
            ' IsNew is captured before Save, because the decision to seed lesson times and
            ' assessment settings is made after the record is persisted.
            Dim isNew As Boolean = turma.IsNew

            turma.Fk_Escola = fkEscola
            turma.Fk_Ano = fkAno
            turma.AnoLectivo = anoLectivo
            turma.Designacao = nome

            ' The migration flag is set only on insert, so an update keeps its stored value.
            If isNew Then turma.MigrouTurmaParaNovoAno = False

            turma.Fk_ProfessorDirectorTurma = fkProfTitular
            turma.DTDiaSemanaAtende = diaAtendimentoDT
            turma.Fk_Gestor = fkGestor
            turma.HoraInicioDTAtende = horainicioAtendimentoDT
            turma.HoraTermoDTAtende = horatermoAtendimentoDT
            turma.Fk_ProfessorSubDirectorTurma = fkSubDT
            turma.Fk_ProfessorSecretario = fkProfessorSecretario

            ' The user name is cut to its first 50 characters for the save, and a shorter name
            ' passes unchanged. The seeding calls below receive the full, untruncated value.
            turma.Save(Left(user, 50))

            ' This step must follow Save, because it uses turma.Pk_Turma, the key of the row just
            ' inserted.
            If isNew Then
                Dim ToSave = New TurmaServiceNovoLayout
                ToSave.CriaTemposLectivosNovaTurma(turma.Pk_Turma, user)
                ToSave.CriaConfigTurmaAvaliacaoDefault(turma.Pk_Turma, anoLectivo, user, "")
            End If

            ' Returns the key of the row that was saved, for both the insert and the update case.
            Return turma.Pk_Turma

        End Function

    End Class
End Namespace
