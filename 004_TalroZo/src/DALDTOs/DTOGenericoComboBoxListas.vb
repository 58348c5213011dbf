' Pairs an integer table key with its description text; the constructor sets both, and either can
' be changed afterwards.
Namespace DALDTOs
Public Class DTOGenericoComboBoxListas

    Public Property PK_Tabela As Integer
    Public Property Descricao_Valor As String

#Region "Construtor"

    Public Sub New(PKTabela As Integer, DescricaoValor As String)

        _PK_Tabela = PKTabela
        _Descricao_Valor = DescricaoValor

    End Sub

#End Region

End Class
End Namespace
