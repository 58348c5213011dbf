' A questionnaire with an answer window, anonymity flag, target audience and class list, plus
' extension functions that decide from calendar dates whether it can be answered or viewed. Both
' checks drop the time of day on every date they compare.
Imports InovarDal.QuestionariosCommonObjects
Imports MilaLia.Core.Extensions

Public Class QGeneris
    Inherits QQuestionario
    Public Property Inicio As Date
    Public Property Termo As Date
    Public Property Anonimo As Boolean
    Public Property PublicoAlvo As QGenerisEnum.PublicAlvo
    Public Property Turmas As List(Of PublicoAlvo.Turma)
End Class

Public Module QGenerisExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function IsDisponivelParaResposta(source As QGeneris) As Boolean
        ' Checks against the current local clock.
        Return IsDisponivelParaResposta(source, Date.Now)
    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Function IsDisponivelParaResposta(source As QGeneris, data As Date) As Boolean
        ' Inicio and Termo are cut to their dates, so an hour set on Termo does not close the
        ' window earlier that day.
        Return data.Date.IsBetween(source.Inicio.Date, source.Termo.Date)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsDisponivelParaVisualizacao(source As QGeneris, data As Date) As Boolean
        ' Termo is ignored, so viewing stays open after answering closes.
        Return source.Inicio.Date <= data.Date
    End Function
End Module
