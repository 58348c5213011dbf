' Records when users enter and leave a program, and reads those records back with a display name
' for each user. The entry call saves a new access row stamped with the current time and returns
' its key. The exit call later takes that key to stamp the leave time on the same row. The read
' methods collect user ids from access rows, then resolve names from a names table, from professor
' links, and finally from a login or membership user name, with the order of these sources
' differing between methods.
Imports System.Collections.Generic
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports System.Web.Security
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports InovarDal
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

Public Class GestaoAcessosSASE

#Region "Methods"

    ''' <summary>
    ''' Maps every user id found in any access record to a name. NomesUtilizadores names are written
    ''' first and then overwritten by linked professor names, so a user in both ends with the
    ''' professor name. Dictionary.Item assignment replaces existing keys instead of throwing.
    ''' </summary>
    Public Function DaListaUtilizadoresUsaramPrograma(ByVal cnnStrUtilizadores As String) As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)

        ' Distinct user ids over the whole access table, not filtered by date; this set bounds
        ' every later query here.
        Dim lista As IEnumerable(Of Integer) = New ControloAcessosSaseCollection().Load.Distinct(ControloAcessosSase.Columns.Fk_Utilizador)

        Dim dt As DataTable = SQL.Q(cnnStrUtilizadores, "select FK_Utilizador, Nome from NomesUtilizadores where FK_Utilizador in " & UtilService.BuildIN(lista, ""), SQL.EmptyParam)

        For Each row As DataRow In dt.Rows
            dic.Item(row.Try("FK_Utilizador", 0)) = row.Try("Nome")
        Next


        Dim _ligacoes As List(Of DALIDENT.LigacaoUtilizadorProfessor) = New DALIDENT.LigacaoUtilizadorProfessorCollection().Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, Comparison.In, lista).Load().GetList
        Dim _Professores As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, _ligacoes.Distinct(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor)).Load().GetList

        For Each prof As DALIDENT.Professor In _Professores
            ' Find returns the first link for this professor, so when several users share one
            ' professor only that user gets the name.
            Dim _ligacao = _ligacoes.Find(Function(x) x.Fk_Professor = prof.Pk_Professor)
            If _ligacao Is Nothing Then Continue For
            dic.Item(_ligacao.Fk_Utilizador) = prof.Nome
        Next

        ' Excludes ids already named by either earlier step, so Login is only a fallback for ids
        ' seen in access records.
        Dim dt2 As DataTable = SQL.Q(cnnStrUtilizadores, "select PK_Utilizador, Login from Utilizador where PK_Utilizador not in " & UtilService.BuildIN(dic.Keys, "") & " and PK_Utilizador in " & UtilService.BuildIN(lista, ""), SQL.EmptyParam)

        For Each row As DataRow In dt2.Rows
            dic.Item(row.Try("PK_Utilizador", 0)) = row.Try("Login", "")
        Next


        Return dic

    End Function

    ''' <summary>
    ''' The name is resolved once and reused on every DTO: the professor name when a link exists,
    ''' else the names table, else the membership user name.
    ''' </summary>
    Public Function DaListaAcessosUtilizador(ByVal IDUtilizador As Integer) As List(Of DTOControloAcesso)
        Dim Listas As New List(Of DTOControloAcesso)
        Dim acessos As ControloAcessosSaseCollection = New ControloAcessosSaseCollection().Where(ControloAcessosSase.Columns.Fk_Utilizador, IDUtilizador).Load

        Dim Utilizador As String = ""
        Dim Membership As System.Web.Security.MembershipUser = InovarMembership.GetUser(IDUtilizador)
        ' IsNew stays true when no link row matches this user id, which selects the names-table
        ' path.
        Dim Ligacao As New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, IDUtilizador)
        If Ligacao.IsNew Then
            Dim dt As DataTable = SQL.Q(BdItem.Ident, "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador = @IDUtilizador", SQL.Parameter("IDUtilizador", IDUtilizador))
            If dt.Rows.Count > 0 Then
                Utilizador = dt.Rows(0).Try("Nome", "")
            End If
        Else
            Utilizador = New DALIDENT.Professor(Ligacao.Fk_Professor).Nome
        End If

        If Utilizador = "" AndAlso Membership IsNot Nothing Then
            Utilizador = Membership.UserName
        End If

        For Each acesso As ControloAcessosSase In acessos

            Dim DataEntrada As String = "--"
            Dim DataSaida As String = "--"
            If (acesso.DataEntradaHasValue) Then DataEntrada = acesso.DataEntrada.ToShortDateString()
            If (acesso.DataSaidaHasValue) Then DataSaida = acesso.DataSaida.ToShortDateString()

            Listas.Add(New DTOControloAcesso(acesso.Pk_ControloAcessosSase, acesso.Fk_Utilizador, acesso.TipoUtilizador, Utilizador, acesso.EnderecoIP, DataEntrada, DataSaida, ""))
        Next

        Return Listas
    End Function

    ''' <summary>
    ''' Matches rows whose entry or exit falls on the given calendar day, ignoring its time. Unlike
    ''' the single-user overload, the names table is checked before the professor link. The
    ''' membership lookup runs per row only when both give nothing.
    ''' </summary>
    Public Function DaListaAcessosUtilizador(ByVal data As Date) As List(Of DTOControloAcesso)

        Dim Listas As New List(Of DTOControloAcesso)

        ' The same @p1..@p3 serve both date columns, so a row that left on a later day matches
        ' both its entry day and its exit day.
        Dim sqlQuery As String = DB.Select.From(ControloAcessosSase.Schema).BuildSqlStatement() & " WHERE " &
            "(DAY(" & ControloAcessosSase.Columns.DataEntrada & ") = @p1 AND MONTH(" & ControloAcessosSase.Columns.DataEntrada & ") = @p2 AND YEAR(" & ControloAcessosSase.Columns.DataEntrada & ") = @p3) OR " &
            "(DAY(" & ControloAcessosSase.Columns.DataSaida & ") = @p1 AND MONTH(" & ControloAcessosSase.Columns.DataSaida & ") = @p2 AND YEAR(" & ControloAcessosSase.Columns.DataSaida & ") = @p3)"
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens, sqlQuery, SQL.Parameter("p1", data.Day), SQL.Parameter("p2", data.Month), SQL.Parameter("p3", data.Year))

        ' Only the ids in this day's rows, which limits the link, professor and names queries.
        Dim lista As List(Of Integer) = dt.Distinct(ControloAcessosSase.Columns.Fk_Utilizador)
        Dim _ligacoes As List(Of DALIDENT.LigacaoUtilizadorProfessor) = New DALIDENT.LigacaoUtilizadorProfessorCollection().Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, Comparison.In, lista).Load().GetList
        Dim _Professores As List(Of DALIDENT.Professor) = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, _ligacoes.Distinct(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor)).Load().GetList

        Dim dt2 As DataTable = SQL.Q(BdItem.Ident, "SELECT * FROM NomesUtilizadores WHERE FK_Utilizador IN " & UtilService.BuildIN(lista, ""), SQL.EmptyParam)

        For Each row As DataRow In dt.Rows

            Dim IDUtilizador As Integer = 0
            Dim Utilizador As String = ""
            Dim EnderecoIP As String = ""
            Dim DataEntrada As String = "--"
            Dim DataSaida As String = "--"

            If row(ControloAcessosSase.Columns.Fk_Utilizador) IsNot DBNull.Value Then IDUtilizador = row(ControloAcessosSase.Columns.Fk_Utilizador)
            ' The implicit Date-to-String conversion keeps the time of day unless it is midnight,
            ' unlike the short date used by the other overload.
            If row(ControloAcessosSase.Columns.DataEntrada) IsNot DBNull.Value Then DataEntrada = row(ControloAcessosSase.Columns.DataEntrada)
            If row(ControloAcessosSase.Columns.DataSaida) IsNot DBNull.Value Then DataSaida = row(ControloAcessosSase.Columns.DataSaida)
            ' TipoUtilizador goes into Utilizador, which fills the same DTO position the other
            ' overload fills with acesso.TipoUtilizador.
            If row(ControloAcessosSase.Columns.TipoUtilizador) IsNot DBNull.Value Then Utilizador = row(ControloAcessosSase.Columns.TipoUtilizador)
            If row(ControloAcessosSase.Columns.EnderecoIP) IsNot DBNull.Value Then EnderecoIP = row(ControloAcessosSase.Columns.EnderecoIP)

            Dim professor As String = ""


            ' The professor link is tried only when no names-table row matches this user.
            Dim rows = dt2.Select("Fk_Utilizador = " & IDUtilizador)
            If rows.Length = 0 Then
                Dim _ligacao = _ligacoes.Find(Function(x) x.Fk_Utilizador = IDUtilizador)
                If Not _ligacao Is Nothing Then professor = _Professores.Find(Function(x) x.Pk_Professor = _ligacao.Fk_Professor).Nome
            Else
                professor = rows.First.Try("Nome", "")
            End If

            If professor = "" Then
                Dim membership As System.Web.Security.MembershipUser = InovarMembership.GetUser(IDUtilizador)
                If Not membership Is Nothing Then
                    professor = membership.UserName
                End If
            End If

            Listas.Add(New DTOControloAcesso(row(ControloAcessosSase.Columns.Pk_ControloAcessosSase), IDUtilizador, Utilizador, professor, EnderecoIP, DataEntrada, DataSaida, ""))
        Next


        Return Listas

    End Function

    ''' <summary>
    ''' Constructing with 0 gives an unsaved record, so Save inserts it; the returned generated key
    ''' is what GravaRegistoSaidaUtilizador needs later.
    ''' </summary>
    Public Function GravaRegistoEntradaUtilizador(ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String, ByVal EnderecoIP As String) As Integer
        Dim acesso As New ControloAcessosSase(0)
        acesso.Fk_Utilizador = IDUtilizador
        acesso.TipoUtilizador = TipoUtilizador
        acesso.EnderecoIP = EnderecoIP
        acesso.DataEntrada = Now
        acesso.Save()
        Return acesso.Pk_ControloAcessosSase
    End Function

    ''' <summary>
    ''' Loads the row by that key and sets only the exit time, leaving the fields saved at entry
    ''' unchanged.
    ''' </summary>
    Public Sub GravaRegistoSaidaUtilizador(ByVal IDControloAcesso As Integer)
        Dim acesso As New ControloAcessosSase(IDControloAcesso)
        acesso.DataSaida = DateTime.Now
        acesso.Save()
    End Sub

#End Region

End Class
