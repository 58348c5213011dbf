' Same member shapes as Pessoal.IBDConAcessoMenus, but configuracaodeAcesso here comes from
' DALDTOsSASE.
Imports TalroZo.DALDTOsSASE


Namespace SASE
	Public Interface IBDConAcessoMenus

		Function GetUtilizadoresEAcessosMenus_(dcperfis As Dictionary(Of Integer, String), acessosPorDefeito As List(Of configuracaodeAcesso), acessosguardados As List(Of configuracaodeAcesso)) As List(Of configuracaodeAcesso)

		Function AddNovoPerfilALista(nomeperfil As String, acessosPorDefeito As List(Of configuracaodeAcesso)) As List(Of configuracaodeAcesso)

		Function ConstroiDCPerfis() As Dictionary(Of Integer, String)

	End Interface
End Namespace
