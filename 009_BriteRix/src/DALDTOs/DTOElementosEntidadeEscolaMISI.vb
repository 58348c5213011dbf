' Pairs an entity element's key with its name. With no parameterless constructor, every instance
' is created with both values.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTOElementosEntidadeEscolaMISI
        Property PK_ElementoEntidade As Integer
        Property Nome_Elemento As String

        Sub New(ByVal PKElementoEntidade As Integer, ByVal NomeElemento As String)
            _PK_ElementoEntidade = PKElementoEntidade
            _Nome_Elemento = NomeElemento
        End Sub
    End Class

End Namespace
