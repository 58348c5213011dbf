' Data holders: a container wraps a list of records. Each record stores four strings and a
' nullable integer, all copied straight from the constructor with no conversion.
Namespace EXP_Pessoal_IGEFE
Public Class OObsAula

    Property dt_obs As String

    Property vl_escalao_obs As String

    Property dispensado_obs As String

    ''' <summary>
    ''' Nullable, so an absent value stays distinct from 0; read HasValue before Value, since Value
    ''' throws when empty.
    ''' </summary>
    Property mobiliza_escalao_obs As System.Nullable(Of Integer)

    Property dt_despacho_obs As String

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(dtobs As String, vlescalaoobs As String, dispensadoobs As String, mobilizaescalaoobs As System.Nullable(Of Integer), dtdespachoobs As String)
        dt_obs = dtobs
        vl_escalao_obs = vlescalaoobs
        dispensado_obs = dispensadoobs
        mobiliza_escalao_obs = mobilizaescalaoobs
        dt_despacho_obs = dtdespachoobs
    End Sub

End Class

Public Class OAulasObservadas

    Property o_obs_aula As List(Of OObsAula)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    Sub New(oobsaula As List(Of OObsAula))
        o_obs_aula = oobsaula
    End Sub

End Class
End Namespace
