' Carries one Estagio row with its key, FK_TipoEstagio and the matching TipoEstagioNome, plus text
' for Designacao, Classificacao, Conclusao, Data_DR and Entidade, all set by the eight-argument
' constructor.
Namespace DALDTOs

    Public Class DTOEstagiosPessoal

#Region "Propriedades"

        Public Property PK_PessoalEstagio() As Integer

        Public Property FK_TipoEstagio() As Integer

        ''' <summary>
        ''' TipoEstagioNome is stored beside FK_TipoEstagio without any lookup, so the two disagree
        ''' if a caller passes mismatched values.
        ''' </summary>
        Public Property TipoEstagioNome() As String

        Public Property Designacao() As String

        Public Property Classificacao() As String

        ''' <summary>
        ''' Conclusao receives the DataConclusao argument. Like Data_DR, it is a string never parsed
        ''' here, so any date format or empty text is kept.
        ''' </summary>
        Public Property Conclusao() As String

        Public Property Data_DR() As String

        Public Property Entidade() As String

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKPessoaEstagio As Integer, ByVal FKTipoEstagio As Integer, ByVal NomeTipoEstagio As String, ByVal DesignacaoEstagio As String, _
                        ByVal ClassificacaoEstagio As String, ByVal DataConclusao As String, ByVal DataDR As String, ByVal EntidadeEstagio As String)

            PK_PessoalEstagio = PKPessoaEstagio
            FK_TipoEstagio = FKTipoEstagio
            TipoEstagioNome = NomeTipoEstagio
            Designacao = DesignacaoEstagio
            Classificacao = ClassificacaoEstagio
            Conclusao = DataConclusao
            Data_DR = DataDR
            Entidade = EntidadeEstagio

        End Sub

#End Region

    End Class

End Namespace
