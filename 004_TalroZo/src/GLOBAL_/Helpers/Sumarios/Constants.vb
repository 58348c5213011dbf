' Holds shared summary-validation messages; the helper uses a message's text itself as the key in
' its error map.
Namespace GLOBAL_.Helpers.Sumarios
Public Class Constants

    '--- ERROS
    Public Const NAO_ESCREVEU_SUMARIO As String = "Não escreveu o sumário."
    Public Const TEXTO_SUMARIO_COM_ENTERS As String = "Verifique o texto do sumário."
    Public Const NAO_SELECIONOU_MODULO As String = "Não indicou o módulo."
End Class
End Namespace
