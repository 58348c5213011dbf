' Holds one gratification or supplement type row: a key, a type letter kept as a String, and a
' description. The only constructor requires all three values, so no empty instance can be made.
Namespace DALDTOs
Public Class DTOTipoGratificacaoSuplemento
    Public Property PK_TipoGratificacaoSuplemento As Integer
    Public Property Letra_Tipo As String
    Public Property Descricao_Tipo As String

    Sub New(PKTipoGratificacaoSuplemento As Integer,
               LetraTipo As String,
               DescricaoTipo As String)
        Me._PK_TipoGratificacaoSuplemento = PKTipoGratificacaoSuplemento
        Me._Letra_Tipo = LetraTipo
        Me._Descricao_Tipo = DescricaoTipo
    End Sub
End Class
End Namespace
