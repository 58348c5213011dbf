Imports MilaLia.Core.Shared

Namespace GLOBAL_.ConteudosProgramaticos
    ''' <summary>
    ''' The planned syllabus contents of a subject.
    ''' </summary>
    Partial Public Class PlanificacaoConteudosService
        ''' <summary>
        ''' The application a stored origin code (PlanificacaoConteudos.AplicacaoOrigem) stands for.
        ''' </summary>
        Public Shared Function IntToAppItem(aplicacaoOrigem As Integer) As AppItem
            Return CType(aplicacaoOrigem, AppItem)
        End Function
    End Class
End Namespace
