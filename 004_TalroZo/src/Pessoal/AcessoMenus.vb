Imports MilaLia.Core
Imports System.Linq
Imports InovarDal.SubSonicHelper.ConnString
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Public Class AcessoMenus

    Implements IBDConAcessoMenus

    ''' <summary>
    ''' Maps each profile id to its name. DISTINCT plus the ContainsKey check keep the first name
    ''' read for an id, and a row without IdPerfil is keyed as 0.
    ''' </summary>
    Public Function ConstroiDCPerfis() As Dictionary(Of Int32, String) Implements IBDConAcessoMenus.ConstroiDCPerfis
        Dim Resultado As New Dictionary(Of Int32, String)
        Dim TextoSql As String
        TextoSql = "SELECT DISTINCT Pk_PerfilDaAplicacao IdPerfil, PerfilDaAplicacao.Nome "
        TextoSql += " From Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
        ' The application name is upper-cased in SQL through the ODBC escape, so its stored casing
        ' does not matter.
        TextoSql += " Where ({ fn UCASE(Aplicacao.Nome) } = 'GESTPESSOALACORES') "
        Dim Tabela = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores(), TextoSql, SQL.EmptyParam)
        For Each LinhaPerfil As DataRow In Tabela.Rows
            Dim idperfil = LinhaPerfil.[Try]("IdPerfil", 0)
            Dim nome = LinhaPerfil.[Try](Of String)("Nome", "")
            If Resultado.ContainsKey(idperfil) Then
            Else
                Resultado.Add(idperfil, nome)
            End If
        Next
        Return Resultado
    End Function

    Public Function GetUtilizadoresEAcessosMenus_(dcperfis As Dictionary(Of Int32, String), acessosPorDefeito As List(Of DALDTOs.configuracaodeAcesso), acessosGuardados As List(Of DALDTOs.configuracaodeAcesso)) As List(Of DALDTOs.configuracaodeAcesso) Implements IBDConAcessoMenus.GetUtilizadoresEAcessosMenus_
        Dim resultado As New List(Of DALDTOs.configuracaodeAcesso)
        For Each Perfil In dcperfis
            Dim nomeperfil As String = Perfil.Value
            Dim IdPerfil As Integer = Perfil.Key
            ' Each profile gets fresh copies of the defaults, so changing names and rights below
            ' never touches acessosPorDefeito or another profile's list.
            Dim listaacessos As List(Of DALDTOs.configuracaodeAcesso) = acessosPorDefeito.Select(Function(x) New DALDTOs.configuracaodeAcesso(x.IdSubMenu, x.DescSubMenu, x.FkMenuPai, x.DescMenuPai, "", x.PCriar, x.PEditar, x.PApagar, x.SoLeitura, x.CodigoMenuSub)).ToList()
            'estes menus ignorados nao estao nos menus do perfil default mas podem estar guardados para um perfi (precisam ser limpos)         
            Dim ignoradosGuardados As New List(Of DALDTOs.configuracaodeAcesso)
            For Each Ac As DALDTOs.configuracaodeAcesso In listaacessos
                ' ate aqui está tudo tal e qual como esta no default para o perfil
                If Me.IgnoreMenu(Ac) Then
                    ignoradosGuardados.Add(Ac)
                End If
                ' se existir o acesso guardado nos guardados que están presentes na listaacessos do default para o perfil actual colocamos ai os acessos corretos
                ' se falhar apenas deixamos os correspondentes list(of configuracaodeAcesso) default para esse perfil 
                Ac.NomePerfil = nomeperfil
                Dim acessoGuardado As DALDTOs.configuracaodeAcesso = Nothing
                If acessosGuardados Is Nothing Then
                Else
                    ' Matches on profile name and menu descriptions, not ids. Find keeps the first
                    ' match, and with no saved list every entry falls back to the cut defaults.
                    acessoGuardado = acessosGuardados.Find(Function(x) x.NomePerfil = nomeperfil AndAlso x.DescSubMenu = Ac.DescSubMenu AndAlso x.DescMenuPai = Ac.DescMenuPai)
                End If
                If acessoGuardado Is Nothing Then
                    ' This works because configuracaodeAcesso is a reference type (it is tested
                    ' with Is Nothing). The helpers change the same object that is held in
                    ' listaacessos.
                    Ac = Me.CorteAcessosDefault(Ac, nomeperfil)
                Else
                    ' Saved rights replace the defaults as they are. No profile cut is applied on
                    ' top.
                    Ac.PCriar = acessoGuardado.PCriar
                    Ac.PEditar = acessoGuardado.PEditar
                    Ac.PApagar = acessoGuardado.PApagar
                    Ac.SoLeitura = acessoGuardado.SoLeitura
                End If
            Next
            If ignoradosGuardados.Count > 0 Then
                ' Contains uses the type's equality to find the entries gathered above.
                listaacessos.RemoveAll(Function(x) ignoradosGuardados.Contains(x))
            End If
            resultado.AddRange(listaacessos)
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' menus cujo acesso nao está sujeito a acessos por perfil no modelo atual de definicoes de menus
    ''' essa definicao pode mudar e os dados guardados no menu do admin podem incluir estes acessos mas
    ''' não serão obviamente mostrados no perfil depois de saírem do dc dos perfis default 
    ''' nesta routina que é invocada depois de completos os dados que resultam do dc default os acesso
    ''' guardados que NÃO se enquadram em IgnoreMenu são considerados e o que esta no perfil default 
    ''' (com o uso para o perfil do acesso correspondente mais conservador ) e no final eliminados todos os menus para 
    ''' o perfil que pertencem à ignoreMenu e que não foram encontrados nestes grupos.
    ''' </summary>
    ''' <param name="Ac"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IgnoreMenu(Ac As DALDTOs.configuracaodeAcesso) As Boolean
        ' Returns True only for Vencimentos/MISI, Vencimentos/IGEFE and Diversos/Municipios. Every
        ' other path sets False.
        Dim bb = True
        Select Case Ac.DescMenuPai
            Case "Vencimentos"
                Select Case Ac.DescSubMenu
                    Case "MISI", "IGEFE"
                        bb = True
                    Case Else
                        bb = False
                End Select
            Case "Diversos"
                Select Case Ac.DescSubMenu
                    Case "Municipios"
                        bb = True
                    Case Else
                        bb = False
                End Select
            Case Else
                bb = False
        End Select
        Return bb
    End Function

    ''' <summary>
    ''' A new profile starts with every right False, SoLeitura included, so it has no access to any
    ''' menu.
    ''' </summary>
    Public Function AddNovoPerfilALista(nomeperfil As String, acessosPorDefeito As List(Of DALDTOs.configuracaodeAcesso)) As List(Of DALDTOs.configuracaodeAcesso) Implements IBDConAcessoMenus.AddNovoPerfilALista
        Dim resultado As New List(Of DALDTOs.configuracaodeAcesso)
        Dim novaLista As List(Of DALDTOs.configuracaodeAcesso) = acessosPorDefeito.Select(Function(x) New DALDTOs.configuracaodeAcesso(x.IdSubMenu, x.DescSubMenu, x.FkMenuPai, x.DescMenuPai, "", x.PCriar, x.PEditar, x.PApagar, x.SoLeitura, x.CodigoMenuSub)).ToList()
        For Each Ac In novaLista
            Ac.NomePerfil = nomeperfil
            Ac.PCriar = False
            Ac.PEditar = False
            Ac.PApagar = False
            Ac.SoLeitura = False
        Next
        resultado.AddRange(novaLista)
        Return resultado
    End Function
    ''' <summary>
    ''' funcao que recebe uma lista de acessos por defeito de menus com todos os acessos ao máximo e os corta segundo o perfil e menu
    ''' </summary>
    ''' <param name="ac"></param>
    ''' <param name="nomeperfil"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CorteAcessosDefault(ac As DALDTOs.configuracaodeAcesso, nomeperfil As String) As DALDTOs.configuracaodeAcesso
        Dim ac1 As DALDTOs.configuracaodeAcesso = ac
        ' These three profile names are compared upper-cased, so any casing matches. The names in
        ' the CortaMenus helpers must match exactly.
        If UCase(nomeperfil) = "CONSULTA" Then
            If ac1.DescMenuPai = "Diversos" Then
                ac1 = Me.RetiraAcessoCompleto(ac1)
            Else
                ac1 = Me.ColocaSoLeitura(ac1)
            End If
        ElseIf {"DOCENTE", "NÃO DOCENTE"}.Contains(UCase(nomeperfil)) Then
            ' AndAlso binds tighter than OrElse, so this reads as (Diversos and Utilizadores) or
            ' any Pessoal menu.
            If ac1.DescMenuPai = "Diversos" AndAlso ac1.DescSubMenu = "Utilizadores" OrElse ac1.DescMenuPai = "Pessoal" Then
                ac1 = Me.ColocaSoLeitura(ac1)
            Else
                ac1 = Me.RetiraAcessoCompleto(ac1)
            End If
        Else
            ' Menus under any other parent, and all Pessoal menus, keep the default rights
            ' unchanged.
            Select Case ac1.DescMenuPai
                Case "Pessoal"
                    ac1 = Me.CortaMenusPessoalDefault(ac1, nomeperfil)
                Case "Vencimentos"
                    ac1 = Me.CortaMenusVencimentosDefault(ac1, nomeperfil)
                Case "Gestao"
                    ac1 = Me.CortaMenusGestaoDefault(ac1, nomeperfil)
                Case "Diversos"
                    ac1 = Me.CortaMenusDiversosDefault(ac1, nomeperfil)
            End Select
        End If
        Return ac1
    End Function

    Private Function CortaMenusPessoalDefault(ac As DALDTOs.configuracaodeAcesso, nomeperfil As String) As DALDTOs.configuracaodeAcesso
        Return ac
    End Function

    Private Function CortaMenusVencimentosDefault(ac As DALDTOs.configuracaodeAcesso, nomeperfil As String) As DALDTOs.configuracaodeAcesso
        Dim ac1 As DALDTOs.configuracaodeAcesso = ac
        Dim bb As Boolean = True
        ' bb is True, so this is just Not Contains. For example, a "Secretaria" profile loses
        ' every Vencimentos right.
        If bb = Not {"Supervisor", "Administrador", "Consulta"}.Contains(nomeperfil) Then
            ac1 = Me.RetiraAcessoCompleto(ac1)
        ElseIf bb = ({"Consulta"}.Contains(nomeperfil) AndAlso {"MISI"}.Contains(ac1.DescSubMenu)) Then
            ac1 = Me.RetiraAcessoCompleto(ac1)
        End If
        Return ac1
    End Function


    Private Function CortaMenusGestaoDefault(ac As DALDTOs.configuracaodeAcesso, nomeperfil As String) As DALDTOs.configuracaodeAcesso
        Dim ac1 As DALDTOs.configuracaodeAcesso = ac
        Dim bb As Boolean = True
        If bb = Not {"Supervisor", "Administrador"}.Contains(nomeperfil) Then
            ac1 = Me.RetiraAcessoCompleto(ac1)
        End If
        Return ac1
    End Function

    Private Function CortaMenusDiversosDefault(ac As DALDTOs.configuracaodeAcesso, nomeperfil As String) As DALDTOs.configuracaodeAcesso
        Dim ac1 As DALDTOs.configuracaodeAcesso = ac
        Dim bb As Boolean = True
        If bb = {"Consulta"}.Contains(nomeperfil) Then
            ac1 = Me.RetiraAcessoCompleto(ac1)
        ElseIf bb = (Not {"Supervisor"}.Contains(nomeperfil) AndAlso {"Tabelas", "Escola", "Configurações", "Fotos", "Auxílios"}.Contains(ac1.DescSubMenu)) Then
            ac1 = Me.RetiraAcessoCompleto(ac1)
        End If
        Return ac1
    End Function

    ''' <summary>
    ''' Changes the entry in place and returns the same object.
    ''' </summary>
    Private Function RetiraAcessoCompleto(ac As DALDTOs.configuracaodeAcesso) As DALDTOs.configuracaodeAcesso
        ac.PApagar = False
        ac.PCriar = False
        ac.PEditar = False
        ac.SoLeitura = False
        Return ac
    End Function

    Private Function ColocaSoLeitura(ac As DALDTOs.configuracaodeAcesso) As DALDTOs.configuracaodeAcesso
        ac.PApagar = False
        ac.PCriar = False
        ac.PEditar = False
        ac.SoLeitura = True
        Return ac
    End Function
End Class
End Namespace
