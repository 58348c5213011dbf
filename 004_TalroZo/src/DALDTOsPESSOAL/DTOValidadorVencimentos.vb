Namespace DALDTOsPESSOAL
''' <summary>
''' The result of one payroll check: which check, its title, whether it found anything, and the people
''' or pay sheets it found (either list may be Nothing).
''' </summary>
Public Class DTOValidadorVencimentos

    Public Property Tipo_Erro As TipoErroValidacao
    Public Property Descricao_Erro As String
    Public Property Tem_Erro As Boolean
    Public Property Lista_Funcionarios As List(Of DTOValidadorDadosFunc)
    Public Property Lista_FolhasVencimentos As List(Of DALDTOs.DTOFolhaVencimentos)

    Public Sub New(ByVal TipoErro As TipoErroValidacao, ByVal DescricaoErro As String, ByVal TemErro As Boolean, ByVal ListaFuncionarios As List(Of DTOValidadorDadosFunc), ByVal ListaFolhasVencimentos As List(Of DALDTOs.DTOFolhaVencimentos))
        Me.Tipo_Erro = TipoErro
        Me.Descricao_Erro = DescricaoErro
        Me.Tem_Erro = TemErro
        Me.Lista_Funcionarios = ListaFuncionarios
        Me.Lista_FolhasVencimentos = ListaFolhasVencimentos
    End Sub

End Class

End Namespace
