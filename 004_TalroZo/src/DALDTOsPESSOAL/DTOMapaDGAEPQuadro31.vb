' Carries one category row of pay figures: a staff count, six money totals as Double and two hour
' totals as Int32, plus the staff list behind them. All values are caller-supplied, and the
' constructor copies them into the auto-property backing fields without computing or validating
' anything.
Imports TalroZo.DALDTOs

Namespace DALDTOsPESSOAL
Public Class DTOMapaDGAEPQuadro31

    Public Property PK_Categoria As Int32
    Public Property Nome_Categoria As String

    Public Property Numero_Func As Int32

    Public Property Total_RemunBase As Double
    Public Property Total_SFN As Double
    Public Property Total_SubRefeicao As Double
    Public Property Total_SuplRemunRegul As Double
    Public Property Total_RemunTrabSupl As Double
    Public Property Total_OutrosSupl As Double
    ''' <summary>
    ''' The hour totals are Int32, so fractional hours cannot be held, while the money totals beside
    ''' them are Double.
    ''' </summary>
    Public Property Total_HorasRemun As Int32
    Public Property Total_HorasSupl As Int32

    Public Property Lista_Pessoal As List(Of DTODadosFuncIdentificacao)

    Public Sub New(ByVal PKCategoria As Int32, ByVal NomeCategoria As String, ByVal NumeroFunc As Int32, ByVal TotalRemunBase As Double, ByVal TotalSFN As Double, ByVal TotalSubRefeicao As Double, ByVal TotalSuplRemunRegul As Double,
                   ByVal TotalRemunTrabSupl As Double,
                   ByVal TotalOutrosSupl As Double,
                   ByVal TotalHorasRemun As Int32,
                   ByVal TotalHorasSupl As Int32, ByVal ListaPessoal As List(Of DTODadosFuncIdentificacao))

        _PK_Categoria = PKCategoria
        _Nome_Categoria = NomeCategoria

        _Numero_Func = NumeroFunc

        _Total_RemunBase = TotalRemunBase
        _Total_SFN = TotalSFN
        _Total_SubRefeicao = TotalSubRefeicao
        _Total_SuplRemunRegul = TotalSuplRemunRegul
        _Total_RemunTrabSupl = TotalRemunTrabSupl
        _Total_OutrosSupl = TotalOutrosSupl
        _Total_HorasRemun = TotalHorasRemun
        _Total_HorasSupl = TotalHorasSupl

        ' Keeps the list passed in, not a copy; Numero_Func is a separate argument and is not
        ' checked against the list's count.
        _Lista_Pessoal = ListaPessoal

    End Sub

End Class

End Namespace
