' Holds a record's data about its source entity, in nested section models that are each created
' when the record is. The alteration section formats the end date of the previous entity and
' reports a reason only when that date is present. The category section holds two pay values and
' picks one of them by CodigoME. GetRemuneracaoBaseCategoria formats the value
' GetValorRemuneracaoBaseCategoria picks.
Imports TalroZo.SIOEService
Imports MilaLia.Core.Extensions.Collections

Public Class EntidadeOrigemModel
    Property DadosGerais As New DadosGeraisModel
    Property AlteracaoEntidadeOrigem As New AlteracaoEntidadeOrigemModel
    Property SituacaoOrigem As New SituacaoOrigemModel
    Property CategoriaProfissional As New CategoriaProfissionalModel
    Property AntiguidadeCarreira As New AntiguidadeCarreiraModel

#Region " Classes Auxiliares "

    Public Class DadosGeraisModel
        Property CodigoSIOEEntidadeOrigem As String

    End Class

    Public Class AlteracaoEntidadeOrigemModel
        Property DataFimEntidadeOrigemAnterior As Date?
        Property IdMotivoAlteracaoEntidadeOrigem As Integer

        Public Function GetDataFimEntidadeOrigemAnterior() As String
            Return ToDataCompletaStr(DataFimEntidadeOrigemAnterior)
        End Function

        Public Function GetMotivoAlteracaoEntidadeOrigem() As String
            ' The reason is shown only together with an end date, so the id alone never produces
            ' text.
            If Not DataFimEntidadeOrigemAnterior.HasValue Then Return ""
            Return IdDescricao.GetDescricaoById(MotivoAlteracaoEntidadeOrigem.GetAll, IdMotivoAlteracaoEntidadeOrigem)
        End Function

    End Class

    Public Class SituacaoOrigemModel
        Property DataInicioSituacao As String
        Property SituacaoProfissao As String
        Property TipoContratoModalidadeVinculo As String
    End Class

    Public Class CategoriaProfissionalModel
        Property DataInicioCategoriaProfissional As String
        Property TipoCargoCarreira As String
        Property CargoCarreira As String
        Property CategoriaProfissional As String
        Property RemuneracaoTransitoria As Double?
        Property RemuneracaoBaseCategoria As Double?
        Property CodigoME As Integer?

        ''' <summary>
        ''' Returns an empty string when the chosen pay has no value; otherwise Double.ToString uses
        ''' the current culture, so 1234.5 may come out as "1234,5".
        ''' </summary>
        Public Function GetRemuneracaoBaseCategoria() As String
            Dim valor = GetValorRemuneracaoBaseCategoria()
            If valor.HasValue = False Then Return ""
            Return valor.ToString
        End Function

        Public Function GetValorRemuneracaoBaseCategoria() As Double?

            ' CodigoME in this list of eleven codes, such as -9280, selects
            ' RemuneracaoTransitoria; any other code, such as 100, selects
            ' RemuneracaoBaseCategoria.
            If CodigoME.IsIn(-9300, -9290, -9280, -9270, -9260, -9250,
                             -9650, -9660, -9670, -9680, -9690) Then
                Return RemuneracaoTransitoria
            Else
                Return RemuneracaoBaseCategoria
            End If
        End Function

    End Class

    Public Class AntiguidadeCarreiraModel
        Property Anos As String
        Property Meses As String
        Property DataAtualizacaoAntiguidade As String
    End Class

#End Region

End Class
