' Declares Status for import records, PorImportar 0 through Erro 4, and SortBy for printing,
' Processo 0, Ordem 1, Nome 2.
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA
Imports i9.Services

Namespace EnsinoBasico.Importacao.QUALATIA.Identificacao
	Public Enum Status
		PorImportar

		NaoImportado

		Importado

		AlunoJaExiste

		Erro
    End Enum
End Namespace

Namespace EnsinoBasico.Impressao

    Public Enum SortBy
        Processo
        Ordem
        Nome
    End Enum

End Namespace
