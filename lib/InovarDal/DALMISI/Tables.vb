Namespace DALMISI
	Public Module DALMISISharedTables
	Public Structure Tables
		Public x As Integer
		Public Shared SituacaoMatricula As String = "D_SituacaoMatricula"
		Public Shared TipoFaltum As String = "D_TipoFalta"
		Public Shared TipologiaEscolaMISI As String = "D_TipologiaEscolaMISI"
		Public Shared Agrupamentos_Misi As String = "T_Agrupamentos_Misi"
		Public Shared AreaFormacao As String = "T_AreaFormacao"
		Public Shared ArquivoIdentificacao As String = "T_ArquivoIdentificacao"
		Public Shared ClasseProfissao_Misi As String = "T_ClasseProfissao_Misi"
		Public Shared T_Codigos_Postai As String = "T_CODIGOS_POSTAIS"
		Public Shared Concelhos_Misi As String = "T_Concelhos_Misi"
		Public Shared Cursos_Ufcd As String = "T_Cursos_Ufcd"
		Public Shared CursosArtisticos_CodigoMISI As String = "T_CursosArtisticos_CodigoMISI"
		Public Shared CursosCEF_CodigoMISI As String = "T_CursosCEF_CodigoMISI"
		Public Shared CursosVoc_CodigoMISI As String = "T_CursosVoc_CodigoMISI"
		Public Shared DisciplinasMISI As String = "T_DisciplinasMISI"
		Public Shared Distritos_Misi As String = "T_Distritos_Misi"
		Public Shared Escolas_Misi As String = "T_Escolas_Misi"
		Public Shared EscolasPrivado_Misi As String = "T_EscolasPrivado_Misi"
		Public Shared FormacaoAcademica_Misi As String = "T_FormacaoAcademica_Misi"
		Public Shared Freguesias_Misi As String = "T_Freguesias_Misi"
		Public Shared GrupoOpcaoDisciplinar As String = "T_GrupoOpcaoDisciplinar"
		Public Shared Nacionalidade_Misi As String = "T_Nacionalidade_Misi"
		Public Shared NivelEnsino As String = "T_NivelEnsino"
		Public Shared Parentesco_Misi As String = "T_Parentesco_Misi"
		Public Shared Profissao_Misi As String = "T_Profissao_Misi"
		Public Shared SistemaSaude As String = "T_SistemaSaude"
		Public Shared SituacaoEmprego_Misi As String = "T_SituacaoEmprego_Misi"
		Public Shared TipoAbonoFamilium As String = "T_TipoAbonoFamilia"
		Public Shared TipoAvaliacao As String = "T_TipoAvaliacao"
		Public Shared TipoContratoME_Misi As String = "T_TipoContratoME_Misi"
		Public Shared TipoTransporte As String = "T_TipoTransporte"
	End Structure
	End Module
End Namespace
