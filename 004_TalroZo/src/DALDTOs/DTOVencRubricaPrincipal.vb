Namespace DALDTOs
''' <summary>
''' The principal rubric of a payslip (base pay): the stored base record, the value to process, the
''' month's absence kinds that reduce it, and its retroactive months with their totals.
''' </summary>
Public Class DTOVencRubricaPrincipal

    Public Property PK_VencimentoBase As Integer
    Public Property FK_Vencimento As Integer
    Public Property Valor_Processar As Double
    Public Property Vencimento_Base As Double
    Public Property Total_TipoFaltas As Double
    Public Property Total_Retroactivos As Double
    Public Property Total_DiferencaIRS As Double
    Public Property Tabela_TipoFaltas As List(Of DTOVencBaseTipoFalta)
    Public Property Tabela_Retroactivos As List(Of DTOVencBaseRetroactivo)
    Public Property _LRetroativosAltPosRemun As List(Of DTOVencBaseRetroativoAltPosRemun)
    Public Property _LRetroativosAltPosRemunAA As List(Of DTOVencBaseRetroativoAltPosRemun)
    Public Property _LRetroativosVencBaseAA As List(Of DTOVencBaseRetroativoAltPosRemun)
    ''' <summary>The pay of the changes the law imposes (taken off the standard timetable's pay).</summary>
    Public Property Alteracoes_Obrigatorias As Double
    ''' <summary>The pay the person has under other funding sources, counted for the IRS and the cut.</summary>
    Public Property Rendimentos_OutraEscola As Double
    ''' <summary>The year and month from which the back pay of a change of pay position runs.</summary>
    Public Property _AnoInicioRetroativoAltPosRemun As Integer
    Public Property _MesInicioRetroativoAltPosRemun As Integer

End Class

''' <summary>
''' One kind of absence (by type) that reduces a payslip's base pay: days, lesson times, value, and the
''' absences behind it.
''' </summary>
Public Class DTOVencBaseTipoFalta

    Public Property PK_VencBaseTipoFalta As Integer
    Public Property FK_VencimentoBase As Integer
    Public Property Tipo_Falta As Integer
    Public Property Nome_TipoFalta As String
    Public Property Numero_Dias As Double
    Public Property Numero_Tempos As Double
    Public Property Valor_Falta As Double
    Public Property Valor_Alteracoes As Double
    Public Property ListaFaltas_Justificadas As List(Of DTOVencimentoFaltasDescontar)
    Public Property _ListaFaltasDescontarMeses31 As List(Of DTOVencimentoFaltasDescontar)
    Public Property ListaFaltas_Greve As List(Of DTOVencimentoFaltasDescontar)
    Public Property ListaFaltas_Injustificadas As List(Of DTOVencimentoFaltasDescontar)

End Class

''' <summary>
''' One retroactive month of the base pay: what was paid and what is due (months, days, index and
''' timetable changes, pay-position change), the IRS already withheld and still to withhold.
''' </summary>
Public Class DTOVencBaseRetroactivo

    Public Property PK_VencBaseRetroactivo As Integer
    Public Property FK_VencimentoBase As Integer
    Public Property Mes_Retroactivo As Integer
    Public Property Vencimento_Mes As Double
    Public Property Sinal_Positivo As Boolean
    Public Property Valor_Fixo As Double
    Public Property Previsto_Meses As Double
    Public Property Previsto_Dias As Double
    Public Property Previsto_Total As Double
    Public Property Indice_Anterior As Double
    Public Property Valor_IndiceAnterior As Double
    Public Property Indice_Actual As Double
    Public Property Valor_IndiceActual As Double
    Public Property Diferenca_Indices As Double
    Public Property Meses_Retroactivo As Integer
    Public Property Data_Meses As String
    Public Property Valor_Meses As Double
    Public Property Dias_Retroactivo As Double
    Public Property Data_Dias As String
    Public Property Valor_Dias As Double
    Public Property Horas_Anteriores As Double
    Public Property Horario_Anterior As String
    Public Property Valor_HorasAnterior As Double
    Public Property Horas_Actuais As Double
    Public Property Horario_Actual As String
    Public Property Valor_HorasActual As Double
    Public Property Dias_Horario As Double
    Public Property Data_Horario As String
    Public Property Diferenca_Horario As String
    Public Property Total_AlteracaoHorario As Double
    Public Property Total_RetroactivoMes As Double
    Public Property IRS_Descontado As Double
    Public Property IRS_ADescontar As Double
    Public Property IRS_Diferenca As Double
    Public Property _ValorAltPosicRemuneratoria As Double
    Public Property _TaxaIRSAplicadaRetroativo As Double

    ''' <summary>The month the back pay is for (Mes_Retroactivo, under the name the retroactive-IRS code reads).</summary>
    Public ReadOnly Property Mes As Integer
        Get
            Return Mes_Retroactivo
        End Get
    End Property

End Class

End Namespace
