' Records one teacher validation error: the program type, the teacher's key and name, a
' description, a TipoErroValidacaoDocente, and a field name with that field's initial and final
' values. Every value comes from the single constructor.
Namespace DALDTOs
Public Class DTOValidacaoMISIDocentes


    Public Property Tipo_Programa As TipoProgramaValidacaoMISI
    Public Property PK_Docente As Integer
    Public Property Nome_Docente As String
    Public Property Descricao_Erro As String
    Public Property Tipo_Erro As TipoErroValidacaoDocente

    Public Property Valor_Inical As String
    Public Property Valor_Final As String
    Public Property NomeCampo_Tabela As String

#Region "Construtor"
    Public Sub New(ByVal TipoPrograma As TipoProgramaValidacaoMISI, ByVal PKDocente As Integer, ByVal NomeDocente As String, ByVal DescricaoErro As String,
                   ByVal TipoErro As TipoErroValidacaoDocente, ByVal ValorInicial As String, ValorFinal As String, NomeCampoTabela As String)
        _Tipo_Programa = TipoPrograma
        _PK_Docente = PKDocente
        _Nome_Docente = NomeDocente
        _Descricao_Erro = DescricaoErro
        _Tipo_Erro = TipoErro

        ' Parameter ValorInicial is stored in Valor_Inical, whose name drops a letter, so readers
        ' must use that spelling.
        _Valor_Inical = ValorInicial
        _Valor_Final = ValorFinal
        _NomeCampo_Tabela = NomeCampoTabela
    End Sub

#End Region

End Class
End Namespace
