' A container class wraps a list of records. Each record holds three text fields, a start and end
' date kept as strings, three Decimal values, two text flags and an integer. The record's full
' constructor only copies its eleven arguments into properties. It checks nothing between the
' Decimal values or between the dates.
Namespace EXP_Pessoal_IGEFE
Public Class OAccaoFormacao

    Property tx_instituicao As String

    Property tx_formacao As String

    Property tx_classificacao As String

    Property dt_inicio As String

    Property dt_fim As String

    ''' <summary>
    ''' The three Decimal properties keep exact base-10 values and are independent; nothing here
    ''' ties one to another.
    ''' </summary>
    Property vl_num_horas As Decimal

    Property vl_num_horas_trans As Decimal

    ''' <summary>
    ''' Flags are free strings, so any value, including Nothing, is accepted as given.
    ''' </summary>
    Property fg_art_8 As String

    Property fg_art_9 As String

    Property vl_num_horas_a_utz As Decimal

    Property vl_escalao_frm As Integer

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' Argument order matters because neighbours share types. Swapping two Decimal or two String
    ''' arguments compiles cleanly and silently stores values in the wrong properties.
    ''' </summary>
    Sub New(txinstituicao As String , txformacao As String , txclassificacao As String , dtinicio As String , dtfim As String , vlnumhoras As Decimal , vlnumhorastrans As Decimal , fgart8 As String , fgart9 As String , vlnumhorasautz As Decimal , vlescalaofrm As Integer )
        tx_instituicao = txinstituicao
        tx_formacao = txformacao
        tx_classificacao = txclassificacao
        dt_inicio = dtinicio
        dt_fim = dtfim
        vl_num_horas = vlnumhoras
        vl_num_horas_trans = vlnumhorastrans
        fg_art_8 = fgart8
        fg_art_9 = fgart9
        vl_num_horas_a_utz = vlnumhorasautz
        vl_escalao_frm = vlescalaofrm
    End Sub

End Class

Public Class OAccoesFormacao

    Property o_accao_formacao As List(Of OAccaoFormacao)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' Keeps the passed list reference, not a copy; the parameterless constructor leaves the
    ''' property Nothing.
    ''' </summary>
    Sub New(oaccaoformacao As List(Of OAccaoFormacao))
        o_accao_formacao = oaccaoformacao
    End Sub

End Class
End Namespace
