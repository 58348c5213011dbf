' Holds one person's payroll totals as a plain data object; the constructor copies each argument
' into its same-named property with no checks or calculation.
Namespace Pessoal

    Public Class DTOPessoalAuxiliosVencimentoSet2014
        ''' <summary>
        ''' Properties default to Public and are writable, so any value can change after
        ''' construction.
        ''' </summary>
        Property _FKPessoal As Integer
        Property _NumeroProcesso As Integer
        Property _Nome As String
        Property _FF As Integer

        ''' <summary>
        ''' Each total sits beside a separate retroactive value; nothing here adds the two together.
        ''' </summary>
        Property _TotalVencimento As Double
        Property _TotalVencimentoRetroativo As Double

        Property _TotalDoenca As Double
        Property _TotalDoencaRetroativo As Double

        Property _TotalSFN As Double
        Property _TotalSFNRetroativo As Double

        Property _TotalSuplementos As Double
        Property _TotalSuplementosRetroativo As Double

        Property _TotalGratificacao As Double
        Property _TotalGratificacaoRetroativo As Double

        ''' <summary>
        ''' Set only from the constructor argument; this class never reads it.
        ''' </summary>
        Property _JaAplicouRetroativos As Boolean

        ''' <summary>
        ''' Parameters follow the property order, each total before its retroactive value, so
        ''' swapping two Double arguments still compiles.
        ''' </summary>
        Sub New(FKPessoal As Integer, NumeroProcesso As Integer, Nome As String, FF As Integer, TotalVencimento As Double, TotalVencimentoRetroativo As Double, TotalDoenca As Double, TotalDoencaRetroativo As Double, TotalSFN As Double, TotalSFNRetroativo As Double, TotalSuplementos As Double, TotalSuplementosRetroativo As Double, TotalGratificacao As Double, TotalGratificacaoRetroativo As Double, JaAplicouRetroativos As Boolean)
            _FKPessoal = FKPessoal
            _NumeroProcesso = NumeroProcesso
            _Nome = Nome
            _FF = FF

            _TotalVencimento = TotalVencimento
            _TotalVencimentoRetroativo = TotalVencimentoRetroativo

            _TotalDoenca = TotalDoenca
            _TotalDoencaRetroativo = TotalDoencaRetroativo

            _TotalSFN = TotalSFN
            _TotalSFNRetroativo = TotalSFNRetroativo

            _TotalSuplementos = TotalSuplementos
            _TotalSuplementosRetroativo = TotalSuplementosRetroativo

            _TotalGratificacao = TotalGratificacao
            _TotalGratificacaoRetroativo = TotalGratificacaoRetroativo

            _JaAplicouRetroativos = JaAplicouRetroativos

        End Sub
    End Class
End Namespace
