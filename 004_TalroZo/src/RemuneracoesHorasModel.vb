''' <summary>
''' Holds one record's remuneration and working-hours data, split into nested section models: first
''' paying entity, pay positioning, working-time regime, base pay, reference-month hours, overtime,
''' supplements and allowances, and previous paying entity. The constructor creates every
''' single-valued section, and the two lists start empty through their initialisers, so callers can
''' fill nested properties straight away. Most fields are plain strings. The Get methods turn the
''' few typed or split values into strings, through SIOEService helpers or an empty string when
''' unset.
''' </summary>
Public Class RemuneracoesHorasModel
    Public Property EntidadePagadora1 As EntidadePagadora1Model
    Public Property PosicionamentoRemuneratorio As PosicionamentoRemuneratorioModel
    Public Property RegimeDuracaoTrabalho As RegimeDuracaoTrabalhoModel
    Public Property RemuneracaoBase As RemuneracaoBaseModel
    Public Property HorasMesReferencia As HorasMesReferenciaModel
    Public Property TrabalhoSuplementar As TrabalhoSuplementarModel
    ''' <summary>
    ''' Starts as an empty list from its initialiser, not from the constructor, so entries can be
    ''' added at once.
    ''' </summary>
    Public Property SuplementosOutrosAbonos As New List(Of SuplementosOutrosAbonosModel)
    Public Property EntidadePagadora2 As EntidadePagadora2Model

    Public Class EntidadePagadora1Model
        Public Property CodigoSIOE As String
    End Class

    Public Class PosicionamentoRemuneratorioModel
        ''' <summary>
        ''' Nullable, so an unknown date stays unset; the Get method passes it as is to
        ''' SIOEService.ToMesAnoStr, which decides how Nothing is rendered.
        ''' </summary>
        Public Property DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio As Date?
        Public Property AnoUltimaAvaliacao As String
        Public Property AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos As String
        Public Property NumeroPontosDesdeUltimaProgressaoPromocaoAvaliacaoAnoReferencia As String

        Public Function GetDataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio() As String
            Return SIOEService.ToMesAnoStr(DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio)
        End Function
    End Class

    Public Class RegimeDuracaoTrabalhoModel
        Public Property RegimeDuracaoTrabalho As String
        Public Property PeriodoNormalTrabalhoSemanal As String
        Public Property DuracaoTempoTrabalho As String
        Public Property OrganizacaoTempoTrabalho As String
    End Class

    Public Class RemuneracaoBaseModel
        Public Property NivelRemuneratorio As String
        Public Property Posicao As String

        Public Property Escalao As String
        Public Property Indice As String
        ''' <summary>
        ''' Nullable so that "not given" differs from zero. The Get methods return "" when unset and
        ''' otherwise Double.ToString with the current culture, so 1234.5 may come out as "1234,5"
        ''' under a Portuguese culture.
        ''' </summary>
        Public Property RemuneracaoBaseDevida As Double?
        Public Property RemuneracaoBaseEfetivamentePaga As Double?
        Public Property MotivoRemuneracaPagaInferiorDevida As New List(Of MotivoRemuneracaPagaInferiorDevidaModel)

        Public Function GetRemuneracaoBaseDevida() As String
            Return If(RemuneracaoBaseDevida.HasValue, RemuneracaoBaseDevida.ToString, "")
        End Function

        Public Function GetRemuneracaoBaseEfetivamentePaga() As String
            Return If(RemuneracaoBaseEfetivamentePaga.HasValue, RemuneracaoBaseEfetivamentePaga.ToString, "")
        End Function
    End Class

    Public Class HorasMesReferenciaModel
        Public Property NumeroHorasNormaisRemuneradas As String
        Public Property NumeroHorasEfetivamenteTrabalhadas As String
    End Class

    Public Class TrabalhoSuplementarModel
        Public Property RemuneracaoReferenteHorasSuplementares As String
        Public Property NumeroHorasSuplementares As String
    End Class

    Public Class MotivoRemuneracaPagaInferiorDevidaModel
        Public Property NIF As String
        Public Property Motivo As String
        Public Property SiglaNacionalidade As String

        ''' <summary>
        ''' Both NIF-bearing models send the number and SiglaNacionalidade together to
        ''' SIOEService.GetNIF, so a change to how they combine happens there.
        ''' </summary>
        Public Function GetNIF() As String
            Return SIOEService.GetNIF(NIF, SiglaNacionalidade)
        End Function
    End Class

    Public Class SuplementosOutrosAbonosModel
        Public Property NIF As String
        Public Property TipoSuplementoAbono As String
        Public Property CaraterRegular As String
        Public Property ValorSuplementoAbono As String
        Public Property SiglaNacionalidade As String
        Public Function GetNIF() As String
            Return SIOEService.GetNIF(NIF, SiglaNacionalidade)
        End Function
    End Class

    Public Class EntidadePagadora2Model
        Public Property EntidadePagadoraAnterior As String
        ''' <summary>
        ''' Kept as a raw string, unlike the positioning date, so no formatting is applied to it.
        ''' </summary>
        Public Property DataInicio As String
        Public Property MotivoEntradaEntidade As String
    End Class

    ''' <summary>
    ''' Each single-valued section is created here so that code such as RemuneracaoBase.Posicao = x
    ''' works on a new instance; dropping a line leaves that section Nothing and its first access
    ''' throws.
    ''' </summary>
    Public Sub New()
        Me.EntidadePagadora1 = New EntidadePagadora1Model
        Me.PosicionamentoRemuneratorio = New PosicionamentoRemuneratorioModel
        Me.RegimeDuracaoTrabalho = New RegimeDuracaoTrabalhoModel
        Me.RemuneracaoBase = New RemuneracaoBaseModel
        Me.HorasMesReferencia = New HorasMesReferenciaModel
        Me.TrabalhoSuplementar = New TrabalhoSuplementarModel
        Me.EntidadePagadora2 = New EntidadePagadora2Model
    End Sub
End Class
