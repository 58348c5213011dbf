' Holds a class's per-student absence list, defaulting to regular teaching and the class director
' context, while the justify variant adds an optional reason id.
Imports MilaLia.Core.Shared

Namespace AppServices.Models


    Public Class FaltasTurma

        Public Property IdTurma As Integer

        Public Property ModalidadeEnsino As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular
        Public Property Aplicacao As MilaLia.Core.Shared.AppItem = AppItem.DiretorTurma
        Public Property Faltas As List(Of AlunoFaltas)

    End Class

    Public Class FaltasTurmaJustificar
        Inherits FaltasTurma


        Public Property IdMotivo As Integer?

    End Class

End Namespace
