' Builds and reads L_FiltrosRegular, a flat student filter table in the GLOBAL_ database, by
' running embedded SQL scripts on the SIGE database and inserting the results one school year at a
' time. The table is created with SELECT INTO from the student script, then filled with student,
' professional and EFA rows; a last insert adds student rows whose process number is still absent.
' The two public Update overloads either delete and reload chosen years or drop and rebuild
' everything, and both log TASK_ID so GetLastSyncDate can report the last run. The file also holds
' create, read and soft-delete operations for filter types and their values, and DBSiso lazily
' opens one shared SisoDb database handle on the GLOBAL_ connection.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports InovarDal
Imports System.ComponentModel
Imports TalroZo.EnsinoBasico

Namespace GLOBAL_.Filtros
Public Class FiltrosService

    ''' <summary>
    ''' TableExists and the inserts use this constant, but several queries in this class repeat the
    ''' same literal, so a rename has to change both.
    ''' </summary>
    Private Const TABLE_NAME As String = "L_FiltrosRegular"
    Private Const TIME_OUT = 100000
    ''' <summary>
    ''' Key for log entries: each public Update writes it, and GetLastSyncDate reads back its last
    ''' run.
    ''' </summary>
    Private Const TASK_ID = "0594A309-24AA-4DED-B37B-475F803D562E"
    ''' <summary>
    ''' EFA rows are loaded under this single list entry with no year filter, and GetData matches
    ''' the rows whose [Ano Letivo] holds this value by class dates instead of by year.
    ''' </summary>
    Private Const ANOLETIVO_EFA = 1111
    ''' <summary>
    ''' Each Description holds the embedded resource name that GetText loads.
    ''' </summary>
    Private Enum EmbeddedFiles As Integer
        <Description("IdentMatriculaTurmaRegular.sql")> Alunos
        <Description("IdentMatriculaTurmaProfissional.sql")> Profissional
        <Description("IdentMatriculaTurmaEFA.sql")> EFA
    End Enum


    ''' <summary>
    ''' With no years, or an empty list, every row is returned. With {2023}, the EFA branch gives
    ''' "where [Ano Letivo] in (2023) or ([Ano Letivo] = 1111 and
    ''' ((...'20230901'...'20240831'...)))".
    ''' </summary>
    Public Function GetData(Optional schoolYears As IEnumerable(Of Integer) = Nothing) As DataTable
        If (Not TableExists()) Then
            ' A missing table triggers a full rebuild, logged with "getdata()" in place of a user
            ' name.
            Update("getdata()", "")
        End If

        Dim query = "select * from L_FiltrosRegular"

        Try
            If schoolYears IsNot Nothing AndAlso schoolYears.Count > 0 Then
                query += " where [Ano Letivo] in (" & String.Join(", ", schoolYears) & ")"

                If SubSistema.TemEfa Then
                    ' The three clauses match EFA classes that start inside the window, end inside
                    ' it, or span all of it.
                    Dim daysPeriodCondition = "(([Início turma EFA] BETWEEN {0} AND {1}) OR ([Fim turma EFA] BETWEEN {0} AND {1}) OR ([Início turma EFA] < {0} AND [Fim turma EFA] > {1}))"
                    Dim dateCondList As New List(Of String)

                    For Each schoolYear In schoolYears
                        ' Years up to 1900 give no date window.
                        If schoolYear <= 1900 Then Continue For
                        ' A school year runs from 1 September of the year to 31 August of the
                        ' next, written as yyyyMMdd literals.
                        Dim firstDateCondition = "'{0}0901'".FormatWith(schoolYear)
                        Dim lastDateCondition = "'{0}0831'".FormatWith(schoolYear + 1)
                        Dim dateCondition = String.Format(daysPeriodCondition, firstDateCondition, lastDateCondition)
                        dateCondList.Add(dateCondition)
                    Next

                    ' Each condition is wrapped in parentheses, so joining them with "OR" and no
                    ' spaces still parses.
                    Dim anoCond = String.Join("OR", dateCondList)
                    query += " or ([Ano Letivo] = " & ANOLETIVO_EFA & " and ({0}))".FormatWith(anoCond)
                End If

            End If

            Return SQL.Q(BdItem.GLOBAL_, query, SQL.EmptyParam)
        Catch ex As Exception
            ' After any query failure the table is fully rebuilt, and the query is run once more
            ' after the Try; a second failure reaches the caller.
            Update("getdata()", "")
        End Try
        Return SQL.Q(BdItem.GLOBAL_, query, SQL.EmptyParam)
    End Function

    ''' <summary>
    ''' Partial refresh: the listed years are deleted and reloaded, and the other years stay as they
    ''' are.
    ''' </summary>
    Public Sub Update(user As String, ip As String, anos As List(Of Integer))
        If (TableExists()) Then
            Dim removeDates As New List(Of Integer)
            removeDates.AddRange(anos)
            ' EFA rows are always removed, because Update(anos) inserts all of them again whatever
            ' years are passed.
            removeDates.Add(ANOLETIVO_EFA)
            SQL.X(BdItem.GLOBAL_, "delete from L_FiltrosRegular where [Ano Letivo] in (" & String.Join(", ", removeDates) & ")", SQL.EmptyParam)
        End If

        Update(anos)
        Dim l As New LogService(user, ip)
        l.SetLog(TASK_ID)
    End Sub

    ''' <summary>
    ''' Full rebuild: the table is dropped between PrepareUpdates and CloseUpdates, then every year
    ''' is loaded again.
    ''' </summary>
    Public Sub Update(user As String, ip As String)
        If (TableExists()) Then
            Dim updater As New BDsUpdater(1, New BdItem() {BdItem.GLOBAL_})
            updater.PrepareUpdates(BdItem.GLOBAL_)

            SQL.X(BdItem.GLOBAL_, "drop table L_FiltrosRegular", SQL.EmptyParam)

            updater.CloseUpdates(BdItem.GLOBAL_)
        End If

        Update()
        Dim l As New LogService(user, ip)
        l.SetLog(TASK_ID)
    End Sub

    Public Function GetLastSyncDate() As DateTime
        Dim l As New LogService("", "")
        Return l.TaskLastRunned(TASK_ID)
    End Function

    ''' <summary>
    ''' Looks the name up in INFORMATION_SCHEMA.tables on the GLOBAL_ connection.
    ''' </summary>
    Private Function TableExists() As Boolean
        Using dt = SQL.Q(BdItem.GLOBAL_,
                         "select table_name from INFORMATION_SCHEMA.tables where table_name = @TABLE_NAME",
                         SQL.Parameter("TABLE_NAME", TABLE_NAME))
            Return (dt.Rows.Count > 0)
        End Using
    End Function

    Private Sub Update(anos As List(Of Integer))
        Try
            Dim u As New TalroZo.API.SIGEWeb.Client.Utilizadores()
            u.TryGetAndUpdateIDSiga()
        Catch ex As Exception
            ' EXCEÇÃO OCORRE NOS AMBIENTES SEM SIGEWEB A CORRER COM A VERSÃO MAIS RECENTE DO I9
        End Try

        Dim q = GetQueryAlunos()

        If (Not TableExists()) Then
            ' SELECT INTO creates the table with the student script's columns. The fixed
            ' pk_identaluno filter only gives it that layout, so later inserts find the columns
            ' they need.
            RunInsertIntoQuery(q & Environment.NewLine & " Where pk_identaluno=-99999999 ")
        End If

        RunInsertsPorAnoLectivo(q, anos)

        If (SubSistema.TemProfissional) Then
            Dim qProf = GetQueryProfissional()
            RunInsertsPorAnoLectivo(qProf, anos)
        End If

        If SubSistema.TemEfa() Then
            Dim qEfa = GetQueryEFA()
            RunInsertsPorAnoLectivo(qEfa, {ANOLETIVO_EFA}.ToList(), True)
        End If

        ' Runs after the per-year inserts and adds student rows whose NumeroProcesso is not yet in
        ' the Processo column, only for the refreshed years. It runs on SIGE and writes into
        ' GLOBAL_ by its qualified database name.
        Dim query = String.Format(
            "INSERT INTO {1}.dbo.{2} {0}" &
            " Where NumeroProcesso not in (Select distinct Processo from {1}.dbo.{2})" &
            " AND T.AnoLectivo IN (" & String.Join(", ", anos) & ")", q, SQL.GetBdName(BdItem.GLOBAL_), TABLE_NAME)
        SQL.X(BdItem.SIGE, query, TIME_OUT, {SQL.EmptyParam})

    End Sub

    Private Sub Update()
        Try
            Dim u As New TalroZo.API.SIGEWeb.Client.Utilizadores()
            u.TryGetAndUpdateIDSiga()
        Catch ex As Exception
            ' EXCEÇÃO OCORRE NOS AMBIENTES SEM SIGEWEB A CORRER COM A VERSÃO MAIS RECENTE DO I9
        End Try

        ' The student years come from AnoLectivoService, while professional years come from their
        ' own service below.
        Dim anos As List(Of Integer) = (New AnoLectivoService()).DaListaAnosLectivosInteiro(1)

        Dim q = GetQueryAlunos()

        ' No existence check is needed here: both callers reach this point only after dropping the
        ' table or finding it missing.
        RunInsertIntoQuery(q & Environment.NewLine & " Where pk_identaluno=-99999999 ")

        RunInsertsPorAnoLectivo(q, anos)

        If (SubSistema.TemProfissional) Then
            Dim qProf = GetQueryProfissional()
            Dim anosProf As List(Of Integer) = TalroZo.GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaListaAnosLectivosInteiro(1)
            RunInsertsPorAnoLectivo(qProf, anosProf)
        End If

        If SubSistema.TemEfa() Then
            Dim qEfa = GetQueryEFA()
            RunInsertsPorAnoLectivo(qEfa, {ANOLETIVO_EFA}.ToList(), True)
        End If

        Dim query = String.Format(
            "INSERT INTO {1}.dbo.{2} {0}" &
            " Where NumeroProcesso not in (Select distinct Processo from {1}.dbo.{2})", q, SQL.GetBdName(BdItem.GLOBAL_), TABLE_NAME)
        SQL.X(BdItem.SIGE, query, TIME_OUT, {SQL.EmptyParam})
    End Sub


    Private Sub RunInsertsPorAnoLectivo(query As String, anosLetivos As List(Of Integer), Optional ignorarAnoLetivo As Boolean = False)
        Dim queryWtAno = "INSERT INTO {1}.dbo.{2} " & Environment.NewLine & "{0}"
        If (Not ignorarAnoLetivo) Then
            queryWtAno &= " Where T.AnoLectivo = @pAno"
        End If

        Dim q = String.Format(queryWtAno, query, SQL.GetBdName(BdItem.GLOBAL_), TABLE_NAME)
        For Each anoLetivo In anosLetivos
            Dim pAno = New SqlClient.SqlParameter("@pAno", anoLetivo)

            Try

                SQL.X(BdItem.SIGE, q, TIME_OUT, {pAno})
            Catch ex As Exception When SQL.Q(BdItem.GLOBAL_, "select top 1 1 from L_FiltrosRegular", SQL.EmptyParam).Rows.Count = 0
                ' The table is rebuilt only while it holds no rows, so no year or subsystem loaded
                ' before is lost; any other failure reaches the caller.
                Dim updater As New BDsUpdater(1, New BdItem() {BdItem.GLOBAL_})
                updater.PrepareUpdates(BdItem.GLOBAL_)

                ' The table is recreated from this script's columns before the same year is
                ' retried once. A failure of the retry escapes the catch.
                SQL.X(BdItem.GLOBAL_, "drop table L_FiltrosRegular", SQL.EmptyParam)
                RunInsertIntoQuery(query & Environment.NewLine & " Where pk_identaluno=-99999999 ")
                SQL.X(BdItem.SIGE, q, TIME_OUT, {pAno})
                updater.CloseUpdates(BdItem.GLOBAL_)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Wraps the script as the derived table AllData, so SELECT INTO creates the target table in
    ''' GLOBAL_ while the statement runs on SIGE.
    ''' </summary>
    Private Sub RunInsertIntoQuery(query As String)
        Dim q = "Select * INTO {1}.dbo.{2} FROM ({0}) AS AllData"
        SQL.X(BdItem.SIGE, String.Format(q, query, SQL.GetBdName(BdItem.GLOBAL_), TABLE_NAME), TIME_OUT, {SQL.EmptyParam})
    End Sub

    Private Function GetQueryAlunos() As String
        ' The student script uses placeholder {0} for the SUB1 database name and {1} for the
        ' GLOBAL_ database name.
        Return GetText(EmbeddedFiles.Alunos).FormatWith(SQL.GetBdName(BdItem.SUB1), SQL.GetBdName(BdItem.GLOBAL_))
    End Function

    Private Function GetQueryProfissional() As String
        ' The professional script takes three database names: PROFISSIONAL, GLOBAL_ and SIGE as
        ' {0}, {1} and {2}.
        Return GetText(EmbeddedFiles.Profissional).FormatWith(
                    SQL.GetBdName(BdItem.PROFISSIONAL),
                    SQL.GetBdName(BdItem.GLOBAL_),
                    SQL.GetBdName(BdItem.SIGE))
    End Function

    Private Function GetQueryEFA() As String
        ' The EFA script reads from the SUB4 database and takes the GLOBAL_ name as {1}.
        Return GetText(EmbeddedFiles.EFA).FormatWith(SQL.GetBdName(BdItem.SUB4), SQL.GetBdName(BdItem.GLOBAL_))
    End Function

    Private Function GetText(file As EmbeddedFiles) As String
        Return EmbeddedResourceLoader.LoadEmbeddedText(file.GetDescription)
    End Function

#Region "GalmelioWebGlobal - Filtros"
#Region "DTOs"
    ''' <summary>
    ''' Key and description pair for one filter type, as filled by GetTiposFiltros.
    ''' </summary>
    Public Class DTOAlunosFiltros
        Public Property _PKFiltro() As Int32
        Public Property _Descricao() As String
        Public Sub New(PKFiltro As Int32, Descricao As String)
            Me._PKFiltro = PKFiltro
            Me._Descricao = Descricao
        End Sub
    End Class
    ''' <summary>
    ''' Each property mirrors one TipoFiltroValore column: ColunaVis, ColunaPos, ColunaCol,
    ''' ColunaVal, ColunaOp and ColunaOrd.
    ''' </summary>
    Public Class DTOAlunosFiltroValor
        Public Property _PKFiltroValor() As Int32
        Public Property _Vis() As Boolean
        Public Property _Pos() As Int32
        Public Property _Col() As String
        Public Property _Val() As String
        Public Property _Op() As Int32
        Public Property _Ord() As Int32
        Public Sub New(PKFiltroValor As Int32, Vis As Boolean, Pos As Int32, Col As String, Val As String, Op As Int32, Ord As Int32)
            Me._PKFiltroValor = PKFiltroValor
            Me._Vis = Vis
            Me._Pos = Pos
            Me._Col = Col
            Me._Val = Val
            Me._Op = Op
            Me._Ord = Ord
        End Sub
    End Class
