' Gathers and cleans the data behind a statistics export. Pre-school export rows are read and
' deleted per school and moment. Per-class lists of curricular matrices are built for the basic
' and pre-school groups. The school code for the vocational and adult-education settings is
' resolved, and classes covered by a contract type are counted and given a MISI code. The list and
' count methods share one pattern: expand the school into its agrupamento schools, build an IN
' list, then run hand-built SQL with the academic year as a parameter.
' DaTurmasAbrangidasContratoME depends on ConstroiCodigoTurmaParaMISI, Da_Tipo_Curso_CEF and
' MISIService for codes.
Imports System.Data
Imports System.Data.SqlClient
Imports SubSonic.Utilities
Imports InovarDal.DALCandidatura
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALSECRETARIA
Imports SisoDb.Content
Imports MilaLia.Core
Imports System.Linq
Imports MilaLia.Core.CacheManager
Imports System.Web.SessionState
Imports System.Web
Imports RestSharp
Imports Newtonsoft.Json
Imports i9.Services.CredentialManager
Imports i9.Services

Namespace GLOBAL_

Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Returns one DTO per stored pre-school export row matching both the school and the moment, or
    ''' an empty list when none match. Each row loads its EscolasAgrupamento record in its own query
    ''' to supply the MISI school code and name, so cost grows with the row count. The age and sex
    ''' counters are passed through unchanged.
    ''' </summary>
    Public Function LeDadosExportacaoMISIPreEscolar(ByVal IDEscola As Integer, ByVal MomentoExportacao As Integer) As List(Of TalroZo.DALDTOs.DTOExportacaoMisiPreEscolar)
        Dim ListaDadosPreEscolarExp As New List(Of TalroZo.DALDTOs.DTOExportacaoMisiPreEscolar)

        Dim dsExportacoesPreEscolar As DataSet = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Schema).Where(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Columns.Fk_Escola).IsEqualTo(IDEscola).And(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Columns.Momento).IsEqualTo(MomentoExportacao).ExecuteDataSet()
        For Each rowExportPE As DataRow In dsExportacoesPreEscolar.Tables(0).Rows
            Dim EscolaAgrupamento As New InovarDal.DALIDENT.EscolasAgrupamento(CInt(rowExportPE("FK_EscolaAgrupamento")))
            ListaDadosPreEscolarExp.Add(New TalroZo.DALDTOs.DTOExportacaoMisiPreEscolar(rowExportPE("PK_ExportacaoMISIDadosPreEscolar"), EscolaAgrupamento.Pk_EscolaAgrupamento, EscolaAgrupamento.CodigoEscolaMISI, EscolaAgrupamento.NomeEscola, rowExportPE("TotalTurmas"), rowExportPE("Idade3SexoM"), rowExportPE("Idade3SexoF"), rowExportPE("Idade4SexoM"), rowExportPE("Idade4SexoF"), rowExportPE("Idade5SexoM"), rowExportPE("Idade5SexoF"), rowExportPE("Idade6SexoM"), rowExportPE("Idade6SexoF")))
        Next

        Return ListaDadosPreEscolarExp
    End Function

    ''' <summary>
    ''' Fetches only the primary keys of the rows for this school and moment, then deletes them one
    ''' at a time. Deletion therefore goes through the same single-record path as
    ''' ApagaRegistoEscolaExportacaoMISIPreEscolar, and a failure partway leaves the earlier rows
    ''' already removed.
    ''' </summary>
    Public Sub ApagaRegistosPreEscolarExportacao(ByVal IDEscola As Integer, ByVal MomentoExportacao As Integer)

        Dim dsExportacoesPreEscolar As DataSet = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Columns.Pk_ExportacaoMISIDadosPreEscolar).From(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Schema).Where(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Columns.Fk_Escola).IsEqualTo(IDEscola).And(InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Columns.Momento).IsEqualTo(MomentoExportacao).ExecuteDataSet()
        For Each RowPE As DataRow In dsExportacoesPreEscolar.Tables(0).Rows
            ApagaRegistoEscolaExportacaoMISIPreEscolar(RowPE("Pk_ExportacaoMISIDadosPreEscolar"))
        Next

    End Sub

    ''' <summary>
    ''' Deletes a single pre-school export row by primary key through the generated data-access
    ''' class.
    ''' </summary>
    Public Sub ApagaRegistoEscolaExportacaoMISIPreEscolar(ByVal IDRegisto As Integer)

        InovarDal.DALENSINOBASICO.ExportacaoMISIDadosPreEscolar.Delete(IDRegisto)

    End Sub

    ''' <summary>
    ''' Builds a map from class id to the distinct curricular matrix ids that have at least one
    ''' discipline flagged for export in the given academic year. Only classes of the school's
    ''' agrupamento schools are included, and classes whose FK_Ano is 14, 15 or 16 are left out.
    ''' Because the filter is NOT IN, classes with FK_Ano 1 to 4 also appear here, as well as in the
    ''' pre-school variant.
    ''' </summary>
    Public Function DaListaTurmasMatrizCurrBasicoExportarMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As Dictionary(Of Integer, List(Of Integer))


        Dim ListaturmasMatriz As New Dictionary(Of Integer, List(Of Integer))

        ' Starts the IN list with -1 so it is never empty. A school with no agrupamento rows
        ' yields "(-1)", and the SQL stays valid. With rows 7 and 9 it becomes "(-1, 7, 9)".
        Dim EscolasIN As String = "(-1"


        Dim util As New UtilService

        Dim dsEscola As DataSet = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema).Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()

        For Each rowEscola As DataRow In dsEscola.Tables(0).Rows

            EscolasIN &= ", " & rowEscola("PK_EscolaAgrupamento")

        Next

        EscolasIN &= ")"

        Dim sqlQuery As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma & " AS IDTurma", InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " AS IDMatriz").From(InovarDal.DALENSINOBASICO.Turma.Schema).InnerJoin(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()

        ' The WHERE and GROUP BY text is appended to the statement SubSonic builds. The year is a
        ' bound parameter, while the school list is spliced in as text. ExportarParaMISI <> 0
        ' treats any non-zero flag as exported.
        sqlQuery &= "WHERE (" & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " NOT IN (14, 15, 16)) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasIN & ") AND (" & InovarDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI & " <> 0) "
        ' Grouping by class and matrix removes duplicate pairs coming from several flagged
        ' disciplines of the same matrix.
        sqlQuery &= "GROUP BY " & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma & ", " & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " "
        Dim dsSQLQuery As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))


        For Each rowTurmaMatrizBasico As DataRow In dsSQLQuery.Rows
            ' The result has one row per (class, matrix) pair. Each class is handled only on its
            ' first row, and its matrices are gathered with an in-memory DataTable.Select instead
            ' of a new query. For example, rows (10,3), (10,5), (11,3) give 10 → [3,5] and 11 →
            ' [3].
            If Not ListaturmasMatriz.ContainsKey(rowTurmaMatrizBasico("IDTurma")) Then

                Dim ListaMatrizesCurr As New List(Of Integer)

                For Each rowMatriz As DataRow In dsSQLQuery.Select("IDTurma = " & CInt(rowTurmaMatrizBasico("IDTurma")) & "")

                    If Not ListaMatrizesCurr.Contains(rowMatriz("IDMatriz")) Then
                        ListaMatrizesCurr.Add(rowMatriz("IDMatriz"))

                    End If

                Next

                ' The list always holds at least the current row's matrix, so every class found
                ' gets an entry.
                If ListaMatrizesCurr.Count > 0 Then
                    ListaturmasMatriz.Add(rowTurmaMatrizBasico("IDTurma"), ListaMatrizesCurr)
                End If

            End If

        Next

        Return ListaturmasMatriz

    End Function

    ''' <summary>
    ''' Same algorithm as DaListaTurmasMatrizCurrBasicoExportarMISI, but keeps only classes whose
    ''' FK_Ano is 1, 2, 3 or 4.
    ''' </summary>
    Public Function DaListaTurmasMatrizCurrPreEscolarExportarMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As Dictionary(Of Integer, List(Of Integer))


        Dim ListaturmasMatriz As New Dictionary(Of Integer, List(Of Integer))

        ' Seeded with -1 so the IN list remains valid when the school has no agrupamento rows.
        Dim EscolasIN As String = "(-1"


        Dim util As New UtilService

        Dim dsEscola As DataSet = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema).Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()

        For Each rowEscola As DataRow In dsEscola.Tables(0).Rows

            EscolasIN &= ", " & rowEscola("PK_EscolaAgrupamento")

        Next

        EscolasIN &= ")"

        Dim sqlQuery As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma & " AS IDTurma", InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " AS IDMatriz").From(InovarDal.DALENSINOBASICO.Turma.Schema).InnerJoin(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()

        ' The only difference from the basic variant is the FK_Ano IN (1, 2, 3, 4) condition.
        sqlQuery &= "WHERE (" & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (1, 2, 3, 4)) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasIN & ") AND (" & InovarDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI & " <> 0) "
        sqlQuery &= "GROUP BY " & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma & ", " & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " "
        Dim dsSQLQuery As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))


        For Each rowTurmaMatrizBasico As DataRow In dsSQLQuery.Rows
            ' Handles each class once, on its first row, and collects its distinct matrices from
            ' the rows already loaded.
            If Not ListaturmasMatriz.ContainsKey(rowTurmaMatrizBasico("IDTurma")) Then

                Dim ListaMatrizesCurr As New List(Of Integer)

                For Each rowMatriz As DataRow In dsSQLQuery.Select("IDTurma = " & CInt(rowTurmaMatrizBasico("IDTurma")) & "")

                    If Not ListaMatrizesCurr.Contains(rowMatriz("IDMatriz")) Then
                        ListaMatrizesCurr.Add(rowMatriz("IDMatriz"))

                    End If

                Next

                If ListaMatrizesCurr.Count > 0 Then
                    ListaturmasMatriz.Add(rowTurmaMatrizBasico("IDTurma"), ListaMatrizesCurr)
                End If

            End If

        Next

        Return ListaturmasMatriz

    End Function

    ''' <summary>
    ''' Resolves the school code for the vocational setting from the Escola record with key 1. It
    ''' returns an empty string when no source gives a code.
    ''' </summary>
    Public Function DaCodigoEscolaProfissional() As String

        Dim IDEscolaMisi As Integer = 0
        Dim CodigoEscolaProfissional As String = ""
        Dim Escola As New BriteRix.DAL.Escola(1)

        ' Without Fk_EscolaMISI the id stays 0, and only the private-school branch can produce a
        ' code.
        If Escola.Fk_EscolaMISIHasValue Then
            IDEscolaMisi = Escola.Fk_EscolaMISI
        End If

        If Escola.EscolaPrivadaHasValue Then

            ' For a private school, the same id is looked up in EscolasPrivadoMISI. If it is
            ' found, its Codigo is used and the id is set to 0 so the public lookups below are
            ' skipped. If it is not found, the public lookups still run.
            If Escola.EscolaPrivada Then
                Dim EscolaPrivadaMISI As New BriteRix.DAL.EscolasPrivadoMISI(IDEscolaMisi)
                If Not EscolaPrivadaMISI.IsNew Then
                    IDEscolaMisi = 0
                    CodigoEscolaProfissional = EscolaPrivadaMISI.Codigo

                End If


            End If
        End If


        ' The id is tried first as an EscolasMISI key. If no school exists with it, the id is read
        ' as an AgrupamentosMISI key instead.
        If IDEscolaMisi <> 0 Then
            Dim EscolaMISI As New BriteRix.DAL.EscolasMISI(IDEscolaMisi)
            If EscolaMISI.IsNew Then
                Dim AgrupEscolaMISI As New BriteRix.DAL.AgrupamentosMISI(IDEscolaMisi)

                If Not AgrupEscolaMISI.IsNew Then

                    ' For an agrupamento, the code is taken from its seat school: the EscolasMISI
                    ' row whose Agrup_Id equals the agrupamento's Cod_Agrupamento and whose Sede
                    ' is "S".
                    Dim DsSede As DataSet = BriteRix.DAL.DB.Select(BriteRix.DAL.EscolasMISI.Columns.Cod_Escola).From(BriteRix.DAL.EscolasMISI.Schema).Where(BriteRix.DAL.EscolasMISI.Columns.Agrup_Id).IsEqualTo(AgrupEscolaMISI.Cod_Agrupamento).And(BriteRix.DAL.EscolasMISI.Columns.Sede).IsEqualTo("S").ExecuteDataSet()

                    ' If there is no seat row, or its code is null, the result stays empty. Only
                    ' the first row is used if several match.
                    If DsSede.Tables(0).Rows.Count > 0 Then
                        If DsSede.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                            CodigoEscolaProfissional = DsSede.Tables(0).Rows(0).Item(0)
                        End If

                    End If

                End If
            Else
                CodigoEscolaProfissional = EscolaMISI.Cod_Escola

            End If

        End If

        Return CodigoEscolaProfissional

    End Function

    ''' <summary>
    ''' Returns the code stored on the adult-education Escola record with key 1. Falls back to
    ''' codigoPorDefeito when that code is absent or 0. For example, a stored 0 with default "X"
    ''' returns "X".
    ''' </summary>
    Public Function DaCodigoEscolaRecorrente(codigoPorDefeito As String) As String

        Dim IDEscolaMisi As Integer = 0
        Dim CodigoEscolaRecorrente As String = codigoPorDefeito
        Dim Escola As New InovarRecorrenteDAL.DAL.Escola(1)

        If Escola.CodigoEscolaHasValue AndAlso Escola.CodigoEscola <> 0 Then
            CodigoEscolaRecorrente = Escola.CodigoEscola
        End If

        Return CodigoEscolaRecorrente

    End Function

    ''' <summary>
    ''' Lists the classes covered by one contract type in the given year. Each entry has the
    ''' distinct student count, a class code of at most 32 characters and a numeric MISI value.
    ''' Basic and secondary classes come from the Basico database. When TemProfissional is set,
    ''' vocational classes from the Profissional database are appended after them.
    ''' </summary>
    Public Function DaTurmasAbrangidasContratoME(ByVal IDEscola As Integer, ByVal IDTipoContratoME As Integer, ByVal AnoLectivo As Integer, ByVal ListaTurmasAgrupadasMISI As Dictionary(Of Integer, List(Of String)), ByVal TemProfissional As Boolean, ByVal TemEFA As Boolean, ByVal DataInicioTurmaEFA As String, ByVal DataFimTurmaEFA As String) As List(Of TalroZo.DALDTOs.DTOTotalTurmasMISI)

        Dim ListaDados As New List(Of TalroZo.DALDTOs.DTOTotalTurmasMISI)
        Dim TurmaEB As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout
        Dim ServicoMISI As New TalroZo.EnsinoSecundario.MISIService
        Dim CursoMISI As TalroZo.DALDTOs.DTOCursosMisi = Nothing
        ' Seeded with -1 so the school list is never an empty IN clause.
        Dim EscolasIN As String = "(-1"


        Dim util As New UtilService

        Dim dsEscola As DataSet = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema).Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()

        For Each rowEscola As DataRow In dsEscola.Tables(0).Rows

            EscolasIN &= ", " & rowEscola("PK_EscolaAgrupamento")

        Next

        EscolasIN &= ")"

        Dim sqlQuery As String = "SELECT " & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & ", COUNT(DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ") AS TotalAlunos, " & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & ", " & InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " AS NomeTurma "
        sqlQuery &= "FROM " & InovarDal.DALENSINOBASICO.Tables.Turma & " INNER JOIN " & InovarDal.DALENSINOBASICO.Tables.Matricula & " ON " & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & InovarDal.DALENSINOBASICO.Tables.Matricula & "." & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " INNER JOIN " & InovarDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI & " ON " & InovarDal.DALENSINOBASICO.Tables.Matricula & "." & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = " & InovarDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " "
        ' Students count only if their enrolment carries this contract type and the class has a
        ' discipline flagged for export. The contract type id is written into the SQL text, and
        ' the year is bound as a parameter.
        sqlQuery &= "WHERE (" & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & EscolasIN & ") AND (" & InovarDal.DALENSINOBASICO.Tables.Matricula & "." & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_TipoContratoME & " = " & IDTipoContratoME & ") AND (" & InovarDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI & " <> 0) "
        ' COUNT(DISTINCT) in the SELECT counts a student once per class, even though the join with
        ' export-flagged disciplines repeats enrolment rows.
        sqlQuery &= "GROUP BY " & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & ", " & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & ", " & InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " "
        Dim dsSQLQuery As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

        For Each rowTurma As DataRow In dsSQLQuery.Rows

            Dim EB_ouEFA As Boolean = False
            ' Basic and secondary entries always carry PorDefeito True. Only EB_ouEFA and TemCEF
            ' vary per class.
            Dim PorDefeito As Boolean = True
            Dim TemCEF As Boolean = False


            Dim IDTurma As Integer = rowTurma("PK_Turma")
            Dim CodigoTurmaMISI As String = ""

            ' A class present in ListaTurmasAgrupadasMISI takes its code from the grouped class id
            ' at index 0 of its list, so grouped classes share one code. Indexes 1 and 2 are read
            ' but do not affect the result.
            If ListaTurmasAgrupadasMISI.ContainsKey(IDTurma) Then
                Dim IDTurmaAgrupada As Integer = ListaTurmasAgrupadasMISI.Item(IDTurma).Item(0)
                Dim IDCurso As Integer = ListaTurmasAgrupadasMISI.Item(IDTurma).Item(1)
                Dim CodigoTurma As String = ListaTurmasAgrupadasMISI.Item(IDTurma).Item(2)

                CodigoTurmaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, IDTurmaAgrupada, False, False, False)

            Else
                CodigoTurmaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, IDTurma, False, False, False)
            End If

            Dim ValorCodMisi As Integer = 0
            ' Acts as an if/else. For classes that VerificaTurmaCEF accepts, the MISI value is the
            ' second element of the list returned by Da_Tipo_Curso_CEF.
            Select Case TurmaEB.VerificaTurmaCEF(IDTurma) = True
                Case True

                    Dim CursoTurma As List(Of Integer) = Da_Tipo_Curso_CEF(IDTurma)
                    ValorCodMisi = CursoTurma(1)

                    TemCEF = True

                Case Else

                    ' For other classes the value depends on FK_Ano. Years 1 to 4 share 900000,
                    ' and years 5 to 13 map in order from 911001 to 911009, so year 7 gives
                    ' 911003. Any other FK_Ano leaves the value at 0.
                    Select Case CInt(rowTurma("FK_Ano"))

                        Case 1, 2, 3, 4

                            ValorCodMisi = 900000

                        Case 5

                            ValorCodMisi = 911001

                        Case 6

                            ValorCodMisi = 911002

                        Case 7

                            ValorCodMisi = 911003

                        Case 8

                            ValorCodMisi = 911004

                        Case 9

                            ValorCodMisi = 911005

                        Case 10

                            ValorCodMisi = 911006

                        Case 11

                            ValorCodMisi = 911007

                        Case 12

                            ValorCodMisi = 911008

                        Case 13

                            ValorCodMisi = 911009

                        Case 14

                            ' Years 14 to 16 ask MISIService for the course type. "CH" and "T"
                            ' each get their own value per year. Any other type leaves 0, but
                            ' EB_ouEFA is still set.
                            CursoMISI = ServicoMISI.DaTipoDoCursoECodigoMisiPelaTurma(IDTurma)

                            Select Case CursoMISI.TipoCurso
                                Case "CH"
                                    ValorCodMisi = 941210

                                Case "T"
                                    ValorCodMisi = 941310

                            End Select

                            EB_ouEFA = True

                        Case 15

                            CursoMISI = ServicoMISI.DaTipoDoCursoECodigoMisiPelaTurma(IDTurma)

                            Select Case CursoMISI.TipoCurso
                                Case "CH"
                                    ValorCodMisi = 941211

                                Case "T"
                                    ValorCodMisi = 941311

                            End Select

                            EB_ouEFA = True

                        Case 16

                            CursoMISI = ServicoMISI.DaTipoDoCursoECodigoMisiPelaTurma(IDTurma)

                            Select Case CursoMISI.TipoCurso
                                Case "CH"
                                    ValorCodMisi = 941212

                                Case "T"
                                    ValorCodMisi = 941312

                            End Select

                            EB_ouEFA = True

                    End Select
            End Select

            Dim TotalAlunos As Integer = rowTurma("TotalAlunos")

            ' Mid keeps at most the first 32 characters of the built code. The last two
            ' constructor flags are False for this branch.
            ListaDados.Add(New TalroZo.DALDTOs.DTOTotalTurmasMISI(IDTurma, Mid(CodigoTurmaMISI, 1, 32), ValorCodMisi, TotalAlunos, PorDefeito, EB_ouEFA, TemCEF, False, False))
        Next

        If TemEFA Then

        End If

        ' The vocational query runs against the Profissional connection and is not limited to the
        ' agrupamento schools. Both contract type and year are bound as parameters.
        If TemProfissional Then
            'Verifica Profissional
            sqlQuery = "SELECT COUNT(DISTINCT M_Matricula.FK_Aluno) AS TotalAlunos, M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.Designacao, C_Curso.Cod_ME "
            sqlQuery &= "FROM C_Curso INNER JOIN "
            sqlQuery &= "C_MatrizCurricular ON C_Curso.PK_Curso = C_MatrizCurricular.FK_Curso INNER JOIN "
            sqlQuery &= "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
            sqlQuery &= "M_Matricula INNER JOIN "
            sqlQuery &= "M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN "
            sqlQuery &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
            sqlQuery &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            ' This nested join closes with the trailing ON on the next line. That ON links
            ' C_DistribuicaoCurricular to the whole enrolment-to-class chain, which ties each
            ' class to its course's Cod_ME.
            sqlQuery &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma ON "
            sqlQuery &= "C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            sqlQuery &= "WHERE (M_Matricula.FK_ContratoME = @IDTipoContratoME) AND (M_Turma.AnoLectivo = @AnoLectivo) "
            sqlQuery &= "GROUP BY M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.Designacao, C_Curso.Cod_ME"

            dsSQLQuery = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, sqlQuery, SQL.Parameter(Of Integer)("IDTipoContratoME", IDTipoContratoME), SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

            For Each rowTurmasProfic As DataRow In dsSQLQuery.Rows

                Dim IDTurma As Integer = 0
                Dim CodigoTurmaMISI As String = ""
                Dim NomeTurma As String = ""
                Dim AnoTurma As Integer = 0
                Dim CodigoME As Integer = 0

                Dim NumAlunos As Integer = 0

                ' Each null column falls back to 0 or an empty string, so a row with a null
                ' PK_Turma is still added with class id 0.
                If rowTurmasProfic("TotalAlunos") IsNot DBNull.Value Then
                    NumAlunos = rowTurmasProfic("TotalAlunos")
                End If

                If rowTurmasProfic("PK_Turma") IsNot DBNull.Value Then
                    IDTurma = rowTurmasProfic("PK_Turma")
                End If

                If rowTurmasProfic("FK_Ano") IsNot DBNull.Value Then
                    AnoTurma = rowTurmasProfic("FK_Ano")
                End If

                If rowTurmasProfic("Designacao") IsNot DBNull.Value Then
                    NomeTurma = rowTurmasProfic("Designacao")
                End If

                If rowTurmasProfic("Cod_ME") IsNot DBNull.Value Then
                    CodigoME = rowTurmasProfic("Cod_ME")
                End If

                ' Passes True as the third argument, unlike the basic branch, so vocational codes
                ' are built with that option.
                CodigoTurmaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, IDTurma, True, False, False)
                ' Vocational entries use the course's Cod_ME as the MISI value. They carry
                ' PorDefeito False and only the last flag set, which tells them apart from the
                ' basic entries.
                ListaDados.Add(New TalroZo.DALDTOs.DTOTotalTurmasMISI(IDTurma, Mid(CodigoTurmaMISI, 1, 32), CodigoME, NumAlunos, False, False, False, False, True))

            Next
        End If

        Return ListaDados
    End Function

    ''' <summary>
    ''' Routes the check to the validator for the given program type. Basico and Secundario share
    ''' VerificaTurmasAlunos. Any type without its own case returns an empty string instead of
    ''' failing.
    ''' </summary>
    Public Function VerificaTurmasDoProfessorParaExpMISI(ByVal idProfessor As Integer, ByVal anoLectivo As Integer, ByVal aplicacao As TalroZo.DALDTOs.TipoProgramaValidacaoMISI) As String
        Dim res As String

        Select Case aplicacao
            Case TalroZo.DALDTOs.TipoProgramaValidacaoMISI.Basico, TalroZo.DALDTOs.TipoProgramaValidacaoMISI.Secundario
                res = VerificaTurmasAlunos(idProfessor, anoLectivo)
            Case TalroZo.DALDTOs.TipoProgramaValidacaoMISI.Profissional
                res = VerificaTurmasProfissional(idProfessor, anoLectivo)
            Case TalroZo.DALDTOs.TipoProgramaValidacaoMISI.EFA
                res = VerificaTurmasEFA(idProfessor, anoLectivo)
            Case TalroZo.DALDTOs.TipoProgramaValidacaoMISI.Recorrente
                res = VerificaTurmasRecorrente(idProfessor, anoLectivo)
            Case Else
                res = ""
        End Select

        Return res
    End Function


End Class

End Namespace
