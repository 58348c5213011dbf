' Picks the extra class data service that matches the given application type, and returns Nothing
' for any AppItem value not listed, so callers must check the result.
Imports MilaLia.Core.Shared
Imports TalroZo.EducacaoFormacaoAdultos

Public Class DadosExtraTurmaFactory


    Public Shared Function GetService(app As AppItem) As IDadosExtraTurmaService
        Select Case app
            Case AppItem.RECORRENTE
                Return New DadosExtraTurmaService
            Case AppItem.PROFISSIONAL
                Return New DadosExtraTurmaProfissionalService
            Case AppItem.EDUCACAO_FORMACAO_ADULTOS
                Return New DadosExtraTurmaEFAService
            Case Else
                Return Nothing
        End Select
    End Function

End Class
