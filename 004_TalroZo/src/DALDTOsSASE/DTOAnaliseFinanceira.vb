Namespace DALDTOsSASE
    ''' <summary>
    ''' One school's financial analysis (Mapa 7A) of a month of an economic year: its global lines by type
    ''' (Tipos.AnaliseFinanceiraGlobal, 1 to 14, every type present) and, on request, its back page.
    ''' </summary>
    Public Class DTOAnaliseFinanceira
        Public Property PK_AnaliseFinanceira As Integer
        Public Property FK_Escola As Integer
        Public Property AnoEconomico As Integer
        Public Property Mes As Integer
        Public Property AnaliseFinanceiraGlobal As New Dictionary(Of Integer, DtoAnaliseFinanceiraGlobal)

        ''' <summary>
        ''' The back page of the analysis, worked out by AnaliseFinanceiraService from the month's charges.
        ''' </summary>
        Public Function GetAnaliseFinanceiraVerso(ByVal Recalcular As Boolean, ByVal CalculoRefeitorioFC As Boolean) As DTOAnaliseFinanceiraVerso
            Return New SASE.AnaliseFinanceiraService().GetAnaliseFinanceiraVerso(Me, Recalcular, CalculoRefeitorioFC)
        End Function
    End Class

    ''' <summary>The expense breakdown of the MISI Mapa 7A: the back page's sections of the analysis.</summary>
    Public Class DTODiscriminacao
        Public Property Refeitorio As DTOAnaliseFinanceiraRefeitorio
        Public Property Bufete As DTOAnaliseFinanceiraBufete
        Public Property LeiteEscolar As DTOAnaliseFinanceiraLeiteEscolar
        Public Property Papelaria As DTOAnaliseFinanceiraPapelaria
        Public Property SeguroEscolar As DTOAnaliseFinanceiraSeguroEscolar
        Public Property AuxiliosEconomicos As List(Of DTOAnaliseFinanceiraAuxiliosEconomicos)

        Public Sub New(ByVal verso As DTOAnaliseFinanceiraVerso)
            If verso Is Nothing Then Return
            Refeitorio = verso.AnaliseRefeitorio
            Bufete = verso.AnaliseFinanceiraBufete
            LeiteEscolar = verso.AnaliseFinanceiraLeiteEscolar
            Papelaria = verso.AnaliseFinanceiraPapelaria
            SeguroEscolar = verso.AnaliseFinanceiraSeguroEscolar
            AuxiliosEconomicos = If(verso.AnaliseFinanceiraAuxiliosFinanceiros, New List(Of DTOAnaliseFinanceiraAuxiliosEconomicos))
        End Sub
    End Class
End Namespace
