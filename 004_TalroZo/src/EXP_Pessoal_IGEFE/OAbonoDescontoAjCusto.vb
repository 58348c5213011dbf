' Plain data holders: a container class wraps a list of records, and each record carries a string,
' an integer, a Double and two date strings. Nothing here validates, parses or computes anything;
' each value goes straight from a constructor argument to its property.
Namespace EXP_Pessoal_IGEFE
Public Class OAbonosDescontosAjcusto
    ''' <summary>
    ''' Stays Nothing after the parameterless constructor, so any code that loops over it must check
    ''' or assign it first.
    ''' </summary>
    Property o_abono_desconto_ajcusto As List(Of OAbonoDescontoAjcusto)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' Stores the caller's list reference itself, so later additions or removals in that list show
    ''' here too.
    ''' </summary>
    Sub New(oabonodescontoajcusto As List(Of OAbonoDescontoAjcusto))
        o_abono_desconto_ajcusto = oabonodescontoajcusto
    End Sub

End Class

Public Class OAbonoDescontoAjcusto

    Property lov_abono_desconto As String

    Property cod_cga As Integer

    Property vl_valor As Double

    ''' <summary>
    ''' Dates here and in dt_fim are plain strings; no format is enforced and nothing checks that
    ''' the start comes before the end.
    ''' </summary>
    Property dt_inicio As String

    Property dt_fim As String

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(lovabonodesconto As String, codcga As Integer, vlvalor As Double, dtinicio As String, dtfim As String)
        lov_abono_desconto = lovabonodesconto
        cod_cga = codcga
        vl_valor = vlvalor
        dt_inicio = dtinicio
        dt_fim = dtfim
    End Sub

End Class
End Namespace
