Namespace AcessoMenusAlunos

    ''' <summary>
    ''' Access lists are built from two inputs. Per the contract, a user whose state is already
    ''' saved keeps that saved state over the default vector.
    ''' </summary>
    Public Interface IBDConAcessoMenus

        ''' <summary>
        ''' Constroi a lista de utlilizadores e respectivo State dos acessos aos menus
        ''' </summary>
        ''' <param name="dcperfis"></param>
        ''' <param name="acessosPorDefeito">Lista de acessos por defeito da aplicacao MilaLia para preencher o state</param>
        ''' <param name="acessosGuardados">Lista de utilizadores que ja tenham State gravado, para que fiquem com o state da BD e nao do vector</param>
        ''' <returns>A lista de utilizadores
        ''' </returns>
        Function GetUtilizadoresEAcessosMenus_(dcperfis As Dictionary(Of Integer, String),
                                               acessosPorDefeito As List(Of ConfiguracaoDeAcesso),
                                               acessosGuardados As List(Of ConfiguracaoDeAcesso)) _
            As List(Of ConfiguracaoDeAcesso)

        ''' <summary>
        ''' Adiciona um novo perfil ao objecto ConfiguracoesDeAcesso Se for o caso
        ''' </summary>
        ''' <param name="nomeperfil"></param>
        ''' <param name="acessosPorDefeito"></param>
        ''' <returns></returns>
        Function AddNovoPerfilALista(nomeperfil As String, acessosPorDefeito As List(Of ConfiguracaoDeAcesso)) As List(Of ConfiguracaoDeAcesso)
        ''' <summary>
        ''' The returned dictionary has the same type as the dcperfis argument of
        ''' GetUtilizadoresEAcessosMenus_.
        ''' </summary>
        Function ConstroiDCPerfis() As Dictionary(Of Integer, String)
    End Interface

End Namespace
