' Reads, records and compares database schema versions for each school, kept as rows of D_Versao
' and D_VersaoWeb keyed by FK_Escola. Versions are stored as dotted text and compared as integers
' after removing the dots, in SQL with REPLACE/CAST and in VB with Replace/CInt. Other methods add
' a Versao column to D_LicencaWeb when it is absent, and create missing indexes with IF NOT EXISTS
' guarded statements whose exceptions are swallowed. Errors go both to the shared
' ListaErrosActualizacaoWeb list and to the Windows Application event log.
Imports SubSonic
Imports BriteRix.SubSonicOtimizado
Imports BriteRix.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Ext
Imports System.Web.Configuration
Imports System.Data.SqlClient


Namespace DAL
  Partial Public Class ActualizacaoService

    ' The errors of one web update (EscreveLogErro adds, FazActualizacoesWeb returns them).
    Private Shared ListaErrosActualizacaoWeb As New List(Of String)


#Region "Área Pública"

#Region "Funções Comuns aos Dois Programas"

    ''' <summary>
    ''' Matches the version text exactly, with no dot removal, so "2009.01.4" and "200901.4" count
    ''' as different versions here. Any matching row for the school gives True.
    ''' </summary>
    Private Function CheckVersaoBDJaExiste(ByVal IDEscola As Integer, ByVal Versao As String) As Boolean
      Dim SQL As String = ""
      Dim ds As New DataSet

      SQL = "SELECT PK_VersaoWeb "
      SQL &= "FROM D_VersaoWeb "
      SQL &= "WHERE (FK_Escola = " & IDEscola & ") AND (Versao = @Versao) " & _
             "GROUP BY PK_VersaoWeb"

      Dim qh As New QueryCommand(SQL, "SubSonicProvider")
      qh.AddParameter("@Versao", Versao, DbType.String)
      ds = DataService.GetDataSet(qh)

      Return ds.Tables(0).Rows.Count <> 0
    End Function

    Public Function DaVersaoBaseDados(ByVal IDEscola As Integer) As Integer

      Dim SQL As String = ""
      Dim ds As New DataSet

      ' The aggregate always returns one row, and the CASE turns "no versions" into 0. The maximum
      ' is taken over integers, e.g. "2008.2.5" becomes 200825.
      SQL = "SELECT CASE WHEN (MAX(Versao) IS NULL) " & _
            "THEN 0 " & _
            "ELSE MAX(CAST(REPLACE(Versao, '.', '') AS INT)) END AS Versao "
      SQL &= "FROM D_Versao "
      SQL &= "WHERE (FK_Escola = " & IDEscola & ") "

      Dim qh As New QueryCommand(SQL, "SubSonicProvider")
      ds = DataService.GetDataSet(qh)

      ' Only a fallback, since the aggregate query above always yields one row.
      If ds.Tables(0).Rows.Count = 0 Then
        Return 0
      End If
      Return ds.Tables(0).Rows(0).Item(0)

    End Function

    ''' <summary>
    ''' Same as DaVersaoBaseDados but over D_VersaoWeb, e.g. "2009.01.4" gives 2009014, and 0 when
    ''' the school has no web versions.
    ''' </summary>
    Public Function DaVersaoBaseDadosWeb(ByVal IDEscola As Integer) As Integer
      Dim SQL As String = ""
      Dim ds As New DataSet

      SQL = "SELECT CASE WHEN (MAX(Versao) IS NULL) " & _
            "THEN 0 " & _
            "ELSE MAX(CAST(REPLACE(Versao, '.', '') AS INT)) END AS Versao "
      SQL &= "FROM D_VersaoWeb "
      SQL &= "WHERE (FK_Escola = " & IDEscola & ") "

      Dim qh As New QueryCommand(SQL, "SubSonicProvider")
      ds = DataService.GetDataSet(qh)

      If ds.Tables(0).Rows.Count = 0 Then
        Return 0
      End If

      Return ds.Tables(0).Rows(0).Item(0)

    End Function

    Public Function DaVersaoBaseDadosWebTexto(ByVal IDEscola As Integer) As String
      Dim SQL As String = ""
      Dim ds As New DataSet

      ' MAX here compares the text itself, not the dot-stripped integer, so "2009.9" ranks above
      ' "2009.10". It may therefore return a different row from the one DaVersaoBaseDadosWeb ranks
      ' highest. It returns an empty string when there are no rows.
      SQL = "SELECT CASE WHEN (MAX(Versao) IS NULL) " & _
            "THEN '' " & _
            "ELSE MAX(Versao) END AS Versao "
      SQL &= "FROM D_VersaoWeb "
      SQL &= "WHERE (FK_Escola = " & IDEscola & ") "

      Dim qh As New QueryCommand(SQL, "SubSonicProvider")
      ds = DataService.GetDataSet(qh)

      If ds.Tables(0).Rows.Count = 0 Then
        Return ""
      End If

      Return ds.Tables(0).Rows(0).Item(0)

    End Function

    ''' <summary>
    ''' Versao must already be in dot-stripped integer form, e.g. 200825, because each stored value
    ''' is REPLACEd and CAST before it is compared with it.
    ''' </summary>
    Public Function VerificaVersaoNetJaExiste(ByVal Versao As Integer, ByVal IDEscola As Integer) As Boolean
      Dim SQL As String = ""
      Dim ds As DataSet
      Dim Ok As Boolean = False

      SQL = "SELECT Versao " & _
            "FROM D_Versao " & _
            "WHERE (CAST(REPLACE(Versao, '.', '') AS INT) = " & Versao & ") " & _
            "AND (FK_Escola = " & IDEscola & ") " & _
            "GROUP BY Versao"
      Dim qh As New QueryCommand(SQL, "SubSonicProvider")
      ds = DataService.GetDataSet(qh)
      If ds Is Nothing Then
        Ok = False
      Else
        If ds.Tables(0).Rows.Count() = 0 Then
          Ok = False
        Else
          Ok = True
        End If
      End If

      Return Ok
    End Function

    ''' <summary>
    ''' Rows come ordered by the VersaoX column, which is the text version. Each row's CreatedON is
    ''' parsed by UtilService.CDateMinha, and its Date part is stored in a String, so it becomes
    ''' date text in the current culture.
    ''' </summary>
    Public Function DaListaVersoes(ByVal IDEscola As Integer) As List(Of DTOActualizacoes)
      Dim Data As DataSet
      Dim Lista As New List(Of DTOActualizacoes)
      Dim qh = DB.Select.From(Versao.Schema).Where(Versao.Columns.Fk_Escola).IsEqualTo(IDEscola)
      Dim DataVersao As String

      Dim rowVersao As DataRow
      Data = qh.OrderAsc(Versao.Columns.VersaoX).ExecuteDataSet
      For Each rowVersao In Data.Tables(0).Rows
        Dim VersaoInt = CInt(Replace(CStr(rowVersao("Versao")), ".", ""))
        DataVersao = UtilService.CDateMinha(CStr(rowVersao("CreatedON"))).Date

        ' Exclusive threshold: "2008.2.5" (200825) is left out and "2008.2.6" (200826) is listed.
        If VersaoInt > 200825 Then
          Lista.Add(New DTOActualizacoes(rowVersao("PK_Versao"), rowVersao("Versao"), VersaoInt, DataVersao))
        End If
      Next

      Return Lista

    End Function
    ''' <summary>
    ''' Web counterpart of DaListaVersoes, reading PK_VersaoWeb from D_VersaoWeb.
    ''' </summary>
    Public Function DaListaVersoesWeb(ByVal IDEscola As Integer) As List(Of DTOActualizacoes)
      Dim Data As DataSet
      Dim Lista As New List(Of DTOActualizacoes)
      Dim qh = DB.Select.From(VersaoWeb.Schema).Where(VersaoWeb.Columns.Fk_Escola).IsEqualTo(IDEscola)
      Dim Versao As String
      Dim rowVersao As DataRow
      Data = qh.OrderAsc(VersaoWeb.Columns.Versao).ExecuteDataSet
      For Each rowVersao In Data.Tables(0).Rows
        Dim VersaoInt = CInt(Replace(CStr(rowVersao("Versao")), ".", ""))
        ' Versao here is the local String declared above, and it holds the creation date text, not
        ' the version.
        Versao = UtilService.CDateMinha(CStr(rowVersao("CreatedON"))).Date
        ' Inclusive threshold: "2009.01.4" (2009014) is listed.
        If VersaoInt >= 2009014 Then
          Lista.Add(New DTOActualizacoes(rowVersao("PK_VersaoWeb"), rowVersao("Versao"), VersaoInt, Versao))
        End If

      Next

      Return Lista

    End Function


    ''' <summary>
    ''' Acts only when D_LicencaWeb lacks a Versao column. It then adds the column as nullable
    ''' VARCHAR(50) and writes the given number as text into every existing row. If the column
    ''' already exists, nothing changes and the argument is ignored.
    ''' </summary>
    Public Sub VerificaExisteCampoVersaoTabelaLicencWeb(ByVal Versao As Integer)

      Dim NomeProvider As String = "SubSonicProvider"

      If Actualizacoes_Funcoes.VerificaExisteCampoTabela("D_LicencaWeb", "Versao", NomeProvider) = False Then
        Dim SQL As String = "ALTER TABLE D_LicencaWeb ADD " & _
                            "Versao VARCHAR(50) NULL "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

        ' Runs as a separate statement after the ALTER because it names the column the ALTER
        ' creates.
        SQL = "UPDATE D_LicencaWeb SET Versao = '" & Versao & "' "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      End If

    End Sub

    ''' <summary>
    ''' Uses a fresh ActualizacaoService instance rather than Me. With a database at 200825 and a
    ''' program at 200826 it returns True. When the two are equal or the database is ahead, it
    ''' returns False.
    ''' </summary>
    Public Function PrecisaActualizar(ByVal VersaoPrograma As Integer, ByVal IDEscola As Integer) As Boolean
      Dim objService As New ActualizacaoService
      Dim VersaoBD As Integer

      VersaoBD = objService.DaVersaoBaseDados(IDEscola)

      If VersaoBD < VersaoPrograma Then
        Return True
      Else
        Return False
      End If

    End Function

    ''' <summary>
    ''' The sysindexes check makes reruns no-ops, but it matches on index name only, whatever table
    ''' holds the index. All the CriaIndexTabela methods follow this same pattern.
    ''' </summary>
    Private Sub CriaIndexTabela_TempoTipoFalta(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Indx_MTempoTipoFalta_FKTipoFalta') "
        SQL &= "CREATE INDEX Indx_MTempoTipoFalta_FKTipoFalta "
        SQL &= "ON M_TempoTipoFalta (Fk_TipoFalta)"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        ' The exception is discarded, so a failed creation leaves the index missing and the caller
        ' is not told.
        Dim t As String = ""
      End Try

    End Sub

    ''' <summary>
    ''' The INCLUDE list lets lookups by FK_LinhaMatricula that read these columns be answered from
    ''' the index alone.
    ''' </summary>
    Private Sub CriaIndexTabela_LinhaMatriculaModulo(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Indx_MLinhaMatriculaModulo_FKLinhaMatricula') "
        SQL &= "CREATE INDEX Indx_MLinhaMatriculaModulo_FKLinhaMatricula "
        SQL &= "ON M_LinhaMatriculaModulo (FK_LinhaMatricula) "
        SQL &= "INCLUDE ([PK_LinhaMatriculaModulo],[FK_DistribuicaoModulo],[Nota],[DataNota],[ProvaRecuperacao],[NotaPorEquivalencia]) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub

    ''' <summary>
    ''' Keys on FK_DistribuicaoModulo and covers the link back to FK_LinhaMatricula.
    ''' </summary>
    Private Sub CriaIndexTabela_LinhaMatriculaModulo_Distribuicao(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Indx_MLinhaMatriculaModulo_FK_DistribuicaoModulo') "
        SQL &= "CREATE NONCLUSTERED INDEX Indx_MLinhaMatriculaModulo_FK_DistribuicaoModulo "
        SQL &= "ON [dbo].[M_LinhaMatriculaModulo] ([FK_DistribuicaoModulo]) "
        SQL &= "INCLUDE ([PK_LinhaMatriculaModulo],[FK_LinhaMatricula]) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub

    ''' <summary>
    ''' The key column is DataFalta alone, and the index carries the row and matricula keys as
    ''' included columns.
    ''' </summary>
    Private Sub CriaIndexTabela_LinhaMatriculaFalta(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Indx_MLinhaMatricula_FKTFalta') "
        SQL &= "CREATE NONCLUSTERED INDEX [Indx_MLinhaMatricula_FKTFalta] "
        SQL &= "ON [dbo].[M_LinhaMatriculaFalta] ([DataFalta]) "
        SQL &= "INCLUDE ([PK_LinhaMatriculaFalta],[FK_LinhaMatricula])"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub


    ''' <summary>
    ''' A composite key on FK_LinhaMatriculaFalta then Fk_TipoFalta. Its name differs from
    ''' Indx_MTempoTipoFalta_FKTipoFalta, so both indexes can exist together.
    ''' </summary>
    Private Sub CriaIndexTabela_MTempoTipoFalta2(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Indx_MTempoTipoFalta2') "
        SQL &= "CREATE NONCLUSTERED INDEX [Indx_MTempoTipoFalta2] "
        SQL &= "ON [dbo].[M_TempoTipoFalta] ([FK_LinhaMatriculaFalta],[Fk_TipoFalta])"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub

    ''' <summary>
    ''' Keys on FK_LinhaMatricula then DataFalta, which suits filtering one enrolment line by date.
    ''' </summary>
    Private Sub CriaIndexTabela_LinhaMatriculaFaltaData(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Index_LinhaMatriculaDataFalta') "
        SQL &= "CREATE NONCLUSTERED INDEX [Index_LinhaMatriculaDataFalta] "
        SQL &= "ON [dbo].[M_LinhaMatriculaFalta] ([FK_LinhaMatricula],[DataFalta]) "
        SQL &= "INCLUDE ([PK_LinhaMatriculaFalta])"

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub

    Private Sub CriaIndexTabela_LinhaMatriculaOfertaTurno(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Index_LinhaMatriculaOfertaTurno') "
        SQL &= "CREATE NONCLUSTERED INDEX [Index_LinhaMatriculaOfertaTurno] "
        SQL &= "ON [dbo].[M_LinhaMatricula] ([FK_OfertaTurno]) "
        SQL &= "INCLUDE ([FK_Matricula]) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub



    Private Sub CriaIndexTabela_OfertaCurricularTurma(ByVal NomeProvider As String)
      Dim SQL As String = ""

      Try
        SQL = "IF NOT EXISTS (SELECT name FROM sysindexes "
        SQL &= "WHERE name = 'Index_OfertaCurricularTurma') "
        SQL &= "CREATE NONCLUSTERED INDEX [Index_OfertaCurricularTurma] "
        ' The missing space before INCLUDE still parses, because the closing parenthesis separates
        ' the tokens.
        SQL &= "ON [dbo].[M_OfertaCurricular] ([FK_Turma])"
        SQL &= "INCLUDE ([PK_OfertaCurricular]) "

        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

      Catch ex As Exception
        Dim t As String = ""
      End Try

    End Sub

    ''' <summary>
    ''' Makes no duplicate check; CheckVersaoBDJaExiste answers that question for the same table and
    ''' columns.
    ''' </summary>
    Public Sub GravaVersaoWeb(ByVal IDEscola As Integer, ByVal Versao As String)
      Dim VersaoX As New VersaoWeb(0)
      VersaoX.Fk_Escola = IDEscola
      VersaoX.Versao = Versao

      VersaoX.Save()
    End Sub

    Public Shared Sub EscreveLogErro(ByVal Tipo As String, ByVal Erro As String)
      Dim ErroEscrita As String = ""
      Dim MensagemErroCompleta As String = ""

      ' Two formats are built. The event log gets a single line with " // " separators, while the
      ' list gets " » " and a blank line between the type and the error. CStr(DateTime.Now) uses
      ' the current culture.
      ErroEscrita = CStr(DateTime.Now) & " // " & Tipo & " // " & Erro
      MensagemErroCompleta = CStr(DateTime.Now) & " » " & Tipo & vbCrLf & vbCrLf & Erro

      ListaErrosActualizacaoWeb.Add(MensagemErroCompleta)

      ' The Boolean result is ignored, so a failed event log write does not stop the list entry
      ' from being kept.
      WriteToEventLog(Entry:=ErroEscrita, AppName:="EnsinoProfissional_Site")
    End Sub

    ''' <summary>
    ''' Creates the event source the first time it is used. Any exception, including one from
    ''' creating the source or writing the entry, makes it return False instead of propagating.
    ''' </summary>
    Private Shared Function WriteToEventLog(ByVal Entry As String, _
                 Optional ByVal AppName As String = "VB.NET Application", _
                 Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Error, _
                 Optional ByVal LogName As String = "Application") As Boolean
      Dim Log As New EventLog()

      Try
        If Not EventLog.SourceExists(AppName) Then
          EventLog.CreateEventSource(AppName, LogName)
        End If

        Log.Source = AppName

        ' writes the entry to the event log
        Log.WriteEntry(Entry, EventType)
        Return True
      Catch ex As Exception
        Return False
      Finally
        ' Runs on both paths, so the EventLog handle is released even when the write fails.
        Log.Dispose()
      End Try
    End Function

#End Region

#End Region

  End Class
End Namespace
