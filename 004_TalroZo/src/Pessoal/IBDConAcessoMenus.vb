' Contract for menu access per profile: builds the profile dictionary, merges default and saved
' access lists, and adds a new profile from defaults.
Imports TalroZo.DALDTOs

Namespace Pessoal
	Public Interface IBDConAcessoMenus

		Function GetUtilizadoresEAcessosMenus_(dcperfis As Dictionary(Of Integer, String), acessosPorDefeito As List(Of configuracaodeAcesso), acessosguardados As List(Of configuracaodeAcesso)) As List(Of configuracaodeAcesso)

		Function AddNovoPerfilALista(nomeperfil As String, acessosPorDefeito As List(Of configuracaodeAcesso)) As List(Of configuracaodeAcesso)

		Function ConstroiDCPerfis() As Dictionary(Of Integer, String)

	End Interface
End Namespace
