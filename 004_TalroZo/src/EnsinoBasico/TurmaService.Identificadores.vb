' Looks up identifiers for classes, curricular offers, offer turns, disciplines and students with
' query builders on the school database, and deletes a class along with the rows hanging off it.
' Most readers run one joined query and reshape the resulting DataTable into a dictionary, list or
' single value, returning zero values or empty results when nothing matches. The delete collects
' every dependent key in one query first, then reads, logs and deletes each table in turn. The two
' grade-or-absence checks share the same GROUP BY/HAVING filter, so a change to that filter should
' be made in both.
Imports InovarDal.DALENSINOBASICO
Imports System.IO
Imports SubSonic
Imports IgefeLIB.Enums.MilaLia
Imports TalroZo.DALDTOs
Imports TalroZo.CurriculoService
Imports TalroZo.GLOBAL_
Imports MembershipRolesProfiles.Membership
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Security.Cryptography
Imports MilaLia.Core.Shared.Enums
Imports MilaLia.Core.Shared.Entities.Logging
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
Partial Public Class TurmaService

    ''' <summary>
    ''' Maps each requested offer-turn key to a tuple of (discipline, turn number,
    ''' optional-discipline group), taken from the curricular matrix behind the offer. All keys go
    ''' into one IN query. The loop then walks the input, not the result, so every requested key
    ''' appears in the output. A key with no row gets (0, 0, 0); for example, keys {7, 9} with rows
    ''' only for 7 give 9 → (0, 0, 0).
    ''' </summary>
    Public Function ListarIDsDisciplinasETurnos(pksOfertaTurno As IEnumerable(Of Integer)) As Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer))
        Dim r As New Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer))

        Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno + " PK_OfertaTurno",
                                                      OfertaTurno.Columns.Numero + " Turno",
                                                      MatrizCurricular.Columns.Fk_Disciplina + " FK_Disciplina",
                                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " FK_GrupoOpcaoDisciplinar") _
                         .From(OfertaTurno.Schema) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno) _
                         .ExecuteDataSet().Tables(0)

            For Each pkOfertaTurno In pksOfertaTurno
                Dim pkDisciplina As Integer = 0, turno As Integer = 0, fkGrupoOpcao As Integer = 0
                ' The filter text is built from the integer key, so the DataTable expression
                ' compares numbers; if a key had several rows, only the first one found would be
                ' used.
                Dim rs() As DataRow = dt.Select("PK_OfertaTurno = " & CInt(pkOfertaTurno))
                If rs.Length > 0 Then
                    turno = rs(0).Try("Turno", 0)
                    pkDisciplina = rs(0).Try("FK_Disciplina", 0)
                    fkGrupoOpcao = rs(0).Try("FK_GrupoOpcaoDisciplinar", 0)
                End If

                ' Indexer assignment rather than Add, so a key repeated in the input overwrites
                ' its entry instead of throwing.
                r(pkOfertaTurno) = Tuple.Create(pkDisciplina, turno, fkGrupoOpcao)
            Next
        End Using

        Return r
    End Function

    ''' <summary>
    ''' Same lookup as ListarIDsDisciplinasETurnos, with a fourth tuple item: the discipline type
    ''' from a left-joined correspondence table, or 0 when the matrix has none. The result is
    ''' (discipline, turn number, group, type). Keys are pre-seeded with zeros, so missing rows
    ''' still yield an entry. Keys are queried in groups produced by GetSplittedList with a size
    ''' argument of 2000, and each group's rows are merged into one table before mapping.
    ''' </summary>
    Public Function ListarIDsDisciplinasTurnosGrupoETipo(pksOfertaTurno As IEnumerable(Of Integer)) As Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, Integer))
        Dim utilServ As New UtilService
        Dim r As New Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, Integer))
        ' An input with no items returns the empty dictionary without touching the database.
        If Not pksOfertaTurno.HasItems Then Return r
        ' Pre-seeding makes (0, 0, 0, 0) the answer for any key the query does not return.
        r = pksOfertaTurno.ToDictionary(Function(i) i, Function(i) Tuple.Create(0, 0, 0, 0))
        Dim dt As New DataTable
        ' Each group's result table is merged into dt, so the mapping loop below sees the rows of
        ' every group together.
        For Each item As List(Of Integer) In utilServ.GetSplittedList(pksOfertaTurno, 2000)
            dt.Merge(InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno + " PK_OfertaTurno",
                                                      OfertaTurno.Columns.Numero + " Turno",
                                                      MatrizCurricular.Columns.Fk_Disciplina + " FK_Disciplina",
                                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " FK_GrupoOpcaoDisciplinar",
                                                      "ISNULL(" + CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina + ", 0) FK_TipoDisciplina") _
                         .From(OfertaTurno.Schema) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                         .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(item) _
                         .ExecuteDataSet().Tables(0))

        Next
        ' With no rows at all, every key keeps its zero tuple.
        If dt.Rows.Count = 0 Then Return r

        ' These holders are reassigned for every row, so no value carries over from a previous
        ' row; Try is given 0 as the fallback for each column.
        Dim pkDisciplina As Integer = 0, turno As Integer = 0, fkGrupoOpcao As Integer = 0, fkTpDisciplina As Integer = 0, pkOfertaTurno As Integer = 0
        For Each row As DataRow In dt.Rows
            pkDisciplina = row.Try("FK_Disciplina", 0)
            pkOfertaTurno = row.Try("PK_OfertaTurno", 0)
            turno = row.Try("Turno", 0)
            fkGrupoOpcao = row.Try("FK_GrupoOpcaoDisciplinar", 0)
            fkTpDisciplina = row.Try("FK_TipoDisciplina", 0)
            ' The key comes from the row itself. If the left join yields several rows for one
            ' offer turn, the last row processed wins.
            r(pkOfertaTurno) = Tuple.Create(pkDisciplina, turno, fkGrupoOpcao, fkTpDisciplina)
        Next

        Return r
    End Function

    ''' <summary>
    ''' Returns the Pk_Turma of the class matching school, year, designation and school year, using
    ''' the first cell of the result. The query has no ordering, so if several classes match, which
    ''' one is returned is up to the database.
    ''' </summary>
    Public Function ListarIDTurma(fkEscola As Integer, fkAno As Integer, designacao As String, anoLectivo As Integer) As Integer
        Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma) _
                                    .From(Turma.Schema) _
                                    .Where(Turma.Columns.Fk_Escola).IsEqualTo(fkEscola) _
                                    .And(Turma.Columns.Fk_Ano).IsEqualTo(fkAno) _
                                    .And(Turma.Columns.Designacao).IsEqualTo(designacao) _
                                    .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                    .ExecuteDataSet().Tables(0)
            Return dt.FirstCell(Of Integer)(0)
        End Using
    End Function

    ''' <summary>
    ''' Lista todos os alunos com pelo menos uma matricula de um determinado ano lectivo
    ''' </summary>
    Public Function ListarIDsAlunosMatriculados(anoLectivo As Integer, pkNivelEnsino As Integer) As List(Of Integer)
        ' The school years of the given education level form the set of levels an enrollment must
        ' belong to.
        Dim utilServ As New CurriculosServiceNovoLayout
        Dim anosEscolares As List(Of DTONomeAnoEscolar) = utilServ.DaListaAnosNivelEnsino(pkNivelEnsino, 0)

        ' The query is built in two steps because the IN list on Fk_Nivel is added separately,
        ' from the PK_NomeAnoEscolar values of the years fetched above.
        Dim query = InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno + " FK_Aluno") _
                                  .From(Matricula.Schema) _
                                  .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                  .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                  .And(Matricula.Columns.Fk_Nivel)
        Using dt As DataTable = query.In(anosEscolares.Select(Function(x) x.PK_NomeAnoEscolar)).ExecuteDataSet().Tables(0)
            ' Distinct collapses repeated student ids, so a student with several matching
            ' enrollments appears once.
            Return dt.Distinct("FK_Aluno")
        End Using
    End Function

    '*** REMOVER TUDO DA TURMA - OFERTAS, MATRICULAS, LINHASMATRICULAS, ETC. ***'
    Public Sub ApagaTurmaERelacoes(pkTurma As Integer, user As String, ip As String)

        ' Every table touched below is first read in full and passed to this log service with a
        ' fixed key before its rows are deleted. The log therefore holds exactly what was removed.
        Dim logServ As New LogService(user, ip)

        ' Left joins from the class keep the class row even when it has no enrollments, offers or
        ' enrollment lines; those columns then come back null. DISTINCT applies to the whole
        ' selected row. Because of that, the same offer turn or enrollment can appear on many
        ' rows, which is why each key set is reduced with Distinct below.
        Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " + OfertaTurno.Columns.Pk_OfertaTurno + " PK_OfertaTurno",
                                        LinhaMatricula.Columns.Pk_LinhaMatricula + " PK_LinhaMatricula",
                                        Matricula.Columns.Pk_Matricula + " FK_Matricula",
                                        Matricula.Columns.Fk_EncarregadoEducacao + " FK_EncEdc") _
                                 .From(Turma.Schema) _
                                 .LeftOuterJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                 .LeftOuterJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                 .LeftOuterJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                 .LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                 .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma) _
                                 .ExecuteDataSet.Tables(0)

            ' The three key lists are built once, before any delete, so steps that run after the
            ' offer turns or the class are gone still target the original dependent rows.
            Dim sPksOfertas As String = UtilService.BuildIN(dt.Distinct("PK_OfertaTurno"), "")
            Dim sPksLinhasMatriculas As String = UtilService.BuildIN(dt.Distinct("PK_LinhaMatricula"), "")
            Dim sPksMatriculas As String = UtilService.BuildIN(dt.Distinct("FK_Matricula"), "")

            ' Oferta Turno
            Using dtOfertasTurno As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.OfertaTurno & " WHERE " & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & sPksOfertas, SQL.EmptyParam)
                ' Offer turns of the class are logged, then deleted by the collected keys.
                logServ.SetLog("5B8C8DC3-7444-4E1C-B7BF-A0A6543A40CF", dtOfertasTurno)
                SQL.X(BdItem.MySql, "DELETE " & Tables.OfertaTurno & " WHERE " & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & sPksOfertas, SQL.EmptyParam)
            End Using

            ' Oferta Professor
            Using dtOfertaProf As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.OfertaProfessor & " WHERE " & OfertaProfessor.Columns.Fk_OfertaTurno & " IN " & sPksOfertas, SQL.EmptyParam)
                ' Teacher assignments are found through their offer-turn foreign key, using the
                ' list collected up front rather than the now-deleted offer-turn rows.
                logServ.SetLog("223ED0B7-41D7-4806-8C1D-284ABDA03C7A", dtOfertaProf)
                SQL.X(BdItem.MySql, "DELETE " & Tables.OfertaProfessor & " WHERE " & OfertaProfessor.Columns.Fk_OfertaTurno & " IN " & sPksOfertas, SQL.EmptyParam)
            End Using

            ' Turmas
            Using dtTurma As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.Turma & " WHERE " & Turma.Columns.Pk_Turma & " = @pkTurma ", SQL.Parameter("pkTurma", pkTurma))
                ' The class row itself is selected and deleted with a bound parameter rather than
                ' an IN list.
                logServ.SetLog("1E6F6183-F2EA-4C46-A17C-54A6F6C07642", dtTurma)
                SQL.X(BdItem.MySql, "DELETE " & Tables.Turma & " WHERE " & Turma.Columns.Pk_Turma & " = @pkTurma ", SQL.Parameter("pkTurma", pkTurma))
            End Using

            ' Oferta Curricular
            Using dtOfertaCurricular As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.OfertaCurricular & " WHERE " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma ", SQL.Parameter("pkTurma", pkTurma))
                ' Curricular offers are matched directly by their class foreign key, so they do
                ' not depend on the joined key lists.
                logServ.SetLog("4285FD16-ECBA-4012-9BAC-1965C725C6BE", dtOfertaCurricular)
                SQL.X(BdItem.MySql, "DELETE " & Tables.OfertaCurricular & " WHERE " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma ", SQL.Parameter("pkTurma", pkTurma))
            End Using

            ' Matriculas
            Using dtMatriculas As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.Matricula & " WHERE " & Matricula.Columns.Pk_Matricula & " IN " & sPksMatriculas, SQL.EmptyParam)
                ' Enrollments are removed by the keys gathered from the initial join on
                ' Matricula.Fk_Turma.
                logServ.SetLog("824DD131-EFFB-4905-8182-0CF9F1B05EF4", dtMatriculas)
                SQL.X(BdItem.MySql, "DELETE " & Tables.Matricula & " WHERE " & Matricula.Columns.Pk_Matricula & " IN " & sPksMatriculas, SQL.EmptyParam)
            End Using

            ' Linhas matriculas
            Using dtLinhasMatriculas As DataTable = SQL.Q(BdItem.MySql, "SELECT * FROM " & Tables.LinhaMatricula & " WHERE " & LinhaMatricula.Columns.Pk_LinhaMatricula & " IN " & sPksLinhasMatriculas, SQL.EmptyParam)
                ' Enrollment lines are removed by the keys gathered through the offer turns of the
                ' class.
                logServ.SetLog("95BF53A0-07A6-4638-BB17-5E68ADF0465B", dtLinhasMatriculas)
                SQL.X(BdItem.MySql, "DELETE " & Tables.LinhaMatricula & " WHERE " & LinhaMatricula.Columns.Pk_LinhaMatricula & " IN " & sPksLinhasMatriculas, SQL.EmptyParam)
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Returns a dictionary from discipline key to its short name, for the given discipline keys
    ''' only.
    ''' </summary>
    Public Function DaListaNomesReduzidosDisciplinas(lidsDisciplinas As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim dict As Dictionary(Of Integer, String)
        ' DISTINCT keeps one row per key and name pair, so each discipline key appears once when
        ' the dictionary is built.
        Dim query = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " + Disciplina.Columns.Pk_Disciplina,
                                          Disciplina.Columns.NomeReduzido) _
                            .From(Disciplina.Schema) _
                            .Where(Disciplina.Columns.Pk_Disciplina) _
                            .In(lidsDisciplinas)

        Using dt As DataTable = query.ExecuteDataSet.Tables(0)
            ' Keys are read from the Pk_Disciplina column and values from NomeReduzido, by column
            ' name.
            dict = dt.ToDictionary(Of Integer, String)(Disciplina.Columns.Pk_Disciplina,
                                                       Disciplina.Columns.NomeReduzido)
        End Using

        Return dict
    End Function

    ''' <summary>
    ''' Loads the class record by its key and returns its Fk_Gestor value.
    ''' </summary>
    Public Function ListarIDProfGestor(pkTurma As Integer) As Integer
        Dim turma As New Turma(pkTurma)
        Return turma.Fk_Gestor
    End Function

    ''' <summary>
    ''' Devolve boolean conforme forem encontradas ou não faltas / notas para a disciplina indicada.
    ''' </summary>
    Public Function ListarSeDisciplinaTemNotasOuFaltasAssociadas(pkOfertaCurricular As Integer) As Boolean
        ' The SELECT with its joins is produced by the builder, and the WHERE, GROUP BY and HAVING
        ' clauses are appended as text with a bound parameter. Only offer turns that have
        ' enrollment lines pass the inner join. Rows are grouped per offer turn and per
        ' combination of the three period alineas and grades. A group survives when it has a grade
        ' row with an alinea above 0 or a non-empty grade, or when it counts any absence. Example:
        ' a single grade row with all alineas 0, empty grades and no absences fails both branches,
        ' so the result is False.
        Using dt As DataTable = SQL.Q(BdItem.MySql,
                                   InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
                                                 .From(OfertaTurno.Schema) _
                                                 .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                                 .LeftOuterJoin(MatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                                 .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                                 .BuildSqlStatement() +
                                   " WHERE " + OfertaTurno.Columns.Fk_OfertaCurricular + " = @pkOfertaCurricular " +
                                   " GROUP BY " + String.Join(", ",
                                                              OfertaTurno.Columns.Pk_OfertaTurno,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea1Periodo,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea2Periodo,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea3Periodo,
                                                              LinhaMatriculaNota.Columns.Nota1P,
                                                              LinhaMatriculaNota.Columns.Nota2P,
                                                              LinhaMatriculaNota.Columns.Nota3P) +
                                   " HAVING (COUNT(" + LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota + ") > 0 AND " +
                                            "(ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea1Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea2Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea3Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota1P + ", '') <> '' OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota2P + ", '') <> '' OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota3P + ", '') <> '')) " +
                                        "OR COUNT(" + MatriculaFaltum.Columns.Pk_MatriculaFalta + ") > 0",
                                   SQL.Parameter("pkOfertaCurricular", pkOfertaCurricular))
            ' One surviving group is enough to report that the curricular offer has grades or
            ' absences.
            Return dt.Rows.Count > 0
        End Using

    End Function

    ''' <summary>
    ''' Devolve lista de alunos com notas ou faltas a uma disciplina (Configuração excluir disciplina).
    ''' </summary>
    Public Function DaAlunosPorIdsOfertasCurricularComNotasOuFaltas(pkOfertaCurricular As Integer) As List(Of DTOAlunoIdentSimples)
        ' Fallback result, returned whenever nothing qualifies or the student service returns
        ' Nothing.
        Dim lstAlunosSimples As New List(Of DTOAlunoIdentSimples)

        ' Same filter as ListarSeDisciplinaTemNotasOuFaltasAssociadas, with the enrollment's
        ' student added to the select and the grouping. Because of that, each surviving group
        ' names a student who has grades or absences in this offer.
        Using dt As DataTable = SQL.Q(BdItem.MySql,
                                   InovarDal.DALENSINOBASICO.DB.Select(OfertaTurno.Columns.Pk_OfertaTurno,
                                                         Matricula.Columns.Fk_Aluno) _
                                                 .From(OfertaTurno.Schema) _
                                                 .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                                 .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                                 .LeftOuterJoin(MatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                                 .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                                 .BuildSqlStatement() +
                                   " WHERE " + OfertaTurno.Columns.Fk_OfertaCurricular + " = @pkOfertaCurricular " +
                                   " GROUP BY " + String.Join(", ",
                                                              OfertaTurno.Columns.Pk_OfertaTurno,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea1Periodo,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea2Periodo,
                                                              LinhaMatriculaNota.Columns.Fk_Alinea3Periodo,
                                                              LinhaMatriculaNota.Columns.Nota1P,
                                                              LinhaMatriculaNota.Columns.Nota2P,
                                                              LinhaMatriculaNota.Columns.Nota3P,
                                                              Matricula.Columns.Fk_Aluno) +
                                   " HAVING (COUNT(" + LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota + ") > 0 AND " +
                                            "(ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea1Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea2Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Fk_Alinea3Periodo + ", 0) > 0 OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota1P + ", '') <> '' OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota2P + ", '') <> '' OR " +
                                             "ISNULL(" + LinhaMatriculaNota.Columns.Nota3P + ", '') <> '')) " +
                                        "OR COUNT(" + MatriculaFaltum.Columns.Pk_MatriculaFalta + ") > 0",
                                   SQL.Parameter("pkOfertaCurricular", pkOfertaCurricular))

            ' With no qualifying groups, the student service is not called.
            If dt.Rows.Count = 0 Then
                Return lstAlunosSimples
            End If

            ' A student can surface in several groups (one per offer turn or grade combination),
            ' so the ids are reduced to distinct values first.
            Dim lidsAlunos As List(Of Integer) = dt.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)
            Dim alunosSimples = New AlunoService().GetIdentificacoesSimples(lidsAlunos)
            ' Nothing from the student service is replaced by the empty list, so this method never
            ' returns Nothing.
            Return If(alunosSimples IsNot Nothing, alunosSimples, lstAlunosSimples)
        End Using
    End Function

    ''' <summary>
    ''' Finds the curricular offer of a class for a discipline by joining the offer to its matrix.
    ''' The first cell of the result is returned, with no ordering if several offers match.
    ''' </summary>
    Public Function ListarPKOfertaCurricular(pkTurma As Integer, pkDisciplina As Integer) As Integer
        Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular) _
               .From(MatrizCurricular.Schema) _
               .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
               .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
               .ExecuteDataSet().Tables(0)
            Return dt.FirstCell(Of Integer)(0)
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole Disciplina entity of the discipline behind a curricular offer, reached
    ''' through the offer's matrix. FirstOrDefault gives Nothing when the offer key matches no row.
    ''' </summary>
    Public Function DaNomeDisciplinaPelaOfertaCurricular(idOferta As Integer) As Disciplina
        Return InovarDal.DALENSINOBASICO.DB.Select() _
                             .From(Disciplina.Schema) _
                             .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                             .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                             .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(idOferta) _
                             .ExecuteAsCollection(Of DisciplinaCollection).FirstOrDefault
    End Function

End Class
End Namespace
