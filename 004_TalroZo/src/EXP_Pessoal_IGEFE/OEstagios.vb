' Data holders: a container wraps a list of records. Each record stores six strings, two of them
' dates, copied unchanged from its constructor arguments.
Namespace EXP_Pessoal_IGEFE
Public Class OEstagio

    Property lov_tipo_estagio As String

    Property tx_instituicao As String

    Property tx_estagio As String

    Property tx_classificacao As String

    ''' <summary>
    ''' The date strings are not validated. Comparing them as text gives the right order only if
    ''' every value shares one sortable format.
    ''' </summary>
    Property dt_inicio As String

    Property dt_conclusao As String

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(lovtipoestagio As String, txinstituicao As String, txestagio As String, txclassificacao As String, dtinicio As String, dtconclusao As String)
        lov_tipo_estagio = lovtipoestagio
        tx_instituicao = txinstituicao
        tx_estagio = txestagio
        tx_classificacao = txclassificacao
        dt_inicio = dtinicio
        dt_conclusao = dtconclusao
    End Sub

End Class

Public Class OEstagios

    Property o_estagio As List(Of OEstagio)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(oestagio As List(Of OEstagio))
        o_estagio = oestagio
    End Sub

End Class
End Namespace
