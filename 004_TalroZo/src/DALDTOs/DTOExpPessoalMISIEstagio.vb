' Carries one Estagio line with key, code, type, description, classification, completion date and
' Entidade, all strings except the key, set by the seven-argument constructor.
Namespace DALDTOs

    Public Class DTOExpPessoalMISIEstagio

#Region "Propriedades"

        Public Property PK_Estagio() As Integer

        Public Property Codigo_Estagio() As String

        ''' <summary>
        ''' Unlike DTOEstagiosPessoal, which keeps FK_TipoEstagio and a name, this class holds the
        ''' type only as Tipo_Estagio text.
        ''' </summary>
        Public Property Tipo_Estagio() As String

        Public Property Descricao_Estagio() As String

        Public Property Classificacao_Estagio() As String

        ''' <summary>
        ''' DataConclusao_Estagio is a string that is never parsed here, so the date format is
        ''' whatever the caller passes.
        ''' </summary>
        Public Property DataConclusao_Estagio() As String

        Public Property Entidade_Estagio() As String

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKEstagio As Integer, ByVal CodigoEstagio As String, ByVal TipoEstagio As String, ByVal DescricaoEstagio As String, _
                       ByVal ClassificacaoEstagio As String, ByVal DataConclusaoEstagio As String, ByVal EntidadeEstagio As String)

            PK_Estagio = PKEstagio
            Codigo_Estagio = CodigoEstagio
            Tipo_Estagio = TipoEstagio
            Descricao_Estagio = DescricaoEstagio
            Classificacao_Estagio = ClassificacaoEstagio
            DataConclusao_Estagio = DataConclusaoEstagio
            Entidade_Estagio = EntidadeEstagio

        End Sub

#End Region

    End Class

End Namespace
