' Holds one training-action record. The constructor takes all ten values in a fixed order and
' copies each into its matching property, after which the object is a plain mutable carrier. Dates
' stay as the text the caller supplies, so no parsing or format check happens here.
Option Strict On
Namespace DALDTOs
Public Class DTOAccaoFormacaoMISI
    
    Public Property PK_AccaoFormacaoMISI As Integer

    Public Property Tipo_Accao As String

    Public Property Descricao_TipoAccao As String

    ''' <summary>
    ''' Stored exactly as passed. Option Strict On means callers must hand over a String, not a
    ''' Date.
    ''' </summary>
    Public Property Data_Inicio As String

    Public Property Data_Fim As String

    Public Property Designacao_Accao As String

    Public Property Entidade_Accao As String

    Public Property Duracao_Accao As Integer

    Public Property Objectivos_Accao As String

    Public Property Accao_Realizada As Boolean

    Public Sub New(
                PKAccaoFormacaoMISI As Integer, 
                TipoAccao As String,
                DescricaoTipoAccao As String,
                DataInicio As String, 
                DataFim As String, 
                DesignacaoAccao As String, 
                EntidadeAccao As String, 
                DuracaoAccao As Integer,
                ObjectivosAccao As String,
                AccaoRealizada As Boolean 
                )

        Me.PK_AccaoFormacaoMISI = PKAccaoFormacaoMISI
        Me.Tipo_Accao = TipoAccao
        Me.Descricao_TipoAccao = DescricaoTipoAccao
        Me.Data_Inicio = DataInicio
        Me.Data_Fim = DataFim
        Me.Designacao_Accao = DesignacaoAccao
        Me.Entidade_Accao = EntidadeAccao
        Me.Duracao_Accao = DuracaoAccao
        Me.Objectivos_Accao = ObjectivosAccao
        Me.Accao_Realizada = AccaoRealizada
    
    End Sub

End Class 
End Namespace
