Namespace DALDTOs
''' <summary>
''' A payslip whose IRS was corrected for September-October 2024: the differences found and what was
''' kept.
''' </summary>
Public Class DTOPessoalCorrIRSSetOut2024

    ''' <summary>
    ''' Every value comes through the constructor below, since there is no parameterless one; the
    ''' properties stay writable afterwards.
    ''' </summary>
    Public Property _PKTabelaTMP As Integer
    Public Property _PKVencimento As Integer
    Public Property _NumeroProcesso As Integer
    Public Property _Nome As String
    ''' <summary>
    ''' The seven amounts are Double, so sums or differences of them can carry binary rounding (0.1
    ''' + 0.2 is not exactly 0.3); round before comparing or showing them.
    ''' </summary>
    Public Property _DiferencaTotal As Double
    Public Property _ValorSepa As Double
    Public Property _DiferencaGuardar As Double
    Public Property _TotalDescontos As Double
    Public Property _TotalGuardar As Double
    Public Property _TotalReceber As Double
    Public Property _TotalReceberGuardar As Double
    ''' <summary>
    ''' Held as text exactly as passed; nothing here parses it or checks its format.
    ''' </summary>
    Public Property _DataAlteracao As String
    Public Property _JaCorrigido As Boolean

    ''' <summary>
    ''' Arguments are positional: three Integers open the list and seven Doubles sit side by side,
    ''' so swapping two of them still compiles. PKTemp fills _PKTabelaTMP and NumProc fills
    ''' _NumeroProcesso.
    ''' </summary>
    Public Sub New(ByVal PKTemp As Integer, ByVal PKVencimento As Integer, ByVal NumProcesso As Integer, ByVal Nome As String, ByVal DiferencaTotal As Double, ByVal ValorSepa As Double, ByVal DiferencaGuardar As Double, ByVal TotalDescontos As Double, ByVal TotalGuardar As Double, ByVal TotalReceber As Double, ByVal TotalReceberGuardar As Double, ByVal DataAlteracao As String, ByVal JaCorrigido As Boolean)
        Me._PKTabelaTMP = PKTemp
        Me._PKVencimento = PKVencimento
        Me._NumeroProcesso = NumProcesso
        Me._Nome = Nome
        Me._DiferencaTotal = DiferencaTotal
        Me._ValorSepa = ValorSepa
        Me._DiferencaGuardar = DiferencaGuardar
        Me._TotalDescontos = TotalDescontos
        Me._TotalGuardar = TotalGuardar
        Me._TotalReceber = TotalReceber
        Me._TotalReceberGuardar = TotalReceberGuardar
        Me._DataAlteracao = DataAlteracao
        Me._JaCorrigido = JaCorrigido
    End Sub

End Class

End Namespace
