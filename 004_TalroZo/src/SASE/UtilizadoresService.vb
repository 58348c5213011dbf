' Manages users, applications, profiles and profile links in the users database held in Cnn, and
' looks up names and dates in the SASE, IG, Ident and Imagens databases. DaIDAplicacao and
' DaIDPerfilDaAplicacao turn names into keys, and most other methods work on those keys. Deleting
' a user writes a log entry first, then removes the user's links to the application's profiles
' through ApagaRegistoUtilizadorNoPerfil, and deletes the Utilizador row only when no links to
' other applications remain. VerificaExisteAplicacaoSaseNosUtilizadores creates the GalmelioSase
' application and its profiles when the name lookup returns 0. Name lookups that find a null or
' empty name fill it from another database.
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports InovarDal.DALSASE
Imports InovarDal.DALIMAGENS
Imports InovarDal
Imports TalroZo.SASE

Namespace SASE
Public Class UtilizadoresService

    ''' <summary>
    ''' Connection to the users database, used by every query here except those that pass
    ''' BdItem.SASE, BdItem.IG, Ident or Imagens.
    ''' </summary>
    Private Cnn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores
    Private uServ As New GLOBAL_.UtilService

    ''' <summary>
    ''' Removes every profile link the user has within one application. It collects the distinct
    ''' profile keys the user is linked to for that application, then deletes each link in turn.
    ''' </summary>
    Private Sub DeleteRegistoUtilizadorNaAplicacao(idUtilizador As Integer, IDaplicacao As Integer)
        Dim Query As String
        Query = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao " _
              & "FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao " _
              & "WHERE (UtilizadorNoPerfil.FK_Utilizador = @idUtilizador ) AND (PerfilDaAplicacao.FK_Aplicacao = @IDaplicacao ) " _
              & "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("idUtilizador", idUtilizador),
                                         Core.SQL.Parameter("IDaplicacao", IDaplicacao))
        For Each dr As DataRow In DT.Rows
            ' Try falls back to 0 when the key cannot be read, so the delete then targets profile
            ' key 0.
            ApagaRegistoUtilizadorNoPerfil(idUtilizador, dr.Try("PK_PerfilDaAplicacao", 0))
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any user other than pkUtilizador holds the Supervisor profile of the named
    ''' application, so removing pkUtilizador would still leave a supervisor. If the name lookups
    ''' return 0, the query filters on key 0.
    ''' </summary>
    Public Function CheckFicaAlgumUtilizadorSupervisorSase(pkUtilizador As Integer, NomeAplicacao As String) As Boolean
        Dim IDaplicacao As Integer = DaIDAplicacao(NomeAplicacao)
        Dim IDperfilAplicacao As Integer = DaIDPerfilDaAplicacao("Supervisor", IDaplicacao)

        Dim Query As String
        Query = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao " _
              & "FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao " _
              & "WHERE (UtilizadorNoPerfil.FK_Utilizador <> @pkUtilizador ) AND (PerfilDaAplicacao.FK_Aplicacao = @IDAplicacao ) AND (UtilizadorNoPerfil.FK_PerfilDaAplicacao = @IDPerfilAplicacao ) " _
              & "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("pkUtilizador", pkUtilizador),
                                         Core.SQL.Parameter("IDAplicacao", IDaplicacao),
                                         Core.SQL.Parameter("IDPerfilAplicacao", IDperfilAplicacao))
        Return DT.Rows.Count > 0
    End Function

    ''' <summary>
    ''' The log entry is written before anything is deleted. The user's links to this application
    ''' are removed next, and the Utilizador row is deleted last, only when nothing else refers to
    ''' it.
    ''' </summary>
    Public Sub DeleteUtilizadorSase(PKUtilizador As Integer, NomeAplicacao As String, NomeUtilizadorApagar As String, UtilizadorParaLog As String)
        Dim Query As String
        Dim IDaplicacao As Integer = DaIDAplicacao(NomeAplicacao)
        Dim SrvLogs As New LogsService
        'criar log
        SrvLogs.SaveLog("APAGOU UTILIZADOR", PKUtilizador, "", "Apagou o Utilizador » " & NomeUtilizadorApagar, 0, "", UtilizadorParaLog)
        ' The query is built here but runs only after the links are removed. The "<>" keeps only
        ' profiles that belong to other applications.
        Query = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao " _
          & "FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao " _
          & "WHERE (UtilizadorNoPerfil.FK_Utilizador = @PKUtilizador ) AND (PerfilDaAplicacao.FK_Aplicacao <> @IDAplicacao ) " _
          & "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"


        DeleteRegistoUtilizadorNaAplicacao(PKUtilizador, IDaplicacao)



        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("PKUtilizador", PKUtilizador),
                                         Core.SQL.Parameter("IDAplicacao", IDaplicacao))
        ' Example: a user linked to this application and to one other gets one row back, so only
        ' the links to this application go and the account stays. With no rows, the user row
        ' itself is deleted.
        If DT.Rows.Count = 0 Then
            Query = "DELETE FROM Utilizador WHERE PK_Utilizador = @PKUtilizador"
            Core.SQL.X(Cnn, Query, Core.SQL.Parameter("PKUtilizador", PKUtilizador))
        End If
    End Sub

    ''' <summary>
    ''' GROUP BY gives one row per key. The first key is returned, and 0 is passed as the fallback
    ''' for when no application has that name.
    ''' </summary>
    Public Function DaIDAplicacao(Nome As String) As Integer
        Dim Query As String = "select PK_Aplicacao from Aplicacao where Nome = @Nome group by PK_Aplicacao"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("Nome", Nome))
        Return DT.FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Same as DaIDAplicacao, but the profile name is matched only within the given application,
    ''' since different applications can reuse profile names.
    ''' </summary>
    Public Function DaIDPerfilDaAplicacao(Nome As String, IDAplicacao As Integer) As Integer
        Dim Query As String = "select PK_PerfilDaAplicacao from PerfilDaAplicacao where Nome = @Nome and FK_Aplicacao = @IDAplicacao  group by PK_PerfilDaAplicacao"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("Nome", Nome),
                                         Core.SQL.Parameter("IDAplicacao", IDAplicacao))
        Return DT.FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Returns the keys of the profiles for the given application whose name is one of the six
    ''' listed Requisitante variants, with duplicates removed.
    ''' </summary>
    Public Function DaListaIDsPerfilDaAplicacaoRequisintates(IDAplicacao As Integer) As List(Of Integer)
        Dim Query As String = "select PK_PerfilDaAplicacao from PerfilDaAplicacao where FK_Aplicacao = @IDAplicacao and Nome in ('Requisitante', 'Requisitante-Bufete', 'Requisitante-Papelaria','Requisitante-Refeitório','Requisitante-Leite Escolar','Requisitante-AED')  group by PK_PerfilDaAplicacao"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("IDAplicacao", IDAplicacao))
        Return DT.Select.Distinct("PK_PerfilDaAplicacao").ToList
    End Function

    Public Sub VerificaExisteAplicacaoSaseNosUtilizadores()
        Dim IDaplicacao As Integer = DaIDAplicacao("GalmelioSase")
        ' A result of 0 is taken to mean the application is missing, and that triggers the seeding
        ' below.
        If IDaplicacao = 0 Then
            CriaUtilizadorAplicacaoSase()
        End If
    End Sub

    ''' <summary>
    ''' Inserts the application, reads its new key back by name, and inserts the Supervisor and
    ''' Pessoal Administrativo profiles. User key 5 is then linked to Supervisor with PodeApagar set
    ''' to 0.
    ''' </summary>
    Private Sub CriaUtilizadorAplicacaoSase()
        Dim Query As String
        Query = "INSERT INTO Aplicacao (Nome) VALUES ('GalmelioSase')"
        Core.SQL.X(Cnn, Query)
        ' The key is read back by name because the INSERT above returns nothing to this code.
        Dim IDaplicacao As Integer = DaIDAplicacao("GalmelioSase")

        Dim Lista As New List(Of String)
        Lista.Add("Supervisor")
        Lista.Add("Pessoal Administrativo")

        For i = 0 To Lista.Count - 1
            Query = "INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES (@Lista, @IDAplicacao)"
            Core.SQL.X(Cnn, Query,
                       Core.SQL.Parameter("Lista", Lista.Item(i)),
                       Core.SQL.Parameter("IDAplicacao", IDaplicacao))

            If Lista.Item(i) = "Supervisor" Then
                ' The profile key is looked up right after its own insert, so it exists by this
                ' point.
                Dim IDperfilAplicacao As Integer = DaIDPerfilDaAplicacao(Lista.Item(i), IDaplicacao)
                Query = "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (5, @IDPerfilAplicacao, 0)"
                Core.SQL.X(Cnn, Query,
                       Core.SQL.Parameter("IDPerfilAplicacao", IDperfilAplicacao))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the user's stored name, or the fallback "" when the user has no NomesUtilizadores
    ''' row.
    ''' </summary>
    Public Function DaNomeUtilizador(IDUtilizador As Integer) As String
        Dim Query As String = "select Nome from NomesUtilizadores where FK_Utilizador = @IDUtilizador  group by Nome"
        Dim DT As DataTable = Core.SQL.Q(Cnn, Query,
                                         Core.SQL.Parameter("IDUtilizador", IDUtilizador))
        Return DT.FirstCell(Of String)("")
    End Function

    Public Function DaListaNomesUtilizadores() As IDictionary(Of Integer, String)
        ' Reads from the SASE database through BdItem.SASE, not from Cnn.
        Dim DT As DataTable = Core.SQL.Q(BdItem.SASE, "select FK_Utilizador, Nome from NomesUtilizadores")
        Return DT.ToDictionary(Of Integer, String)
    End Function

    ''' <summary>
    ''' Inserts a name row when the user has none, and otherwise updates the name and ModifiedOn.
    ''' The return value comes from the SELECT that ran before the write: the existing
    ''' PK_NomeUtilizador on update, and the fallback 0 on insert.
    ''' </summary>
    Public Function GravaNomeUtilizador(IDUtilizador As Integer, Nome As String) As Integer
        Dim Query As String

        Query = "SELECT PK_NomeUtilizador " _
              & "FROM NomesUtilizadores " _
              & "WHERE (FK_Utilizador = @IDUtilizador ) " _
              & "GROUP BY PK_NomeUtilizador"
        Dim Dt As DataTable = Core.SQL.Q(Cnn, Query, Core.SQL.Parameter("IDUtilizador", IDUtilizador))
        If Dt.Rows.Count = 0 Then
            ' Created and modified dates get the same value, and CreatedBy and ModifiedBy are left
            ' as empty strings. Style 105 in CONVERT reads the text as dd-mm-yyyy.
            Query = "INSERT INTO NomesUtilizadores" &
                    " (FK_Utilizador, Nome, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES " &
                    "(@IDUtilizador, @Nome, CONVERT(DATETIME,@Data,105), '', CONVERT(DATETIME,@Data,105), '')"
        Else
            Query = "UPDATE NomesUtilizadores SET Nome = @Nome, " &
                    "ModifiedOn = CONVERT(DATETIME,@Data,105) WHERE (FK_Utilizador = @IDUtilizador) " &
                    "SELECT @@IDENTITY "
        End If
        Core.SQL.X(Cnn, Query,
                   Core.SQL.Parameter("IDUtilizador", IDUtilizador),
                   Core.SQL.Parameter("Nome", Nome),
                   Core.SQL.Parameter("Data", Date.Now.Date))
        Return Dt.FirstCell(Of Integer)(0)
    End Function

    ''' <summary>
    ''' Loads the Requisitante record by user key. School, type and name are set only when the
    ''' record is new, so an existing record keeps its details. Activo is always set from the
    ''' Requisitante flag before saving.
    ''' </summary>
    Public Sub CheckUtilizadorRequisitante(IDEscola As Integer, IDUtilizador As Integer, NomeRequisitante As String, TipoRequisitante As String, Requisitante As Boolean)
        Dim Req As New DALSASE.Requisitante(DALSASE.Requisitante.Columns.Fk_Utilizador, IDUtilizador)
        If Req.IsNew Then
            Req.Fk_Escola = IDEscola
            Req.TipoRequisitante = TipoRequisitante
            Req.Nome = NomeRequisitante
            Req.Fk_Utilizador = IDUtilizador
        End If
        Req.Activo = Requisitante
        Req.Save()
    End Sub

    ''' <summary>
    ''' Deletes the single link between one user and one profile. Other profiles and the user row
    ''' are left alone.
    ''' </summary>
    Public Sub ApagaRegistoUtilizadorNoPerfil(idutilizador As Integer, idperfilaplicacao As Integer)
        Dim Query As String
        Query = "DELETE FROM UtilizadorNoPerfil " _
                & "WHERE FK_Utilizador = @idutilizador " _
                & "AND FK_PerfilDaAplicacao = @idperfilaplicacao "
        Core.SQL.X(Cnn, Query,
                   Core.SQL.Parameter("idutilizador", idutilizador),
                   Core.SQL.Parameter("idperfilaplicacao", idperfilaplicacao))
    End Sub

    Public Function DaUtilizadoresLeiteEscolarOuCoordenador() As IDictionary(Of Integer, String)
        ' The left join keeps users with no NomesUtilizadores row, and for them Nome comes back as
        ' NULL.
        Dim DT As DataTable = Core.SQL.Q(Cnn, "select DISTINCT PK_Utilizador ID , NomesUtilizadores.Nome Nome from Utilizador left join NomesUtilizadores on PK_Utilizador = NomesUtilizadores.FK_Utilizador join UtilizadorNoPerfil on PK_Utilizador = UtilizadorNoPerfil.FK_Utilizador join PerfilDaAplicacao on FK_PerfilDaAplicacao = PK_PerfilDaAplicacao join Aplicacao on FK_Aplicacao = PK_Aplicacao where Aplicacao.Nome = 'GalmelioSase' and PerfilDaAplicacao.Nome in ('Leite Escolar', 'Coordenador') ")
        ' Rows with no stored name are removed and replaced below by the names of the linked
        ' teachers from the Ident database.
        Dim DtVazio = DT.Select("Nome is NULL")
        If DtVazio.Count > 0 Then
            Dim Lista As List(Of Integer) = DtVazio.Distinct("ID").ToList
            For Each dr In DtVazio
                DT.Rows.Remove(dr)
            Next
            Dim stringIN As String
            ' BuildIN turns the collected IDs into the IN list text that is appended to the next
            ' query.
            stringIN = GLOBAL_.UtilService.BuildIN(Lista, "")
            Dim DT2 As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "select DISTINCT FK_Utilizador ID, Nome from D_LigacaoUtilizadorProfessor join D_Professor on FK_Professor = PK_Professor where FK_Utilizador in " & stringIN)
            ' Merge adds the teacher-name rows to DT. A user with no linked teacher does not come
            ' back from that query and ends up missing from the result.
            DT.Merge(DT2)
        End If
        ' Adds key 0 mapped to an empty string, so that entry is always in the result.
        DT.Rows.Add(0, "")
        Return DT.ToDictionary(Of Integer, String)("ID", "Nome")
    End Function
    ''' <summary>
    ''' Maps each school grouping to its coordinator (user key and name) for the given school year.
    ''' The year number is turned into the D_AnoLectivo key first, and 0 is used when the year is
    ''' not found.
    ''' </summary>
    Public Function GetCoordernadoresEscolas(anolectivo As Integer) As Dictionary(Of Integer, Tuple(Of Integer, String))
        Dim Lista As New Dictionary(Of Integer, Tuple(Of Integer, String))

        Dim DT As DataTable = SQL.Q(BdItem.IG, "Select PK_AnoLectivo from D_AnoLectivo Where Ano = @anolectivo", SQL.Parameter("anolectivo", anolectivo))
        Dim idAnoLectivo As Integer = If(DT.Rows.Count > 0, DT.FirstCell(Of Integer)(0), 0)

        Dim DTcoords As DataTable = SQL.Q(BdItem.IG, "Select FK_Utilizador, FK_EscolaAgrupamento, D_Professor.Nome from D_CoordenadorEscolaAgrupamento join D_LigacaoUtilizadorProfessor on D_CoordenadorEscolaAgrupamento.FK_Professor = D_LigacaoUtilizadorProfessor.FK_Professor join D_Professor on D_CoordenadorEscolaAgrupamento.FK_Professor = D_Professor.PK_Professor Where FK_AnoLectivo = @idanolectivo", SQL.Parameter("idanolectivo", idAnoLectivo))
        ' Coordinators whose teacher name is empty get the name stored for their user key in the
        ' users database instead.
        Dim dtNomesVazio = DTcoords.Select("Nome = ''")
        Dim idUtilizadores As IEnumerable(Of String) = dtNomesVazio.Select(Function(X) X.Try("FK_Utilizador")).Distinct
        Dim DTNomes As Dictionary(Of Integer, String) = SQL.Q(Cnn, "select PK_Utilizador ID , NomesUtilizadores.Nome Nome from Utilizador left join NomesUtilizadores on PK_Utilizador = NomesUtilizadores.FK_Utilizador where PK_Utilizador in " & GLOBAL_.UtilService.BuildIN(idUtilizadores)).ToDictionary(Of Integer, String)("ID", "Nome")

        For Each dr As DataRow In DTcoords.Rows
            Dim idEscolaAgrupamento As Integer = dr.Try("FK_EscolaAgrupamento", 0)
            Dim idUtilizador As Integer = dr.Try("FK_Utilizador", 0)
            Dim nome As String = dr.Try("Nome", "")
            ' If neither source has a name, the name stays "".
            If nome = "" Then nome = If(DTNomes.ContainsKey(idUtilizador), DTNomes.Item(idUtilizador), "")
            ' The first row for each school grouping wins. Example: two coordinator rows for
            ' grouping 12 keep only the first, and the second is skipped.
            If Lista.ContainsKey(idEscolaAgrupamento) Then Continue For
            Lista.Add(idEscolaAgrupamento, Tuple.Create(Of Integer, String)(idUtilizador, nome))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Returns the latest access time recorded for the user in the Imagens database, excluding the
    ''' current entry, as formatted text. It returns "" when there is none.
    ''' </summary>
    Public Function GetUltimoAcessoUtilizador(FKUtilizador As Integer, IdEntradaAtual As Integer) As String
        ' User key 0 returns "" without querying.
        If FKUtilizador = 0 Then Return ""

        Dim Query As String

        ' MAX always returns one row, holding NULL when nothing matches. That is why the check
        ' below tests the value for DBNull and not only the row count.
        Query = "SELECT MAX(" & ControloAcessosSase.DataEntradaColumn.QualifiedName & ") AS Data "
        Query &= "FROM " & DALIMAGENS.Tables.ControloAcessosSase & " "
        Query &= "WHERE (" & ControloAcessosSase.Fk_UtilizadorColumn.QualifiedName & " = @FKUtilizador ) AND (" & ControloAcessosSase.Pk_ControloAcessosSaseColumn.QualifiedName & " <> @IdEntradaAtual ) "

        Dim DT = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens, Query, Core.SQL.Parameter("FKUtilizador", FKUtilizador),
                            Core.SQL.Parameter("IdEntradaAtual", IdEntradaAtual))

        If DT.Rows.Count > 0 Then
            If DT.Rows(0).Item("Data") IsNot DBNull.Value Then
                ' The value is formatted through Dates.To_ddmmyyyyhhmmss. The 1900 date is used
                ' only if Try cannot read the value.
                Return Dates.To_ddmmyyyyhhmmss(DT.Rows(0).Try("Data", #1/1/1900#))
            End If
        End If

        Return ""
    End Function

End Class
End Namespace
