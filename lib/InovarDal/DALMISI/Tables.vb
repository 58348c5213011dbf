Namespace DALMISI
	''' <summary>
	''' Holds the database table names of this data layer as shared strings, so callers can refer to
	''' a table without repeating its literal name.
	''' </summary>
	Public Module DALMISISharedTables
	Public Structure Tables
		''' <summary>
		''' Present because Visual Basic requires every structure to have at least one instance
		''' member.
		''' </summary>
		Public x As Integer
		Public Shared Agrupamentos_Misi As String = "Agrupamentos_MISI"
		''' <summary>
		''' Several field names drop the database prefix. For example, AreaFormacao maps to
		''' "C_AreaFormacao" and SituacaoMatricula to "D_SituacaoMatricula".
		''' </summary>
		Public Shared AreaFormacao As String = "C_AreaFormacao"
		Public Shared GrupoOpcaoDisciplinar As String = "C_GrupoOpcaoDisciplinar"
		Public Shared NivelEnsino As String = "C_NivelEnsino"
		Public Shared TipoAvaliacao As String = "C_TipoAvaliacao"
		Public Shared ClasseProfissao_Misi As String = "ClasseProfissao_MISI"
		Public Shared Concelhos_Misi As String = "Concelhos_MISI"
		Public Shared Cursos_Ufcd As String = "Cursos_UFCD"
		Public Shared CursosArtisticos_CodigoMISI As String = "CursosArtisticos_CodigoMISI"
		Public Shared CursosCEF_CodigoMISI As String = "CursosCEF_CodigoMISI"
		Public Shared CursosVoc_CodigoMISI As String = "CursosVoc_CodigoMISI"
		Public Shared ArquivoIdentificacao As String = "D_ArquivoIdentificacao"
		Public Shared DisciplinasMISI As String = "D_DisciplinasMISI"
		Public Shared SistemaSaude As String = "D_SistemaSaude"
		Public Shared SituacaoMatricula As String = "D_SituacaoMatricula"
		Public Shared TipoAbonoFamilium As String = "D_TipoAbonoFamilia"
		''' <summary>
		''' TipoFaltum maps to "D_TipoFalta", the table the TipoFaltum record class wraps.
		''' </summary>
		Public Shared TipoFaltum As String = "D_TipoFalta"
		Public Shared TipologiaEscolaMISI As String = "D_TipologiaEscolaMISI"
		Public Shared TipoTransporte As String = "D_TipoTransporte"
		Public Shared Distritos_Misi As String = "Distritos_MISI"
		Public Shared Escolas_Misi As String = "Escolas_MISI"
		Public Shared EscolasPrivado_Misi As String = "EscolasPrivado_MISI"
		Public Shared FormacaoAcademica_Misi As String = "FormacaoAcademica_MISI"
		Public Shared Freguesias_Misi As String = "Freguesias_MISI"
		Public Shared Nacionalidade_Misi As String = "Nacionalidade_MISI"
		Public Shared Parentesco_Misi As String = "Parentesco_MISI"
		Public Shared Profissao_Misi As String = "Profissao_MISI"
		Public Shared SituacaoEmprego_Misi As String = "SituacaoEmprego_MISI"
		''' <summary>
		''' Must match the name T_Codigos_Postai passes to TableSchema.Table and AddSchema. The
		''' field name is singular, while the table name is plural and upper-case.
		''' </summary>
		Public Shared T_Codigos_Postai As String = "T_CODIGOS_POSTAIS"
		Public Shared TipoContratoME_Misi As String = "TipoContratoME_MISI"
	End Structure
	End Module
End Namespace