#End Region
#Region "GET"
    ''' <summary>
    ''' Lists filter types that are not soft-deleted, ordered by description. Null columns become 0
    ''' or "" through Item.Try.
    ''' </summary>
    Public Function GetTiposFiltros() As List(Of DTOAlunosFiltros)
        Dim tempList As New List(Of DTOAlunosFiltros)
        Dim strSQL As String = "SELECT " & DALIDENT.TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & ", " & DALIDENT.TipoFiltro.DescricaoColumn.QualifiedName & " "
        strSQL &= "FROM " & DALIDENT.Tables.TipoFiltro & " "
        strSQL &= "WHERE (" & DALIDENT.TipoFiltro.DeletedOnColumn.QualifiedName & " IS NULL) "
        strSQL &= "ORDER BY " & DALIDENT.TipoFiltro.DescricaoColumn.QualifiedName
        Dim tempDT As DataTable = SQL.Q(BdItem.GLOBAL_, strSQL, SQL.EmptyParam)
        For Each Item As DataRow In tempDT.Rows
            tempList.Add(New DTOAlunosFiltros(Item.Try("PK_TipoFiltro", 0), Item.Try("Descricao", "")))
        Next
        Return tempList
    End Function
    ''' <summary>
    ''' Looks for another live filter type with the same description, excluding PKFiltro itself so
    ''' an item keeps its own name. The result is (True, key of the first match) or (False, 0).
    ''' </summary>
    Public Function checkJaExisteDescricaoFiltro(PKFiltro As Int32, Descricao As String) As Tuple(Of Boolean, Int32)
        Dim strSQL As String = "SELECT " & DALIDENT.TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & " "
        strSQL &= "FROM " & DALIDENT.Tables.TipoFiltro & " "
        strSQL &= "WHERE (" & DALIDENT.TipoFiltro.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & DALIDENT.TipoFiltro.DescricaoColumn.QualifiedName & " = @p1) AND (" & DALIDENT.TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & " <> @p2) "
        Dim tempDT As DataTable = SQL.Q(BdItem.GLOBAL_, strSQL, SQL.Parameter("p1", Descricao), SQL.Parameter("p2", PKFiltro))
        If tempDT.Rows.Count = 0 Then
            Return Tuple.Create(Of Boolean, Int32)(False, 0)
        Else
            Return Tuple.Create(Of Boolean, Int32)(True, tempDT.Rows(0).Try("Pk_TipoFiltro", 0))
        End If
    End Function
    Public Function SaveTipoFiltros(PKTipoFiltro As Int32, Descricao As String, UtilizadorLOG As String) As Integer
        Dim l As New DALIDENT.TipoFiltro(PKTipoFiltro)
        l.Descricao = Descricao
        l.Save(UtilizadorLOG)
        Return l.Pk_TipoFiltro
    End Function
    ''' <summary>
    ''' Soft delete: an unknown key, seen through IsNew, is ignored. Otherwise DeletedOn and
    ''' DeletedBy are stamped, so the type drops out of the queries above. Its value rows are left
    ''' unchanged.
    ''' </summary>
    Public Sub DeleteTipoFiltro(PKTipoFiltro As Int32, UtilizadorLOG As String)
        Dim l As New DALIDENT.TipoFiltro(PKTipoFiltro)
        If l.IsNew Then Exit Sub
        l.DeletedOn = Date.Now
        l.DeletedBy = UtilizadorLOG
        l.Save(UtilizadorLOG)
    End Sub
    ''' <summary>
    ''' Returns the live values of one filter type, in no set order. Missing columns fall back to
    ''' False, 0 or "".
    ''' </summary>
    Public Function GetTipoFiltroValores(FKTipoFiltro As Int32) As List(Of DTOAlunosFiltroValor)
        Dim tempList As New List(Of DTOAlunosFiltroValor)
        Dim strSQL As String = "SELECT * FROM " & DALIDENT.Tables.TipoFiltroValore & " "
        strSQL &= "WHERE (" & DALIDENT.TipoFiltroValore.Fk_TipoFiltroColumn.QualifiedName & " = @p1) AND (" & DALIDENT.TipoFiltroValore.DeletedOnColumn.QualifiedName & " IS NULL) "
        Dim tempDT As DataTable = SQL.Q(BdItem.GLOBAL_, strSQL, SQL.Parameter("p1", FKTipoFiltro))
        For Each Item As DataRow In tempDT.Rows
            tempList.Add(New DTOAlunosFiltroValor(Item.Try(DALIDENT.TipoFiltroValore.Columns.Pk_TipoFiltroValores, 0), Item.Try("ColunaVis", False), Item.Try("ColunaPos", 0), Item.Try("ColunaCol", ""), Item.Try("ColunaVal", ""), Item.Try("ColunaOp", 0), Item.Try("ColunaOrd", 0)))
        Next
        Return tempList
    End Function
    ''' <summary>
    ''' Each item is saved under FKTipoFiltro, even if it belonged to another type. Values left out
    ''' of the list are neither deleted nor changed.
    ''' </summary>
    Public Sub SaveTipoFiltroValores(FKTipoFiltro As Int32, Ldto As List(Of DTOAlunosFiltroValor), UtilizadorLOG As String)
        For Each item In Ldto
            Dim l As New DALIDENT.TipoFiltroValore(item._PKFiltroValor)
            l.Fk_TipoFiltro = FKTipoFiltro
            l.ColunaVis = item._Vis
            l.ColunaPos = item._Pos
            l.ColunaCol = item._Col
            l.ColunaVal = item._Val
            l.ColunaOp = item._Op
            l.ColunaOrd = item._Ord
            l.Save(UtilizadorLOG)
        Next
    End Sub
#End Region
#End Region

End Class

End Namespace

Namespace GLOBAL_

    ''' <summary>
    ''' Static-only holder of one SisoDb database handle on the GLOBAL_ connection. The private
    ''' constructor blocks instances.
    ''' </summary>
    Friend NotInheritable Class DBSiso

        Private Sub New()
        End Sub
        Private Shared Created As Boolean
        Private Shared InitLock As New Object
        Private Shared Connection As SisoDb.ISisoDatabase

        Friend Shared Function GetSession() As SisoDb.ISession
            Init()
            Return Connection.BeginSession()
        End Function

        Friend Shared Function GetConnection() As SisoDb.ISisoDatabase
            Init()
            Return Connection
        End Function

        Friend Shared Sub ResetData()
            Init()
            Connection.Maintenance.Reset()
        End Sub

        ''' <summary>
        ''' Created is checked again inside the lock, so two threads arriving together build the
        ''' connection only once. Created is set only after InitializeExisting has finished.
        ''' </summary>
        Private Shared Sub Init()

            If (Created) Then Exit Sub

            SyncLock InitLock
                If (Created) Then Exit Sub
                Dim connInfo As New SisoDb.Sql2005.Sql2005ConnectionInfo(SQL.GetConnectionString(BdItem.GLOBAL_))
                Connection = (New SisoDb.Sql2005.Sql2005DbFactory()).CreateDatabase(connInfo, Nothing)
                Connection.InitializeExisting()
                Created = True

            End SyncLock
        End Sub


    End Class

End Namespace
