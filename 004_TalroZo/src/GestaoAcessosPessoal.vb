' Records staff access sessions (user id, user type, IP, entry and exit times) in
' ControloAcessosPessoal and lists them with a display name for each user.
' GravaRegistoEntradaUtilizador inserts the session row and returns its key; the caller must keep
' that key and pass it to GravaRegistoSaidaUtilizador to stamp the exit. Names are resolved from
' the NomesUtilizadores table, from the user-to-teacher link plus the Professor record, and
' finally from the login or membership user name. The two listing overloads filter by user or by
' calendar day, and they apply these sources in different orders.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Public Class GestaoAcessosPessoal
    ''' <summary>
    ''' Builds a user id to name map for users found in ControloAcessosPessoal; the map is filled in
    ''' three passes, and a later pass overwrites an earlier one for the same id.
    ''' </summary>
    Public Function DaListaUtilizadoresUsaramPrograma(ByVal cnnStrUtilizadores As String) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)

        ' Collects the Fk_Utilizador values of all access rows, loaded without any filter; this id
        ' list feeds every IN clause below.
        Dim lAcess = Lists.Distinct((New DALIMAGENS.ControloAcessosPessoalCollection).Load, DALIMAGENS.ControloAcessosPessoal.Columns.Fk_Utilizador)

        Dim dt = SQL.Q(cnnStrUtilizadores,
                     "select FK_Utilizador, Nome from NomesUtilizadores where FK_Utilizador in " & GLOBAL_.UtilService.BuildIN(lAcess, ""), SQL.EmptyParam)

        For Each dr As DataRow In dt.Rows
            ' Indexer assignment, so a repeated FK_Utilizador overwrites instead of throwing.
            result(DataRows.Try(dr, "FK_Utilizador", 0)) = DataRows.Try(dr, "Nome")
        Next


        'Pode ser professor não indentificado no sinoptico
        Dim lLig = (New DALIDENT.LigacaoUtilizadorProfessorCollection).Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, SubSonic.Comparison.In, lAcess).
            Load.GetList()

        ' Loads only the teacher records reachable through the links found for the accessing
        ' users.
        Dim lProfs = (New DALIDENT.ProfessorCollection).Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, Lists.Distinct(lLig, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor)).
             Load.GetList

        For Each _prof In lProfs
            Dim currPrfoId = _prof.Pk_Professor
            ' Find takes the first link for the teacher, so if one teacher is linked to several
            ' users only that first user receives the name.
            Dim myLi = lLig.Find(Function(x) x.Fk_Professor = currPrfoId)
            If myLi Is Nothing Then Continue For
            ' A teacher name replaces any name set from NomesUtilizadores for the same user.
            result(myLi.Fk_Utilizador) = _prof.Nome
        Next

        'Utilizadores Candidatos ou alunos, não têm nada no ident
        Dim dt2 = SQL.Q(cnnStrUtilizadores,
                        "select PK_Utilizador, Login from Utilizador where PK_Utilizador not in " & GLOBAL_.UtilService.BuildIN(result.Keys, "") & " and PK_Utilizador in " & GLOBAL_.UtilService.BuildIN(lAcess, ""), SQL.EmptyParam)
        ' The query excludes ids already named and keeps only accessing users, so Login fills just
        ' the remaining gaps.
        For Each dr As DataRow In dt2.Rows
            result(DataRows.Try(dr, "PK_Utilizador", 0)) = DataRows.Try(Of String)(dr, "Login", "")
        Next

        Return result
    End Function

    Public Function DaListaAcessosUtilizador(ByVal IDUtilizador As Integer) As List(Of DTOControloAcesso)
        Dim result As New List(Of DTOControloAcesso)

        Dim myAllAcess = (New DALIMAGENS.ControloAcessosPessoalCollection).Where(DALIMAGENS.ControloAcessosPessoal.Columns.Fk_Utilizador, IDUtilizador).Load

        ' Name priority for one user: NomesUtilizadores if not linked to a teacher, Professor.Nome
        ' if linked, then the membership UserName when still empty.
        Dim myName = "", myUser = GalmelioMembership.GetUser(IDUtilizador)
        ' Loaded by the Fk_Utilizador column; IsNew means no link row exists, so the user is
        ' treated as a non-teacher.
        Dim myLigacao = New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, IDUtilizador)

        If myLigacao.IsNew Then
            'não é prof, pode ver na tabela NomesUtilizador
            Dim dt = SQL.Q(BdItem.Rede,
                           "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador = @IDUtilizador",
                           SQL.Parameter(Of Integer)("IDUtilizador", IDUtilizador))
            If dt.Rows.Count > 0 Then myName = DataRows.Try(Of String)(dt.Rows(0), "Nome", "")
        Else
            'é prof, o nome esta no Ident. Pode ser prof a dar aulas ou não
            myName = (New DALIDENT.Professor(myLigacao.Fk_Professor)).Nome
        End If

        If myName = "" AndAlso myUser IsNot Nothing Then myName = myUser.UserName

        For Each _acess In myAllAcess
            ' "--" marks a missing date; ToShortDateString keeps only the date part, formatted by
            ' the current culture.
            Dim strDataEntra = "--", strDataSaida = "--"
            If _acess.DataEntradaHasValue Then strDataEntra = _acess.DataEntrada.ToShortDateString
            If _acess.DataSaidaHasValue Then strDataSaida = _acess.DataSaida.ToShortDateString

            ' The name is resolved once before the loop, so every row for this user carries the
            ' same name.
            result.Add(New DTOControloAcesso(_acess.Pk_ControloAcessosPessoal, _acess.Fk_Utilizador, _acess.TipoUtilizador, myName, _acess.EnderecoIP, strDataEntra, strDataSaida, ""))
        Next

        Return result
    End Function

    Public Function DaListaAcessosUtilizador(ByVal data As Date) As List(Of DTOControloAcesso)
        Dim result As New List(Of DTOControloAcesso)

        ' Keeps rows whose entry or exit falls on the given calendar day; p1, p2 and p3 are its
        ' day, month and year, so the time of day is ignored and a session crossing midnight
        ' appears on both days.
        Dim cmd = DALIMAGENS.DB.Select().From(DALIMAGENS.ControloAcessosPessoal.Schema).BuildSqlStatement &
                  " WHERE (DAY(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataEntrada & ") = @p1 AND MONTH(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataEntrada & ") = @p2 AND YEAR(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataEntrada & ") = @p3)" &
                  " OR (DAY(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataSaida & ") = @p1 AND MONTH(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataSaida & ") = @p2 AND YEAR(" & DALIMAGENS.ControloAcessosPessoal.Columns.DataSaida & ") = @p3)"

        Dim myAllAcess = SQL.Q(SubsonicProviderHelpers.Imagens, cmd,
                               SQL.Parameter(Of Integer)("p1", data.Day), SQL.Parameter(Of Integer)("p2", data.Month), SQL.Parameter(Of Integer)("p3", data.Year))
        Dim lDistinct = DataTables.Distinct(myAllAcess, DALIMAGENS.ControloAcessosPessoal.Columns.Fk_Utilizador)

        Dim lLig = (New DALIDENT.LigacaoUtilizadorProfessorCollection).Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, SubSonic.Comparison.In, lDistinct).Load().GetList()
        Dim lProfs = (New DALIDENT.ProfessorCollection).Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, Lists.Distinct(lLig, DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor)).Load.GetList()


        ' Names are fetched once for all ids of the day and then filtered in memory per row,
        ' instead of one query per row.
        Dim NomesUtils = SQL.Q(BdItem.Rede,
                        "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador IN " & GLOBAL_.UtilService.BuildIN(lDistinct, ""), SQL.EmptyParam)

        For Each dr As DataRow In myAllAcess.Rows
            ' Dates here are converted with CStr and so keep their time, unlike the per-user
            ' overload, which shows dates only.
            Dim myID = 0, myName = "", myUser = "", myIP = "", strDataEntra = "--", strDataSaida = "--"

            If Not dr(DALIMAGENS.ControloAcessosPessoal.Columns.Fk_Utilizador) Is DBNull.Value Then myID = CInt(dr(DALIMAGENS.ControloAcessosPessoal.Columns.Fk_Utilizador))
            If Not dr(DALIMAGENS.ControloAcessosPessoal.Columns.DataEntrada) Is DBNull.Value Then strDataEntra = CStr(dr(DALIMAGENS.ControloAcessosPessoal.Columns.DataEntrada))
            If Not dr(DALIMAGENS.ControloAcessosPessoal.Columns.DataSaida) Is DBNull.Value Then strDataSaida = CStr(dr(DALIMAGENS.ControloAcessosPessoal.Columns.DataSaida))
            If Not dr(DALIMAGENS.ControloAcessosPessoal.Columns.TipoUtilizador) Is DBNull.Value Then myUser = CStr(dr(DALIMAGENS.ControloAcessosPessoal.Columns.TipoUtilizador))
            If Not dr(DALIMAGENS.ControloAcessosPessoal.Columns.EnderecoIP) Is DBNull.Value Then myIP = CStr(dr(DALIMAGENS.ControloAcessosPessoal.Columns.EnderecoIP))

            myName = ""

            Dim myRows = NomesUtils.Select("Fk_Utilizador = " & myID)

            ' Here NomesUtilizadores wins and the teacher name is only a fallback, the reverse of
            ' the order in DaListaUtilizadoresUsaramPrograma.
            If myRows.Length = 0 Then
                Dim myRelacao = lLig.Find(Function(x) x.Fk_Utilizador = myID)
                If Not myRelacao Is Nothing Then
                    myName = lProfs.Find(Function(x) x.Pk_Professor = myRelacao.Fk_Professor).Nome
                End If
            Else
                myName = DataRows.Try(Of String)(myRows.First, "Nome", "")
            End If
            If myName = "" Then
                ' The membership lookup runs per row with no caching, so a user with several
                ' sessions that day is looked up repeatedly.
                Dim myUs = GalmelioMembership.GetUser(myID)
                If Not myUs Is Nothing Then
                    myName = myUs.UserName
                End If
            End If


            result.Add(New DTOControloAcesso(CInt(dr(DALIMAGENS.ControloAcessosPessoal.Columns.Pk_ControloAcessosPessoal)), myID, myUser, myName, myIP, strDataEntra, strDataSaida, ""))
        Next


        Return result
    End Function

    ''Condição “Ao entrar” – Ao carregar no botão (que pode ter um ícone cujas cores têm associadas o seu significado, como uma ficha que se meta no mecanismo de acesso a um parque de estacionamento), deverá ser escrito para o ficheiro Lista de controloAcessosPessoal o FK_Utilizador a TipoUtilizador o DataAtualEntrada e o Endereço IP.

    Public Function GravaRegistoEntradaUtilizador(ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer
        ''A chave INT do registo deverá ser autoincremento, para além dos outros dados que foram referidos anteriormente
        Dim Reg As New DALIMAGENS.ControloAcessosPessoal(0)
        With Reg
            .Fk_Utilizador = IDUtilizador
            .TipoUtilizador = TipoUtilizador
            .EnderecoIP = EnderecoIP
            ' Entry time is the server's local clock; DataSaida stays empty until the exit is
            ' recorded.
            .DataEntrada = Now
            .Save()
            ' The key is read after Save so the caller receives the key of the row just saved.
            Return .Pk_ControloAcessosPessoal
        End With
    End Function

    Public Sub GravaRegistoSaidaUtilizador(ByVal IDControloAcesso As Integer)

        ' Loads the session by key and sets only DataSaida; the other fields keep their loaded
        ' values when saved.
        With New DALIMAGENS.ControloAcessosPessoal(IDControloAcesso)
            .DataSaida = DateTime.Now
            .Save()
        End With
    End Sub

End Class
