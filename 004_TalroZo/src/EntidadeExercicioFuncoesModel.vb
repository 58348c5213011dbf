' Holds one record's data, split into nested section models that are each created when the record
' is, so callers can fill any section without a null check. The entry and situation-change
' sections keep raw dates and ids and turn them into display strings on request, using helpers
' from the imported namespaces. The situation-change getters take a year and month and show a
' value only when the stored date falls in the window they derive. GetTipoMudancaSituacao calls
' GetDataMudancaSituacao with the same arguments, so both always agree on whether anything is
' shown.
Imports TalroZo.SIOEService
Imports MilaLia.Core.Extensions

Public Class EntidadeExercicioFuncoesModel
    Property DadosGerais As New DadosGeraisModel
    Property EntradaEntidade As New EntradaEntidadeModel
    Property MudancaSituacao As New MudancaSituacaoModel
    Property TipoVinculo As New TipoVinculoModel
    Property SituacaoProfissional As New SituacaoProfissionalModel
    Property CategoriaProfissional As New CategoriaProfissionalModel

#Region " Classes Auxiliares "

    Public Class DadosGeraisModel
        Property CodigoSIOE As String
        Property CodigoSIOEUnidadeLocal As String

    End Class

    Public Class EntradaEntidadeModel
        Property DataEntradaEntidadeExercicioFuncoes As Date?
        Property IdMotivoEntradaEntidadeExercicioFuncoes As Integer
        Property CodigoSIOEEntidadeExercicioFuncoesAnterior As String

        Public Function GetDataEntradaEntidadeExercicioFuncoes() As String
            Return ToDataCompletaStr(DataEntradaEntidadeExercicioFuncoes)
        End Function

        Public Function GetMotivoEntradaEntidadeExercicioFuncoes() As String
            ' Looks up the description for the stored id in the full list returned by
            ' MotivoEntradaEntidadeExercicioFuncoes.GetAll.
            Return IdDescricao.GetDescricaoById(MotivoEntradaEntidadeExercicioFuncoes.GetAll, IdMotivoEntradaEntidadeExercicioFuncoes)
        End Function

    End Class

    Public Class MudancaSituacaoModel
        Property DataMudancaSituacao As Date?
        Property IdTipoMudancaSituacao As Integer
        Property IsRetroativoEntrada As Boolean

        ''' <summary>
        ''' Retroactive entries check the given month itself, and others check the month before it:
        ''' for mes 3 the window runs from the 1st to the last day of March, or of February when not
        ''' retroactive.
        ''' </summary>
        Public Function GetDataMudancaSituacao(ano As Integer, mes As Integer) As String

            Dim dataInicio As Date
            Dim dataFim As Date

            If IsRetroativoEntrada Then
                dataInicio = New Date(ano, mes, 1)
                dataFim = New Date(ano, mes, Date.DaysInMonth(ano, mes))
            Else
                ' Subtracting a month from the 1st, rather than building the date from mes - 1,
                ' lets mes 1 fall back to December of the previous year.
                dataInicio = New Date(ano, mes, 1).AddMonths(-1)
                dataFim = New Date(ano, mes, 1).AddDays(-1)
            End If

            ' An unset date or one outside the window yields an empty string, so nothing is shown
            ' for that period.
            If DataMudancaSituacao.HasValue = False OrElse DataMudancaSituacao.Value.IsBetween(dataInicio.Date, dataFim.Date) = False Then Return ""
            Return ToDataCompletaStr(DataMudancaSituacao)
        End Function

        Public Function GetTipoMudancaSituacao(ano As Integer, mes As Integer) As String
            If String.IsNullOrWhiteSpace(GetDataMudancaSituacao(ano, mes)) = True Then Return ""
            ' Whenever the date is shown, the type is the fixed ProcedimentoConsursal description.
            Return TipoMudancaSituacao.ProcedimentoConsursal.Descricao
        End Function

    End Class

    Public Class TipoVinculoModel
        Property DataInicioVinculo As String
        Property TipoContratoModalidadeVinculoExercicioFuncoes As String
    End Class

    Public Class SituacaoProfissionalModel
        Property InstrumentoRegulamentacaoColetivaTrabalho As String
        Property AplicabilidadeInstrumentoRegulamentacaoColetivaTrabalho As String
        Property ProfissaoCPP As String
        Property RegimeTeletrabalho As String
    End Class

    Public Class CategoriaProfissionalModel
        Property DataInicio As String
        Property TipoCargoCarreira As String
        Property CargoCarreira As String
        Property CategoriaProfissional As String
    End Class

#End Region

End Class
