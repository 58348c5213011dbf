' Holds one month's balance check: the month number and name, the folha de cofre balance, the
' stored Mapa7A balance, a recalculated Mapa7A balance, and validation notes. The constructor
' writes each property's backing field directly.
Namespace DALDTOsSASE
Public Class DTOValidadorSaldosMapa7A

    Property Numero_Mes As Integer
    Property Nome_Mes As String
    Property Saldo_FolhaCofre As Double
    Property Saldo_Mapa7A As Double
    Property Saldo_Mapa7ARecalculado As Double
    Property Observacoes_Validacao As String

    Public Sub New(ByVal NumeroMes As Integer, ByVal NomeMes As String, ByVal SaldoFolhaCofre As Double, ByVal SaldoMapa7A As Double, ByVal SaldoMapa7ARecalculado As Double, ByVal ObservacoesValidacao As String)

        _Numero_Mes = NumeroMes
        _Nome_Mes = NomeMes
        _Saldo_FolhaCofre = SaldoFolhaCofre
        _Saldo_Mapa7A = SaldoMapa7A
        _Saldo_Mapa7ARecalculado = SaldoMapa7ARecalculado
        _Observacoes_Validacao = ObservacoesValidacao

    End Sub

End Class
End Namespace
