Imports BriteRix.DALIDENT
Imports System.Web.Security
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace DAL
''' <summary>
''' Reads and writes user data split across two databases: the main database holds access records,
''' professors and user–professor links, and a separate users database, reached through a connection
''' string passed in, holds logins and display names. The listing methods resolve a display name in
''' a fixed priority order: the names table, then the linked professor, then the login or membership
''' user name. GravaRegistoEntradaUtilizador returns the key of the new access record, and
''' GravaRegistoSaidaUtilizador needs that key to stamp the exit time on the same row.
''' SetDocenteToLogin keeps at most one link row per professor or user by updating an existing link
''' before it inserts a new one.
''' </summary>
Public Class UtilizadoresService

  ''' <summary>
  ''' Lists the school's professors that are not deleted and not yet tied to any user. The NotIn
  ''' subquery excludes every professor that already appears in a link row, so these are the
  ''' candidates for a new user account.
  ''' </summary>
  Public Function DaListaProfessoresNovoUtilizador(ByVal IDEscola As Integer) As List(Of DALDTOs.DTOProfessores)
    Dim lista As New List(Of DALDTOs.DTOProfessores)
    Dim ds As New DataSet

    ds = DALIDENT.DB.Select(Professor.Columns.Nome, Professor.Columns.NomeReduzido, _
                   Professor.Columns.NumeroContribuinte, _
                   Professor.Columns.Email, Professor.Columns.Fk_Escola, _
                   Professor.Columns.Pk_Professor, Professor.Columns.Telefone, Professor.Columns.NumID) _
            .From(Professor.Schema) _
            .Where(Professor.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Professor.Columns.Apagado).IsEqualTo(False) _
            .And(Professor.Columns.Pk_Professor).NotIn(DALIDENT.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Professor) _
                                                         .From(LigacaoUtilizadorProfessor.Schema)) _
            .OrderAsc(Professor.Columns.Nome) _
            .ExecuteDataSet()
    ' Each row becomes a DTO in name order. The last three arguments are fixed as two empty
    ' strings and False, so those DTO fields never come from the database here.
    For Each dr As DataRow In ds.Tables(0).Rows
      lista.Add(New DALDTOs.DTOProfessores(dr(Professor.Columns.Nome), dr(Professor.Columns.NomeReduzido), _
                                           dr(Professor.Columns.NumeroContribuinte), dr(Professor.Columns.Email), _
                                           dr(Professor.Columns.Fk_Escola), dr(Professor.Columns.Pk_Professor), _
                                           dr(Professor.Columns.Telefone), dr(Professor.Columns.NumID), "", "", False))
    Next
    Return lista
  End Function

  ''' <summary>
  ''' Builds a map from user key to display name for every user that has an access record. Each
  ''' later step can replace earlier names, so the last source that matches a user wins.
  ''' </summary>
  Public Function DaListaUtilizadoresUsaramPrograma(ByVal cnnStrUtilizadores As String) As Dictionary(Of Integer, String)

    Dim d As New Dictionary(Of Integer, String)
    'Como o utilizador tem a mesma pk em todos os sitemas é seguro fazer este select desta forma
    Dim dt As DataTable
    Dim dt2 As DataTable
    Dim dsUsers As DataSet


    'Procuro os utilizadores associados ao cliente através do membership
    Dim lista As List(Of Integer)

    ' Loads every access record and keeps the distinct user keys. -1 is added when there are none,
    ' so the IN lists built from this list always have at least one value.
    lista = (From c As ControloAcesso In (New ControloAcessoCollection).Load Select c.Fk_Utilizador).Distinct.ToList
    If (lista.Count = 0) Then
      lista.Add(-1)
    End If

    'SACAR OS NOME DOS UTILIZADORES DA BD DE UTILIZADORES
    dt2 = SQL.Q(cnnStrUtilizadores, "select FK_Utilizador, Nome from NomesUtilizadores where FK_Utilizador in " & UtilService.BuildIN(lista, ""))

    ' The indexer assignment adds or replaces an entry, so a duplicate FK_Utilizador in the names
    ' table leaves the last row's name.
    For Each drNome As DataRow In dt2.Rows
      d(DataRows.Try(drNome, "FK_Utilizador", 0)) = DataRows.Try(drNome, "Nome")
    Next

    'os que não tem nome na tb de nomes mas tem registo tem o nome do professor associado ao utilizador
    Dim ll As List(Of LigacaoUtilizadorProfessor) = (New LigacaoUtilizadorProfessorCollection).Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, SubSonic.Comparison.In, lista).Load.GetList
    ' Loads only the professors referenced by the links of the users found above, which avoids one
    ' query per professor.
    Dim lp As List(Of Professor) = (New ProfessorCollection).Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, (From l In ll Select l.Fk_Professor).Distinct).Load.GetList

    For Each p In lp
      Dim pkProfessor As Integer = p.Pk_Professor
      ' Find returns the first link for the professor. If two users share one professor, only the
      ' first of them gets the professor's name. Because this assignment overwrites, a professor's
      ' name replaces a name already taken from NomesUtilizadores.
      Dim lpu = ll.Find(Function(l) l.Fk_Professor = pkProfessor)
      If lpu Is Nothing Then
        Continue For
      End If
      d(lpu.Fk_Utilizador) = p.Nome
    Next

    ' Users still without a name after both passes fall back to their login. The NOT IN on the
    ' keys already in the map stops these rows from overwriting the names found earlier.
    dt = SQL.Q(cnnStrUtilizadores, "select PK_Utilizador, Login from Utilizador where PK_Utilizador not in " _
    & UtilService.BuildIN(d.Keys, "") & " and PK_Utilizador in " & UtilService.BuildIN(lista, ""))
    For Each drnoname As DataRow In dt.Rows
      d(DataRows.Try(drnoname, "PK_Utilizador", 0)) = DataRows.Try(drnoname, "Login", "")
    Next

    ' Groups the access records whose user key is -1. At most one row comes back, and it is
    ' labelled "Consulta Alunos" only when -1 is not already a key.
    dsUsers = DB.Select(New SubSonic.Aggregate(ControloAcesso.Fk_UtilizadorColumn, "IDUtilizador", SubSonic.AggregateFunction.GroupBy)) _
      .From(ControloAcesso.Schema) _
      .Where(ControloAcesso.Columns.Fk_Utilizador).IsEqualTo(-1) _
      .ExecuteDataSet

    For Each dr As DataRow In dsUsers.Tables(0).Rows
      If Not d.ContainsKey(CInt(dr("IDUtilizador"))) Then
        d.Add(CInt(dr("IDUTilizador")), "Consulta Alunos")
      End If
    Next

    Return d
  End Function

  ''' <summary>
  ''' Returns the access records of one user, newest entry first, with one display name resolved
  ''' once and shared by every row.
  ''' </summary>
  Public Function DaListaAcessosUtilizador(ByVal IDUtilizador As Integer, ByVal cnnStrUtilizadores As String) As List(Of DALDTOs.DTOControloAcesso)

    Dim lDTOControloAcesso As New List(Of DALDTOs.DTOControloAcesso)

    Dim cc As ControloAcessoCollection = (New ControloAcessoCollection).Where(ControloAcesso.Columns.Fk_Utilizador, IDUtilizador). _
                                         OrderByDesc(ControloAcesso.Columns.DataEntrada).Load

    'tentar arranjar um nome de utilizador
    Dim Nome As String = ""
    'primeiro tenta na tabela de nomes
    Dim m As MembershipUser = GalmelioMembership.GetUser(IDUtilizador)

    ' Loads the link row by user key. IsNew means no link exists, so the name comes from the names
    ' table instead of from a professor.
    Dim l As New LigacaoUtilizadorProfessor(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, IDUtilizador)
    If l.IsNew Then
      Dim dt As DataTable = SQL.Q(cnnStrUtilizadores, "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador = " & IDUtilizador)
      If dt.Rows.Count > 0 Then
        Nome = DataRows.Try(dt.Rows(0), "Nome", "")
      End If
    Else
      ' A user key of 0 never resolves to a professor name, even when a link row exists.
      If IDUtilizador <> 0 Then
        Dim p As New Professor(l.Fk_Professor)
        Nome = p.Nome
      End If
    End If

    ' The membership user name is only a last resort, used when neither the names table nor the
    ' professor gave a name.
    If Nome = "" AndAlso m IsNot Nothing Then
      Nome = m.UserName
    End If

    For Each c As ControloAcesso In cc
      ' Missing entry or exit dates show as "--". Present dates are turned into strings by the
      ' implicit Date-to-String conversion.
      Dim DE As String = "--"
      Dim DS As String = "--"
      If c.DataEntradaHasValue Then
        DE = c.DataEntrada
      End If
      If c.DataSaidaHasValue Then
        DS = c.DataSaida
      End If
      lDTOControloAcesso.Add(New DALDTOs.DTOControloAcesso(c.Pk_ControloAcesso, c.Fk_Utilizador, c.TipoUtilizador, Nome, c.EnderecoIP, DE, DS))
    Next

    Return lDTOControloAcesso

  End Function

  ''' <summary>
  ''' Returns every access record whose entry date or exit date falls on the given calendar day,
  ''' whatever the time. Each record gets its own name.
  ''' </summary>
  Public Function DaListaAcessosUtilizador(ByVal Data As Date, ByVal cnnStrUtilizadores As String) As List(Of DALDTOs.DTOControloAcesso)

    Dim lDTOControloAcesso As New List(Of DALDTOs.DTOControloAcesso)

    Dim strSql As String

    ' Matches day, month and year separately on each date column. For example, 5 March 2024 keeps
    ' a record that entered on 4 March at 23:50 and left on 5 March at 00:10, because the exit
    ' date matches.
    strSql = DB.Select.From(ControloAcesso.Schema).BuildSqlStatement & _
      " WHERE (DAY(" & ControloAcesso.Columns.DataEntrada & ") = " & Data.Day & _
      " AND MONTH(" & ControloAcesso.Columns.DataEntrada & ") = " & Data.Month & _
      " AND YEAR(" & ControloAcesso.Columns.DataEntrada & ") = " & Data.Year & _
      ") OR (DAY(" & ControloAcesso.Columns.DataSaida & ") = " & Data.Day & _
      " AND MONTH(" & ControloAcesso.Columns.DataSaida & ") = " & Data.Month & _
      " AND YEAR(" & ControloAcesso.Columns.DataSaida & ") = " & Data.Year & ")" & _
      " ORDER BY " & ControloAcesso.DataEntradaColumn.QualifiedName & " DESC "

    Dim dt, dn As DataTable

    ' The SQL built above is run on the connection string of the "SubSonicProvider" data service,
    ' not on the users database.
    dt = SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSql)

    'Só quer carregar o que é preciso
    Dim l As List(Of Integer) = dt.Distinct(ControloAcesso.Columns.Fk_Utilizador)
    If l.Count = 0 Then
      l.Add(-1)
    End If

    Dim ll As List(Of LigacaoUtilizadorProfessor) = (New LigacaoUtilizadorProfessorCollection).Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, SubSonic.Comparison.In, l).Load.GetList
    ' Links with user key 0 are dropped here, which matches the key-0 exclusion in the per-row
    ' lookup below.
    Dim lProfID As List(Of Integer) = (From li In ll Where li.Fk_Utilizador <> 0 Select li.Fk_Professor).Distinct.ToList

    If lProfID.Count = 0 Then
      lProfID.Add(-1)
    End If

    Dim lp As List(Of Professor) = (New ProfessorCollection).Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, lProfID).Load.GetList
    'fim

    dn = SQL.Q(cnnStrUtilizadores, "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador IN " & UtilService.BuildIN(l, ""))

    'primeiro tenta na tabela de nomes

    For Each dr As DataRow In dt.Rows
      Dim Nome As String = ""
      Dim endIP As String = ""
      Dim EntradaString As String = "--"
      Dim SaidaString As String = "--"

      Dim IDUtilizador As Integer = 0

      ' A null user key stays 0, and with key 0 no professor name is found.
      If dr(ControloAcesso.Columns.Fk_Utilizador) IsNot DBNull.Value Then
        IDUtilizador = dr(ControloAcesso.Columns.Fk_Utilizador)
      End If

      If dr(ControloAcesso.Columns.DataEntrada) IsNot DBNull.Value Then
        EntradaString = dr(ControloAcesso.Columns.DataEntrada)
      End If

      If dr(ControloAcesso.Columns.DataSaida) IsNot DBNull.Value Then
        SaidaString = dr(ControloAcesso.Columns.DataSaida)
      End If

      If dr(ControloAcesso.Columns.TipoUtilizador) IsNot DBNull.Value Then
        ' This variable holds the user type. It goes into the same DTO position as
        ' c.TipoUtilizador in the per-user overload, while the resolved name goes in the next
        ' position.
        Nome = dr(ControloAcesso.Columns.TipoUtilizador)
      End If

      If dr(ControloAcesso.Columns.EnderecoIP) IsNot DBNull.Value Then
        endIP = dr(ControloAcesso.Columns.EnderecoIP)
      End If

      Dim NomeCompleto As String = ""
      Dim drr As DataRow()
      ' Filters the preloaded names table in memory with DataTable.Select instead of querying it
      ' again for each record.
      drr = dn.Select("Fk_Utilizador = " & IDUtilizador)
      If drr.Length = 0 Then

        'se não tem nada na tabela de nomes vai buscar o nome do professor associado ao utilizador
        Dim l1 = ll.Find(Function(x) x.Fk_Utilizador = IDUtilizador And x.Fk_Utilizador <> 0)
        If l1 IsNot Nothing Then
          NomeCompleto = lp.Find(Function(p) p.Pk_Professor = l1.Fk_Professor).Nome
        End If

      Else
        NomeCompleto = DataRows.Try(drr.First, "Nome", "")
      End If
      ' The membership user name is only looked up when both the names table and the professor
      ' gave nothing. That can mean one lookup per access row.
      If NomeCompleto = "" Then
        Dim m1 As MembershipUser = GalmelioMembership.GetUser(IDUtilizador)
        If m1 IsNot Nothing Then
          NomeCompleto = m1.UserName
        End If
      End If

      'criar o DTO acesso
      lDTOControloAcesso.Add(New DALDTOs.DTOControloAcesso(dr(ControloAcesso.Columns.Pk_ControloAcesso), IDUtilizador, Nome, NomeCompleto, _
                             endIP, EntradaString, SaidaString))

    Next

    Return lDTOControloAcesso

  End Function

  ''' <summary>
  ''' Inserts a new access record stamped with the current time. Passing 0 to the constructor gives
  ''' a new row, and its key is only known after Save. The caller keeps the key to close the session
  ''' later.
  ''' </summary>
  Public Function GravaRegistoEntradaUtilizador(ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer

    Dim c As New ControloAcesso(0)
    c.Fk_Utilizador = IDUtilizador
    c.TipoUtilizador = TipoUtilizador
    c.EnderecoIP = EnderecoIP
    c.DataEntrada = Date.Now
    c.Save()

    Return c.Pk_ControloAcesso

  End Function

  ''' <summary>
  ''' Loads the access record by key and sets its exit time to now. Any other fields are left as
  ''' loaded.
  ''' </summary>
  Public Sub GravaRegistoSaidaUtilizador(ByVal IDControloAcesso As Integer)

    Dim c As New ControloAcesso(IDControloAcesso)
    c.DataSaida = Date.Now
    c.Save()

  End Sub

  Public Function CheckUtilizadorInovar(ByVal Login As String, ByVal Passw As String) As Boolean

    'TÀ HARDCODE!!!!
    If (UCase(Login) = "INOVAR" Or UCase(Login) = "APRESENTACAO") _
    And New UtilService().ToMD5(Passw) = "<PASSWORD_HASH>" Then
      Return True
    End If

    Return False

  End Function

  ''' <summary>
  ''' Probes the users database named by the "ConexaoUtilizadores" app setting. Any exception, such
  ''' as a missing setting, a bad connection or a missing Versao table, gives False.
  ''' </summary>
  Public Function CheckTemBaseDadosUsers() As Boolean

    Dim strCNN As String = System.Configuration.ConfigurationManager.AppSettings("ConexaoUtilizadores")
    Try
      SQL.X(strCNN, "SELECT * FROM Versao")
      Return True
    Catch ex As Exception
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Maps user key to login for the users in the "Pessoal Docente" profile of the "InovarAlunos"
  ''' application. Empty logins are skipped, and a user that appears more than once keeps the first
  ''' row.
  ''' </summary>
  Public Function getListaLoginsDocentes(ByVal cnnU As String) As Dictionary(Of Integer, String)
    Dim strSql As String = ""
    Dim lista As New Dictionary(Of Integer, String)
    'como o pk do utlizador é o msm em todas as bases de dados podemos ignorar o docente. guarda-se apenas o pk do utilizador
    strSql = "SELECT Utilizador.PK_Utilizador, Utilizador.Login "
    strSql += "FROM UtilizadorNoPerfil INNER JOIN "
    strSql += "Utilizador ON UtilizadorNoPerfil.FK_Utilizador = Utilizador.PK_Utilizador INNER JOIN "
    strSql += "PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao INNER JOIN "
    strSql += "Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
    strSql += "WHERE (Aplicacao.Nome = 'InovarAlunos') AND (PerfilDaAplicacao.Nome = 'Pessoal Docente') "
    strSql += "ORDER BY Utilizador.Login"
    Dim dt As DataTable = SQL.Q(cnnU, strSql)
    For Each drP As DataRow In dt.Rows
      If DataRows.Try(Of String)(drP, "Login", "") = "" Then
        Continue For
      End If
      Dim pk As Integer = DataRows.Try(drP, "PK_Utilizador", 0)
      If Not lista.ContainsKey(pk) Then
        lista.Add(pk, DataRows.Try(Of String)(drP, "Login", ""))
      End If
    Next
    Return lista
  End Function

  ''' <summary>
  ''' Same as the docentes list, but covers every row of Utilizador with a non-empty login, with no
  ''' profile filter.
  ''' </summary>
  Public Function getListaLoginsTodos(ByVal cnnU As String) As Dictionary(Of Integer, String)
    Dim strSql As String = ""
    Dim lista As New Dictionary(Of Integer, String)
    'como o pk do utlizador é o msm em todas as bases de dados podemos ignorar o docente. guarda-se apenas o pk do utilizador
    strSql = "SELECT Utilizador.PK_Utilizador, Utilizador.Login "
    strSql += "FROM Utilizador "
    strSql += "ORDER BY Utilizador.Login"
    Dim dt As DataTable = SQL.Q(cnnU, strSql)
    For Each drP As DataRow In dt.Rows
      If DataRows.Try(Of String)(drP, "Login", "") = "" Then
        Continue For
      End If
      Dim pk As Integer = DataRows.Try(drP, "PK_Utilizador", 0)
      If Not lista.ContainsKey(pk) Then
        lista.Add(pk, DataRows.Try(Of String)(drP, "Login", ""))
      End If
    Next
    Return lista
  End Function

  ''' <summary>
  ''' Links a professor to a user in three tries, and only the first that applies runs. It re-points
  ''' the professor's existing link to the user, or re-points the user's existing link to the
  ''' professor, or else inserts a new link. For example, professor 7 already linked to user 3, then
  ''' called with user 9, leaves one row 7→9. Every path writes the same log entry.
  ''' </summary>
  Public Sub SetDocenteToLogin(ByVal PKDocente As Integer, ByVal PKUtilizador As Integer, ByVal NomeDocente As String, ByVal Login As String, ByVal EnderecoIP As String, ByVal LogUtilizadorIP As String)
    Dim l As LigacaoUtilizadorProfessor
    Dim ds As DataSet
    Dim logEx As String = ""

    Dim lService As New LogService
    logEx = "Atualizou Docente:" & NomeDocente & " PK:" & PKDocente & " Para o Login:" & Login & " PK:" & PKUtilizador & ""
    'ver se o utilizador tá associado a um docente
    ds = DALIDENT.DB.Select(LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor) _
      .From(LigacaoUtilizadorProfessor.Schema) _
      .Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(PKDocente) _
      .ExecuteDataSet

    If ds.Tables(0).Rows.Count <> 0 Then
      Dim PKLig As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(ds.Tables(0).Rows(0), "Pk_LigacaoUtilizadorProfessor", 0)
      ' A key of 0 from DataRows.Try means the value could not be read, so the method falls
      ' through to the next try instead of updating.
      If PKLig <> 0 Then
        l = New LigacaoUtilizadorProfessor(PKLig)
        l.Fk_Utilizador = PKUtilizador
        l.Save()
        lService.SaveLog("ASSOCIOU DOCENTE AO UTILIZADOR", EnderecoIP, logEx, "", Nothing, LogUtilizadorIP)
        Exit Sub
      End If
    End If

    ds = DALIDENT.DB.Select(LigacaoUtilizadorProfessor.Columns.Pk_LigacaoUtilizadorProfessor) _
      .From(LigacaoUtilizadorProfessor.Schema) _
      .Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(PKUtilizador) _
      .ExecuteDataSet

    If ds.Tables(0).Rows.Count <> 0 Then
      Dim PKLig As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(ds.Tables(0).Rows(0), "Pk_LigacaoUtilizadorProfessor", 0)
      If PKLig <> 0 Then
        l = New LigacaoUtilizadorProfessor(PKLig)
        l.Fk_Professor = PKDocente
        l.Save()
        lService.SaveLog("ASSOCIOU DOCENTE AO UTILIZADOR", EnderecoIP, logEx, "", Nothing, LogUtilizadorIP)
        Exit Sub
      End If
    End If

    ' No link exists for either key, so a new row is inserted with both foreign keys set.
    l = New LigacaoUtilizadorProfessor(0)
    l.Fk_Utilizador = PKUtilizador
    l.Fk_Professor = PKDocente
    l.Save()
    lService.SaveLog("ASSOCIOU DOCENTE AO UTILIZADOR", EnderecoIP, logEx, "", Nothing, LogUtilizadorIP)

  End Sub
  'para criar as pk que são null no user invistige se este utilizador pode ser apagado ou não
  Sub checkCampoPodeApagarNotNulo(ByVal cnnU As String, ByVal PKUtilizador As Integer)
    Dim strSql As String = ""
    ' The IS NULL test means a PodeApagar value that is already set is never changed, so calling
    ' this more than once has the same effect as calling it once.
    strSql = "UPDATE Utilizador SET PodeApagar = 1 WHERE (PK_Utilizador = " & PKUtilizador & ") AND (PodeApagar IS NULL) "
    SQL.X(cnnU, strSql)
  End Sub

End Class
End Namespace
