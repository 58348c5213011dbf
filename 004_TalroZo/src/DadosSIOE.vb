''' <summary>
''' Holds one person's record, keyed by IdPessoal, as four sub-models that the constructor creates
''' up front so callers can reach them without null checks. TemInformacaoEmFalta marks the record
''' when the contract type is blank.
''' </summary>
Public Class DadosSIOE
    Public Property IdPessoal As Integer
    Public Property Trabalhador As TrabalhadorModel
    Public Property EntidadeOrigem As EntidadeOrigemModel
    Public Property EntidadeExercicioFuncoes As EntidadeExercicioFuncoesModel
    Public Property RemuneracoesHoras As RemuneracoesHorasModel


    Public Function TemInformacaoEmFalta() As Boolean
        ' Null, empty or whitespace-only text all count as missing.
        Return String.IsNullOrWhiteSpace(EntidadeOrigem.SituacaoOrigem.TipoContratoModalidadeVinculo)
    End Function

    Public Function GetCellsBackgroundColor() As Int16
        Select Case True

            ' With no other cases, this always returns 64.
            Case Else : Return 64
        End Select
    End Function

    Sub New()
        Trabalhador = New TrabalhadorModel
        EntidadeOrigem = New EntidadeOrigemModel
        EntidadeExercicioFuncoes = New EntidadeExercicioFuncoesModel
        RemuneracoesHoras = New RemuneracoesHorasModel
    End Sub
End Class
