' Looks up, for one student, an enrolment's situation abbreviation, the latest enrolment data in a
' school year, or the latest school year enrolled; it can also list every basic-education
' enrolment of a school. Each method searches up to three enrolment stores: the basic one through
' DB and the Matricula/Turma classes, the professional one through BriteRix.DAL, and the EFA one
' through InovarDal's EFA factory or raw SQL. DaDadosMatriculaAlunoNosProgramas tries basic first,
' then professional, then EFA, and a later store is searched only while no enrolment has been
' found. Year names come from the NomeAnoEscolar list, and GetDicAnoNivel maps each year to its
' teaching level.
#Region "Imports"

Imports System.Collections.Generic

Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

#End Region

Namespace GLOBAL_
    Partial Public Class AlunoService


#Region "Ultimo Ano Lectivo em que esteve matriculado"

        ''' <summary>
        ''' Returns the year of the last enrollment of a student
        ''' </summary> 
        ''' <param name="pkAluno">Identifier of the Student</param>
        ''' <returns>Returns an integer with the year of the last enrollment</returns>
        Public Function DaUltimoAnoLectivoFrequentadoPeloAluno(pkAluno As Integer) As Integer

            ' Joins each of the student's enrolments to its Turma, skips turmas whose Fk_Ano is
            ' 108, and sorts by AnoLectivo descending, so the first cell holds the most recent
            ' year. What comes back when no row matches depends on FirstCell, which is given 0.
            Return DB.Select(Turma.Columns.AnoLectivo & " AnoLectivo").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(Turma.Columns.Fk_Ano) _
                            .IsNotEqualTo(108).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
        End Function

#End Region

#Region "Situaçao de Matricula"


        ''' <param name="IDMatricula">ID Matricula</param> 
        ''' <returns>A string com o estado de matrícula (M/A/R/T/C/X).</returns>
        Public Function DaSituacaoMatriculaAlunoNosProgramas(ByVal IDMatricula As Integer, ByVal MatriculaBasico As Boolean,
                                                             ByVal MatriculaEFA As Boolean,
                                                             ByVal MatriculaProfissional As Boolean) As String
            ' "X" is returned when the id is 0, when no program flag is set, or when the situation
            ' id found has no entry in the SituacaoMatricula list.
            Dim ResultadoEstadoMatricula As String = "X"

            If IDMatricula = 0 Then Return ResultadoEstadoMatricula

            ' The whole situation table is loaded on every call and later searched in memory by
            ' primary key.
            Dim lSituacoesMatricula As List(Of DALMISI.SituacaoMatricula) = New DALMISI.SituacaoMatriculaCollection().Load().GetList()
            ' Stays 0 when no branch finds a situation; the lookup below then searches for key 0.
            Dim SituacaoMatriculaBase As Integer = 0
            Dim resultado As DALMISI.SituacaoMatricula

            ' Select Case True runs only the first case whose flag is true, checked in the order
            ' Basico, Profissional, EFA rather than in parameter order. When several flags are
            ' set, only the basic store is read.
            Select Case True
                Case MatriculaBasico
                    Dim oMatricula As New Matricula(IDMatricula)

                    ' IsNew is true when no basic Matricula row has this id, so
                    ' SituacaoMatriculaBase stays 0.
                    If Not oMatricula.IsNew Then
                        If oMatricula.Fk_SituacaoDaMatriculaHasValue Then
                            SituacaoMatriculaBase = oMatricula.Fk_SituacaoDaMatricula
                        End If
                    End If
                Case MatriculaProfissional
                    ' A professional enrolment can have several LinhaMatricula rows. Sorting them
                    ' by situation id ascending and taking the first non-null one picks the
                    ' smallest situation id. For example, lines with situations null, 3 and 5 give
                    ' 3.
                    Dim ds As DataSet = BriteRix.DAL.DB.Select(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).From(BriteRix.DAL.LinhaMatricula.Schema).Where(BriteRix.DAL.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).OrderAsc(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).ExecuteDataSet
                    For Each r As DataRow In ds.Tables(0).Rows
                        ' Null situations are skipped instead of converted, so CInt never sees
                        ' DBNull.
                        If r("Fk_SituacaoMatricula") IsNot DBNull.Value Then
                            SituacaoMatriculaBase = CInt(r("Fk_SituacaoMatricula"))

                            Exit For
                        End If
                    Next

                Case MatriculaEFA
                    Dim ORMMatricula As InovarDal.EFAOrmModel.Matricula
                    ORMMatricula = InovarDal.DataAcessFactorys.EFAFactory.GetMatriculaById(IDMatricula)
                    ' An EFA enrolment that was not found is detected through IsNew, which leaves
                    ' the base situation at 0.
                    If Not ORMMatricula.IsNew Then
                        SituacaoMatriculaBase = ORMMatricula.Fk_Situacao
                    End If


            End Select

            resultado = Nothing
            ' Matches on primary key. Abreviatura is one of the codes listed in the returns
            ' comment.
            resultado = lSituacoesMatricula.Find(Function(p) p.Pk_SituacaoMatricula = SituacaoMatriculaBase)

            If resultado IsNot Nothing Then
                ResultadoEstadoMatricula = resultado.Abreviatura

            End If


            Return ResultadoEstadoMatricula
        End Function

#End Region

#Region "Novos Métodos"

        ''' <summary>
        ''' Fills one DTO with the student's latest enrolment in AnoLectivo. The basic, professional
        ''' and EFA stores are searched in that order, each only if its flag is set and no earlier
        ''' store produced an enrolment. A returned FK_Matricula of 0, with all three Matricula_
        ''' flags false, means nothing was found.
        ''' </summary>
        Public Function DaDadosMatriculaAlunoNosProgramas(ByVal IDAluno As Integer, ByVal AnoLectivo As Integer,
                                                          ByVal ProcuraBasico As Boolean, ByVal ProcuraEFA As Boolean,
                                                          ByVal ProcuraProfissional As Boolean,
                                                          ByVal lidsSituacoesExcluir As List(Of Integer)) As DTOAlunoTurmaMatricula
            Dim u As New UtilService
            ' Appends -1 to the caller's list when it is empty, so the NotIn clause below always
            ' gets at least one value. The caller's list keeps the added -1.
            If lidsSituacoesExcluir.Count = 0 Then lidsSituacoesExcluir.Add(-1)

            ' FK_Matricula starts at 0, and the professional and EFA branches test that value to
            ' know whether an earlier branch already found an enrolment.
            Dim DadosMatriculaAlunoTurma As New DTOAlunoTurmaMatricula(IDAluno, 0, "", 0, 0, 0, "", "", 0, "", False, False, False)
            Dim lAnos As List(Of DALIDENT.NomeAnoEscolar) = New DALIDENT.NomeAnoEscolarCollection().Load().GetList()
            ' Maps each NomeAnoEscolar id to its Fk_NivelEnsino. Ids that are missing from the map
            ' are treated as level 0 below.
            Dim Mapeamento_Ano_Nivel As Dictionary(Of Integer, Integer) = GetDicAnoNivel()

            If ProcuraBasico Then
                ' Rows are ordered by DataMatricula descending, so the first row is the newest
                ' enrolment whose situation is not in the excluded list.
                Dim dt As DataTable = DB.Select(Matricula.Columns.Pk_Matricula, Turma.Columns.Fk_Ano, Turma.Columns.Pk_Turma, Turma.Columns.Designacao, Matricula.Columns.Fk_Nivel, Matricula.Columns.Fk_AnoNaTurma, Turma.Columns.Fk_Escola) _
                    .From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                    .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                    .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                    .And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(lidsSituacoesExcluir) _
                    .OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet().Tables(0)
                dt.UnNullify()

                ' Only the first row is used, because the loop exits at its end.
                For Each row As DataRow In dt.Rows
                    DadosMatriculaAlunoTurma.FK_Matricula = row.Try("PK_Matricula", 0)
                    DadosMatriculaAlunoTurma.FK_Turma = row.Try("PK_Turma", 0)
                    DadosMatriculaAlunoTurma.Nome_Turma = row.Try(Of String)("Designacao", "")

                    Dim IDAnoTurma As Integer = row.Try("FK_Ano", 0)
                    Dim IDNivel As Integer = row.Try("FK_Nivel", 0)
                    Dim IDEscolaAgrupamento As Integer = row.Try("Fk_Escola", 0)

                    Dim NivelDoAno As Integer = If(Mapeamento_Ano_Nivel.ContainsKey(IDAnoTurma), Mapeamento_Ano_Nivel(IDAnoTurma), 0)
                    Dim NivelDoNivel As Integer = If(Mapeamento_Ano_Nivel.ContainsKey(IDNivel), Mapeamento_Ano_Nivel(IDNivel), 0)

                    ' Picks the year from the turma when its level differs from the level of the
                    ' enrolment's own Fk_Nivel, and otherwise keeps Fk_Nivel. For example, suppose
                    ' turma year 7 and nivel 8 both map to level 2: the result is 8. If nivel 8
                    ' mapped to level 3 instead, the result would be 7. If neither id is mapped,
                    ' both levels are 0 and Fk_Nivel is kept.
                    DadosMatriculaAlunoTurma.FK_Ano = If(NivelDoAno <> NivelDoNivel, IDAnoTurma, IDNivel)

                    Dim ResultadoBasico As DALIDENT.NomeAnoEscolar = Nothing
                    ResultadoBasico = lAnos.Find(Function(p) p.PK_NomeAnoEscolar = DadosMatriculaAlunoTurma.FK_Ano)

                    If ResultadoBasico IsNot Nothing Then
                        ' Replace is case-sensitive here and removes every " ano" in the short
                        ' name. A name like "7 ano" becomes "7".
                        DadosMatriculaAlunoTurma.Nome_AnoEscolar = Replace(ResultadoBasico.NomeAbreviadoParaTurma, " ano", "")
                    End If

                    ' A school is loaded by primary key only for a non-zero id. Otherwise the name
                    ' stays empty.
                    DadosMatriculaAlunoTurma.Nome_Escola = If(IDEscolaAgrupamento = 0, "", New DALIDENT.EscolasAgrupamento(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, IDEscolaAgrupamento).NomeEscola)
                    DadosMatriculaAlunoTurma.FK_EscolaAgrupamento = IDEscolaAgrupamento

                    DadosMatriculaAlunoTurma.Matricula_Basico = True
                    'so admito o ultimo
                    Exit For
                Next
            End If

            If ProcuraProfissional AndAlso DadosMatriculaAlunoTurma.FK_Matricula = 0 Then
                ' The joins run Turma, then OfertaCurricular, OfertaTurno, LinhaMatricula and
                ' Matricula. Only the SELECT/FROM/JOIN part is built by the query builder; WHERE,
                ' GROUP BY and ORDER BY are appended as text, with the year and student passed as
                ' parameters.
                Dim Query As String = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma & " AS IDTurma",
                                                                         BriteRix.DAL.Turma.Columns.Fk_Ano & " AS IDAno",
                                                                         BriteRix.DAL.Tables.Turma & "." & BriteRix.DAL.Turma.Columns.Designacao & " AS NomeTurma",
                                                                         BriteRix.DAL.Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                                                                         BriteRix.DAL.Matricula.Columns.Fk_Aluno & " AS IDAluno",
                                                                         BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento & " AS EscolaAgrupamento") _
                    .From(BriteRix.DAL.Turma.Schema) _
                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn) _
                    .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                    .BuildSqlStatement()

                ' Lines whose situation is 6 are excluded. The excluded-situation list is not
                ' applied in this branch.
                Query &= "WHERE (" & BriteRix.DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" &
                         BriteRix.DAL.Matricula.Columns.Fk_Aluno & " = @IDAluno) AND (" &
                         BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 6) "

                ' Grouping collapses the many LinhaMatricula rows of one enrolment into a single
                ' row per turma and enrolment. DataMatricula is grouped too so that ORDER BY can
                ' use it.
                Query &= "GROUP BY " & BriteRix.DAL.Turma.Columns.Pk_Turma & ", " &
                         BriteRix.DAL.Tables.Turma & "." & BriteRix.DAL.Turma.Columns.Designacao & ", " &
                         BriteRix.DAL.Matricula.Columns.Pk_Matricula & ", " &
                         BriteRix.DAL.Matricula.Columns.Fk_Aluno & ", " &
                         BriteRix.DAL.Turma.Columns.Fk_Ano & ", "

                Query &= BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento & ", " &
                         BriteRix.DAL.Matricula.DataMatriculaColumn.QualifiedName & " "

                ' Newest enrolment first; when two share a date, the higher Fk_Ano wins. Only that
                ' first row is used below.
                Query &= "ORDER BY " & BriteRix.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DESC, " &
                         BriteRix.DAL.Turma.Columns.Fk_Ano & " DESC  "

                ' Runs against the professional connection, because these tables live in a
                ' different store from the basic ones.
                Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Profissional, Query _
                                   , SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo), SQL.Parameter(Of Integer)("IDAluno", IDAluno))
                dt.UnNullify()

                For Each row As DataRow In dt.Rows

                    DadosMatriculaAlunoTurma.FK_Matricula = row.Try("IDMatricula", 0)
                    DadosMatriculaAlunoTurma.FK_Turma = row.Try("IDTurma", 0)
                    DadosMatriculaAlunoTurma.FK_Ano = row.Try("IDAno", 0)
                    DadosMatriculaAlunoTurma.Nome_Turma = row.Try(Of String)("NomeTurma", "")
                    DadosMatriculaAlunoTurma.FK_EscolaAgrupamento = row.Try("EscolaAgrupamento", 0)
                    DadosMatriculaAlunoTurma.Nome_Escola = If(DadosMatriculaAlunoTurma.FK_EscolaAgrupamento = 0, "", New DALIDENT.EscolasAgrupamento(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, DadosMatriculaAlunoTurma.FK_EscolaAgrupamento).NomeEscola)

                    Dim ResultadoProfissional As DALIDENT.NomeAnoEscolar = Nothing
                    ResultadoProfissional = lAnos.Find(Function(p) p.PK_NomeAnoEscolar = DadosMatriculaAlunoTurma.FK_Ano)

                    If ResultadoProfissional IsNot Nothing Then
                        DadosMatriculaAlunoTurma.Nome_AnoEscolar = Replace(ResultadoProfissional.NomeAbreviadoParaTurma, " ano", "")
                    End If

                    DadosMatriculaAlunoTurma.Matricula_Profissional = True

                    Exit For
                Next
            End If

            ' For EFA, the school fields keep their initial values of 0 and "".
            If ProcuraEFA AndAlso DadosMatriculaAlunoTurma.FK_Matricula = 0 Then
                Dim QueryEFA As String = "select M.Id Pk_Matricula, T.Id Pk_Turma, Designacao from EFA_Matricula M join EFA_Turma T on M.IdTurma = T.Id "
                ' Style 105 reads the date as dd-mm-yyyy. For AnoLectivo 2023 this gives
                ' 01-09-2023, so only EFA enrolments starting on or after that day and before
                ' 01-09-2024 are returned.
                QueryEFA &= "WHERE (Inicio >= CONVERT(DATETIME,'01-09-' + CONVERT(VARCHAR(11), @AnoLectivo),105)) AND (Inicio < CONVERT(DATETIME,'01-09-' + CONVERT(VARCHAR(11), @AnoLectivo + 1),105)) AND (IdAluno = @IDAluno) "
                ' Latest EFA enrolment start first, and the loop keeps only that row.
                QueryEFA &= "ORDER BY Inicio DESC "

                Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Efa, QueryEFA _
                                   , SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo), SQL.Parameter(Of Integer)("IDAluno", IDAluno))

                ' No UnNullify is applied to this table, so each column is checked against DBNull
                ' before conversion.
                For Each row As DataRow In dt.Rows

                    If row("PK_Matricula") IsNot DBNull.Value Then
                        DadosMatriculaAlunoTurma.FK_Matricula = CInt(row("PK_Matricula"))
                    End If
                    If row("PK_Turma") IsNot DBNull.Value Then
                        DadosMatriculaAlunoTurma.FK_Turma = CInt(row("PK_Turma"))
                    End If
                    ' EFA enrolments have no school year id, so FK_Ano is set to -1 and the year
                    ' name to the fixed label "EFA".
                    DadosMatriculaAlunoTurma.FK_Ano = -1
                    DadosMatriculaAlunoTurma.Nome_AnoEscolar = "EFA"
                    If row("Designacao") IsNot DBNull.Value Then
                        DadosMatriculaAlunoTurma.Nome_Turma = CStr(row("Designacao"))
                    End If

                    DadosMatriculaAlunoTurma.Matricula_EFA = True

                    Exit For
                Next
            End If

            Return DadosMatriculaAlunoTurma
        End Function

        Private Function GetDicAnoNivel() As Dictionary(Of Integer, Integer)
            ' Selects each NomeAnoEscolar id with its teaching level. Because the id is the
            ' primary key, each key appears once, and DISTINCT does not merge different levels for
            ' the same year.
            Return DALSASE.DB.Select("DISTINCT " & DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino) _
                .From(DALIDENT.NomeAnoEscolar.Schema).ExecuteDataSet().Tables(0).ToDictionary(Of Integer, Integer)(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino)
        End Function

        ''' <summary>
        ''' Lists basic-store enrolments in AnoLectivo for every agrupamento of IDEscola. The turma
        ''' years are queried in five batches, and the result is returned batch by batch. Each entry
        ''' is flagged as basic only.
        ''' </summary>
        Public Function DaListaAlunosInovarAlunos(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DTOAlunoTurmaMatricula)
            Dim RESULT As New List(Of DTOAlunoTurmaMatricula)

            Dim u As New UtilService
            Dim DicGrupos As New Dictionary(Of Integer, List(Of Integer))
            ' Year ids 1 to 45 are split into five lists. Each list drives one query with an IN
            ' clause on Turma.Fk_Ano.
            DicGrupos.Add(1, {1, 2, 3, 4, 5, 6, 7, 8, 9}.ToList)
            DicGrupos.Add(2, {10, 11, 12, 13, 14, 15, 16, 17, 18}.ToList)
            DicGrupos.Add(3, {19, 20, 21, 22, 23, 24, 25, 26, 27}.ToList)
            DicGrupos.Add(4, {28, 29, 30, 31, 32, 33, 34, 35}.ToList)
            DicGrupos.Add(5, {36, 37, 38, 39, 40, 41, 42, 43, 44, 45}.ToList)

            'Obtenção dos Agrupamentos da escola
            Dim dicAgrupamentos As New Dictionary(Of Integer, String)
            ' The agrupamentos of the school give both the school filter and the names later shown
            ' per row.
            Dim dsEscolas As DataSet = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
            For Each row As DataRow In dsEscolas.Tables(0).Rows
                Dim nomeEscola As String = u.TryGetValue(Of String)(row("NomeEscola"), "")

                ' Only the first name seen for an agrupamento id is kept.
                If Not dicAgrupamentos.ContainsKey(CInt(row("PK_EscolaAgrupamento"))) Then
                    dicAgrupamentos.Add(CInt(row("PK_EscolaAgrupamento")), nomeEscola)
                End If
            Next

            ' With no agrupamentos, the empty list is returned before any enrolment query, so the
            ' IN clause below never receives an empty list.
            If dicAgrupamentos.Count = 0 Then Return RESULT

            Dim lANos As List(Of DALIDENT.NomeAnoEscolar) = New DALIDENT.NomeAnoEscolarCollection().Load().GetList()

            For Each GrupoDeAnos As Integer In DicGrupos.Keys
                ' Grouping by every selected column returns each distinct enrolment and turma
                ' combination once.
                Dim ds As DataTable = DB.Select(SubSonic.Aggregate.GroupBy(Matricula.Pk_MatriculaColumn, "PK_Matricula"),
                                                  SubSonic.Aggregate.GroupBy(Matricula.Fk_AlunoColumn, "IDAluno"),
                                                  SubSonic.Aggregate.GroupBy(Turma.Pk_TurmaColumn, "IDTurma"),
                                                  SubSonic.Aggregate.GroupBy(Turma.DesignacaoColumn, "NomeTurma"),
                                                  SubSonic.Aggregate.GroupBy(Turma.Fk_AnoColumn, "IDAnoTurma"),
                                                  SubSonic.Aggregate.GroupBy(Turma.Fk_EscolaColumn, "IDEscola"),
                                                  SubSonic.Aggregate.GroupBy(Matricula.Fk_NivelColumn, "IDNivel"),
                                                  SubSonic.Aggregate.GroupBy(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma")) _
                    .From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                    .Where(Turma.Columns.Fk_Escola).In(dicAgrupamentos.Keys.ToList) _
                    .And(Turma.Columns.Fk_Ano).In(DicGrupos(GrupoDeAnos)) _
                    .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)

                ' Student records are loaded in one call per batch, for the distinct student ids
                ' in that batch.
                Dim dicID As Dictionary(Of Integer, DALIDENT.IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(ds.Distinct(Of Integer)("IDAluno"))
                For Each row As DataRow In ds.Rows

                    ' The indexer throws KeyNotFoundException if DaIdentAlunos returned no record
                    ' for this student id.
                    Dim objIdentAluno As DALIDENT.IdentAluno = dicID(CInt(row("IDAluno")))
                    Dim objID_MATRICULA As Integer = u.TryGetValue(Of Integer)(row("PK_Matricula"), 0)
                    Dim objNOMETURMA As String = u.TryGetValue(Of String)(row("NomeTurma"), "")
                    Dim objID_TURMA As Integer = u.TryGetValue(Of Integer)(row("IDTurma"), 0)
                    Dim objIDANOTURMA As Integer = u.TryGetValue(Of Integer)(row("IDAnoTurma"), 0)
                    Dim objIDESCOLA As Integer = u.TryGetValue(Of Integer)(row("IDEscola"), 0)
                    Dim objNOME_AGRUPAMENTO As String = ""
                    Dim objNome_Do_Ano As String = ""

                    ' IDEscola comes from Turma.Fk_Escola, which the query limited to the
                    ' agrupamento keys, so a name is normally found.
                    If dicAgrupamentos.ContainsKey(objIDESCOLA) Then
                        objNOME_AGRUPAMENTO = dicAgrupamentos(objIDESCOLA)
                    End If
                    Dim resultado As DALIDENT.NomeAnoEscolar = Nothing
                    resultado = lANos.Find(Function(p) p.PK_NomeAnoEscolar = objIDANOTURMA)
                    If resultado IsNot Nothing Then
                        objNome_Do_Ano = Replace(resultado.NomeAbreviadoParaTurma, " ano", "")
                    End If

                    ' The flags True, False, False mark each entry as a basic enrolment. The
                    ' processo number and name come from the student's identity record, not from
                    ' the enrolment row.
                    RESULT.Add(New DTOAlunoTurmaMatricula(objIdentAluno.Pk_IdentAluno, objIdentAluno.NumeroProcesso, objIdentAluno.Nome,
                                                          objID_MATRICULA,
                                                          objID_TURMA, objIDANOTURMA, objNome_Do_Ano, objNOMETURMA, objIDESCOLA, objNOME_AGRUPAMENTO,
                                                           True, False, False))
                Next
            Next
            Return RESULT
        End Function

#End Region

    End Class
End Namespace
