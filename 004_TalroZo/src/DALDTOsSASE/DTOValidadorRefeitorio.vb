' Holds one refeitorio validation result: error type, description, a Tem_Erro flag, and an
' ErroGeral map of text keys to amounts. The underscores are part of the public property names.
Namespace DALDTOsSASE
Public Class DTOValidadorRefeitorio

    Public Sub New(ByVal TipoErro As TipoErroValidacaoRefeitorio, ByVal DescricaoErro As String, ByVal TemErro As Boolean, ByVal Errogeral As Dictionary(Of String, Double))

        Me._Tipo_Erro = TipoErro
        Me._Descricao_Erro = DescricaoErro
        Me._Tem_Erro = TemErro
        Me._ErroGeral = Errogeral

    End Sub

    Property _Tipo_Erro As TipoErroValidacaoRefeitorio
    Property _Descricao_Erro As String
    Property _Tem_Erro As Boolean
    Property _ErroGeral As Dictionary(Of String, Double)
End Class
End Namespace
