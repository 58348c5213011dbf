' Data holders: a container wraps a list of records. Each record stores twelve strings named with
' fg_, lov_, tx_ and dt_ prefixes. The full constructor copies its arguments in order into the
' matching properties, with no parsing or checks.
Namespace EXP_Pessoal_IGEFE
Public Class OHabilitacao

    ''' <summary>
    ''' Flags here and in fg_req are strings, not Boolean, so whatever marker the caller uses is
    ''' stored as given and must be compared as text.
    ''' </summary>
    Property fg_habilitacao_para_concurso As String

    Property lov_nivel_literario As String

    Property tx_instituicao_ensino As String

    Property tx_curso As String

    Property tx_classificacao_academica As String

    Property dt_conclusao As String

    Property tx_habilitacao As String

    Property fg_req As String

    Property dt_efetivacao As String

    Property lov_instituicao_ensino As String

    Property lov_curso As String

    Property tx_ato_publicacao_dr As String

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' All twelve parameters are String, so the compiler can't catch arguments passed in the wrong
    ''' order. Each must line up with the property it is assigned to below.
    ''' </summary>
    Sub New(fghabilitacaoparaconcurso As String, lovnivelliterario As String, txinstituicaoensino As String, txcurso As String, txclassificacaoacademica As String, dtconclusao As String, txhabilitacao As String, fgreq As String, dtefetivacao As String, lovinstituicaoensino As String, lovcurso As String, txatopublicacaodr As String)
        fg_habilitacao_para_concurso = fghabilitacaoparaconcurso
        lov_nivel_literario = lovnivelliterario
        tx_instituicao_ensino = txinstituicaoensino
        tx_curso = txcurso
        tx_classificacao_academica = txclassificacaoacademica
        dt_conclusao = dtconclusao
        tx_habilitacao = txhabilitacao
        fg_req = fgreq
        dt_efetivacao = dtefetivacao
        lov_instituicao_ensino = lovinstituicaoensino
        lov_curso = lovcurso
        tx_ato_publicacao_dr = txatopublicacaodr
    End Sub

End Class

Public Class OHabilitacoes

    Property o_habilitacao As List(Of OHabilitacao)

    Sub New()
        'Construtor vazio para excepções.
    End Sub

    ''' <summary>
    ''' Keeps the caller's list reference; after the parameterless constructor the property is
    ''' Nothing.
    ''' </summary>
    Sub New(ohabilitacao As List(Of OHabilitacao))
        o_habilitacao = ohabilitacao
    End Sub

End Class
End Namespace
