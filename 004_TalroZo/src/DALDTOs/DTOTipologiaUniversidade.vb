' Holds one university typology row with a key, an integer type and a description. TipoTipologia
' and NomeTipologia go into Tipo and Descricao, and all three values are required.
Namespace DALDTOs
Public Class DTOTipologiaUniversidade
    Public Property PK_TipologiaUniversidade As Integer
    Public Property Tipo As Integer
    Public Property Descricao As String

    Sub New(PKTipologiaUniversidade As Integer,
               TipoTipologia As Integer,
               NomeTipologia As String
               )
        Me._PK_TipologiaUniversidade = PKTipologiaUniversidade
        Me._Tipo = TipoTipologia
        Me._Descricao = NomeTipologia
    End Sub
End Class
End Namespace
