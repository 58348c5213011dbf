Namespace DALDTOsSASE
''' <summary>
''' An economic year of the social services: its year, whether it is the active one, its opening balances
''' (deposit, cash, total, debit, credit), the opening balance of each sector, and its quarters and months.
''' </summary>
Public Class DTOAnoEconomico

    Public Sub New(ByVal pkAnoEconomico As Integer, ByVal anoEconomico As Integer, ByVal anoActivo As Boolean, ByVal saldoInicialDeposito As Double,
                   ByVal saldoInicialNumerario As Double, ByVal saldoInicialTotal As Double, ByVal saldoInicialSectores As List(Of DTOAnoEconomicoSaldoInicial),
                   ByVal anoTrimestres As List(Of DTOAnoEconomicoTrimestre), ByVal anoMeses As List(Of DTOAnoEconomicoMes),
                   ByVal saldoInicialDebito As Double, ByVal saldoInicialCredito As Double)
        PK_AnoEconomico = pkAnoEconomico
        Ano_Economico = anoEconomico
        Ano_Activo = anoActivo
        SaldoInicial_Deposito = saldoInicialDeposito
        SaldoInicial_Numerario = saldoInicialNumerario
        SaldoInicial_Total = saldoInicialTotal
        SaldoInicial_Sectores = saldoInicialSectores
        Ano_Trimestres = anoTrimestres
        Ano_Meses = anoMeses
        SaldoInicial_Debito = saldoInicialDebito
        SaldoInicial_Credito = saldoInicialCredito
    End Sub

    Property PK_AnoEconomico As Integer
    Property Ano_Economico As Integer
    Property Ano_Activo As Boolean
    Property SaldoInicial_Deposito As Double
    Property SaldoInicial_Numerario As Double
    Property SaldoInicial_Total As Double
    Property SaldoInicial_Sectores As List(Of DTOAnoEconomicoSaldoInicial)
    Property Ano_Trimestres As List(Of DTOAnoEconomicoTrimestre)
    Property Ano_Meses As List(Of DTOAnoEconomicoMes)
    Property SaldoInicial_Debito As Double
    Property SaldoInicial_Credito As Double

End Class

''' <summary>
''' The opening balance of one sector in an economic year.
''' </summary>
Public Class DTOAnoEconomicoSaldoInicial

    Public Sub New(ByVal pkAnoEconomicoSaldoInicial As Integer, ByVal fkSector As Integer, ByVal descricaoSector As String, ByVal tipoSector As String, ByVal valorSaldoInicial As Double)
        PK_AnoEconomicoSaldoInicial = pkAnoEconomicoSaldoInicial
        FK_Sector = fkSector
        Descricao_Sector = descricaoSector
        Tipo_Sector = tipoSector
        Valor_SaldoInicial = valorSaldoInicial
    End Sub

    Property PK_AnoEconomicoSaldoInicial As Integer
    Property FK_Sector As Integer
    Property Descricao_Sector As String
    Property Tipo_Sector As String
    Property Valor_SaldoInicial As Double

End Class

''' <summary>
''' A quarter of an economic year; Trimestre is its number (1 to 4), which picks its months.
''' </summary>
Public Class DTOAnoEconomicoTrimestre

    Public Sub New(ByVal pkAnoEconomicoTrimestre As Integer, ByVal fkTrimestre As Integer, ByVal descricaoTrimestre As String, ByVal trimestreActivo As Boolean,
                   ByVal trimestreBloqueado As Boolean, ByVal trimestre As Integer)
        PK_AnoEconomicoTrimestre = pkAnoEconomicoTrimestre
        FK_Trimestre = fkTrimestre
        Descricao_Trimestre = descricaoTrimestre
        Trimestre_Activo = trimestreActivo
        Trimestre_Bloqueado = trimestreBloqueado
        Me.Trimestre = trimestre
    End Sub

    Property PK_AnoEconomicoTrimestre As Integer
    Property FK_Trimestre As Integer
    Property Descricao_Trimestre As String
    Property Trimestre_Activo As Boolean
    Property Trimestre_Bloqueado As Boolean
    Property Trimestre As Integer

End Class

''' <summary>
''' A month of an economic year (1 to 12), its name, and whether it is closed.
''' </summary>
Public Class DTOAnoEconomicoMes

    Public Sub New(ByVal pkAnoEconomicoMes As Integer, ByVal numeroMes As Integer, ByVal nomeMes As String, ByVal mesBloqueado As Boolean)
        PK_AnoEconomicoMes = pkAnoEconomicoMes
        Numero_Mes = numeroMes
        Nome_Mes = nomeMes
        Mes_Bloqueado = mesBloqueado
    End Sub

    Property PK_AnoEconomicoMes As Integer
    Property Numero_Mes As Integer
    Property Nome_Mes As String
    Property Mes_Bloqueado As Boolean

End Class
End Namespace
