' Holds one grade label and a Double value for each education level, all set through the
' constructor.
Namespace DALDTOs
    Public Class DTOAnaliseSocialHabilitacoes
        Public Property Notas As String
        Public Property SemHabilitacoes As Double
        Public Property Quarto As Double
        Public Property Sexto As Double
        Public Property Nono As Double
        Public Property Secundario As Double
        Public Property EnsinoSuperior As Double


        ''' <summary>
        ''' The arguments are assigned in order to the backing fields of the auto-properties, from
        ''' no qualification up to higher education.
        ''' </summary>
        Public Sub New(ByVal Nota As String, ByVal SemHab As Double, ByVal QuartoAno As Double, ByVal SextoAno As Double, ByVal NonoAno As Double, ByVal Secundario As Double, ByVal EnsinoSup As Double)
            _Notas = Nota
            _SemHabilitacoes = SemHab
            _Quarto = QuartoAno
            _Sexto = SextoAno
            _Nono = NonoAno
            _Secundario = Secundario
            _EnsinoSuperior = EnsinoSup
        End Sub
    End Class
End Namespace
