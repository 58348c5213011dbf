Namespace DALDTOs
''' <summary>
''' One allowance line of a payslip: its rubric (code, name, economic classification, kind), whether it
''' is retroactive, and its value before and after the salary reduction.
''' </summary>
Public Class DTOVencimentoAbono

    Public Property PK_VencimentoAbonos As Integer
    Public Property FK_Vencimento As Integer
    Public Property FK_Abono As Integer
    Public Property Codigo_Abono As String
    Public Property Nome_Abono As String
    Public Property Classificacao_Economica As String
    Public Property Tipo_Abono As Integer
    Public Property Abono_Retroactivo As Boolean
    Public Property Valor_AntesReducaoSalarial As Double
    Public Property Valor_Abono As Double
    Public Property _ValorMultiMoeda As Double

    ''' <summary>
    ''' The kinds of rubric (TabelaRubricas.TipoAbono) the payroll code names.
    ''' </summary>
    Public Enum eTipoAbono
        TRIBUTACAO_IRS = 1
        FERIAS = 3
        OutroAbono = 19
        PrestacaoFamiaMonetizacao = 45
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(ByVal PKVencimentoAbonos As Integer, ByVal FKVencimento As Integer, ByVal FKAbono As Integer, ByVal CodigoAbono As String, ByVal NomeAbono As String, ByVal ClassificacaoEconomica As String, ByVal TipoAbono As Integer, ByVal AbonoRetroactivo As Boolean, ByVal ValorAntesReducaoSalarial As Double, ByVal ValorAbono As Double, ByVal ValorMultiMoeda As Double)
        Me.PK_VencimentoAbonos = PKVencimentoAbonos
        Me.FK_Vencimento = FKVencimento
        Me.FK_Abono = FKAbono
        Me.Codigo_Abono = CodigoAbono
        Me.Nome_Abono = NomeAbono
        Me.Classificacao_Economica = ClassificacaoEconomica
        Me.Tipo_Abono = TipoAbono
        Me.Abono_Retroactivo = AbonoRetroactivo
        Me.Valor_AntesReducaoSalarial = ValorAntesReducaoSalarial
        Me.Valor_Abono = ValorAbono
        Me._ValorMultiMoeda = ValorMultiMoeda
    End Sub

End Class

End Namespace
