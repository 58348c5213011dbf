' Declares four shared, read-only Estado values; DescarregarFicheiro and ProcessarFicheiro share
' the same second argument and differ only in their first.
Namespace DAL
Partial Public Class Estado
    Public Shared ReadOnly DescarregarFicheiro As New Estado("DescarregarFicheiro", "Processamento pendente")
    Public Shared ReadOnly ProcessarFicheiro As New Estado("ProcessarFicheiro", "Processamento pendente")
    Public Shared ReadOnly ErroAoReceber As New Estado("ErroAoReceber", "Erro ao receber")
    Public Shared ReadOnly Recebido As New Estado("Recebido", "Recebido")
End Class
End Namespace
