Imports TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupDistribuicaoRegular

Namespace GLOBAL_.MonitorizacaoSumarios
''' <summary>
''' Informação sobre um docente que dá uma aula. Esta informação é
''' encapsulada pela informação da ofertaProfessor - por enquanto, com a qual é inicializada
''' </summary>
''' <remarks></remarks>
Public Class DocenteAula
    Property IdProfessor As Integer

    Property Info As OfertaProfessorInfo

    ''' <summary>
    ''' A Nothing Info counts as no substitution, so callers treat it as a plain assignment.
    ''' </summary>
    ReadOnly Property IsSubstituicao As Boolean
        Get
            Return Info IsNot Nothing AndAlso Info.Fk_MotivoSubstituicao.HasValue
        End Get
    End Property

    ReadOnly Property Motivo As String
        Get
            ' The reason id as text, or Nothing when this is not a substitution.
            Return If(IsSubstituicao, Info.Fk_MotivoSubstituicao.Value.ToString(), Nothing)
        End Get
    End Property
End Class

End Namespace
