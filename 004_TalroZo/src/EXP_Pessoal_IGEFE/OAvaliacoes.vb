' Nested data holders. The top container lists records, each record holds its own container, and
' that container lists entries that pair a nullable integer with a date string. To build a full
' tree, create the innermost list first, wrap it, pass it to each record, then wrap the records'
' list.
Namespace EXP_Pessoal_IGEFE
Public Class OAvaliacao

    Property dt_avl As String

    Property mencao As String

    Property vl_classificacao_avl As Double

    Property vl_escalao_avl As Integer

    Property dt_plano_frm As String

    ''' <summary>
    ''' May be Nothing, and its inner list may also be Nothing, so readers must check both levels
    ''' before iterating.
    ''' </summary>
    Property o_mobilizacoes As OMobilizacoes

    Public Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' Parameter and property names match here. Me. selects the property, so without it mencao =
    ''' mencao would assign the parameter to itself.
    ''' </summary>
    Public Sub New(dtavl As String, mencao As String, vlclassificacaoavl As Double, vlescalaoavl As Integer, dtplanofrm As String, omobilizacoes As OMobilizacoes)
        Me.dt_avl = dtavl
        Me.mencao = mencao
        Me.vl_classificacao_avl = vlclassificacaoavl
        Me.vl_escalao_avl = vlescalaoavl
        Me.dt_plano_frm = dtplanofrm
        Me.o_mobilizacoes = omobilizacoes
    End Sub

End Class

Public Class OMobilizacoes
    Property o_mobilizacao As List(Of OMobilizacao)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(omobilizacao As List(Of OMobilizacao))
        o_mobilizacao = omobilizacao
    End Sub

End Class

Public Class OMobilizacao

    ''' <summary>
    ''' Nothing means no value was supplied, which is distinct from 0.
    ''' </summary>
    Property mobiliza_escalao_avl As System.Nullable(Of Integer)

    Property dt_mobiliza_escalao_avl As String

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(mobilizaescalaoavl As System.Nullable(Of Integer), dtmobilizaescalaoavl As String)
        mobiliza_escalao_avl = mobilizaescalaoavl
        dt_mobiliza_escalao_avl = dtmobilizaescalaoavl
    End Sub

End Class

Public Class OAvaliacoes

    Property o_avaliacao As List(Of OAvaliacao)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(oavaliacao As List(Of OAvaliacao))
        o_avaliacao = oavaliacao
    End Sub

End Class
End Namespace
