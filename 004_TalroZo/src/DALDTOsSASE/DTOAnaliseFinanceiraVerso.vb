' Groups the per-area analysis objects of one financial analysis into a single container: one
' canteen, buffet, school-milk, stationery and school-insurance object each, plus a list of
' economic-aid rows. It only stores references handed to its constructor or setters and builds,
' copies and checks nothing. Any of them may be Nothing, so callers must test before use.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraVerso

    ''' <summary>
    ''' Each single-area object is held by reference, one per area; there is no slot for several
    ''' canteen or buffet rows, unlike the aid rows below.
    ''' </summary>
    Private _AnaliseRefeitorio As DTOAnaliseFinanceiraRefeitorio
    Private _AnaliseFinanceiraBufete As DTOAnaliseFinanceiraBufete
    Private _AnaliseFinanceiraLeiteEscolar As DTOAnaliseFinanceiraLeiteEscolar
    Private _AnaliseFinanceiraPapelaria As DTOAnaliseFinanceiraPapelaria
    Private _AnaliseFinanceiraSeguroEscolar As DTOAnaliseFinanceiraSeguroEscolar
    ''' <summary>
    ''' The list may hold any number of economic-aid rows, including none. It is the same List
    ''' instance the caller passed, so adding to or removing from it elsewhere shows up here.
    ''' </summary>
    Private _AnaliseFinanceiraAuxiliosFinanceiros As List(Of DTOAnaliseFinanceiraAuxiliosEconomicos)

    Public Property AnaliseRefeitorio() As DTOAnaliseFinanceiraRefeitorio
        Get
            Return _AnaliseRefeitorio
        End Get
        Set(value As DTOAnaliseFinanceiraRefeitorio)
            _AnaliseRefeitorio = value
        End Set
    End Property

    Public Property AnaliseFinanceiraBufete() As DTOAnaliseFinanceiraBufete
        Get
            Return _AnaliseFinanceiraBufete
        End Get
        Set(value As DTOAnaliseFinanceiraBufete)
            _AnaliseFinanceiraBufete = value
        End Set
    End Property

    Public Property AnaliseFinanceiraLeiteEscolar() As DTOAnaliseFinanceiraLeiteEscolar
        Get
            Return _AnaliseFinanceiraLeiteEscolar
        End Get
        Set(value As DTOAnaliseFinanceiraLeiteEscolar)
            _AnaliseFinanceiraLeiteEscolar = value
        End Set
    End Property

    Public Property AnaliseFinanceiraPapelaria() As DTOAnaliseFinanceiraPapelaria
        Get
            Return _AnaliseFinanceiraPapelaria
        End Get
        Set(value As DTOAnaliseFinanceiraPapelaria)
            _AnaliseFinanceiraPapelaria = value
        End Set
    End Property

    Public Property AnaliseFinanceiraSeguroEscolar() As DTOAnaliseFinanceiraSeguroEscolar
        Get
            Return _AnaliseFinanceiraSeguroEscolar
        End Get
        Set(value As DTOAnaliseFinanceiraSeguroEscolar)
            _AnaliseFinanceiraSeguroEscolar = value
        End Set
    End Property

    Public Property AnaliseFinanceiraAuxiliosFinanceiros() As List(Of DTOAnaliseFinanceiraAuxiliosEconomicos)
        Get
            Return _AnaliseFinanceiraAuxiliosFinanceiros
        End Get
        Set(value As List(Of DTOAnaliseFinanceiraAuxiliosEconomicos))
            _AnaliseFinanceiraAuxiliosFinanceiros = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns references only: the six objects are shared with the caller, so later changes to,
    ''' for example, the canteen object's Total are visible through AnaliseRefeitorio.
    ''' </summary>
    Public Sub New(AnaliseRefeitorio As DTOAnaliseFinanceiraRefeitorio, AnaliseFinanceiraBufete As DTOAnaliseFinanceiraBufete, AnaliseFinanceiraLeiteEscolar As DTOAnaliseFinanceiraLeiteEscolar, AnaliseFinanceiraPapelaria As DTOAnaliseFinanceiraPapelaria, AnaliseFinanceiraSeguroEscolar As DTOAnaliseFinanceiraSeguroEscolar, AnaliseFinanceiraAuxiliosFinanceiros As List(Of DTOAnaliseFinanceiraAuxiliosEconomicos))
        Me._AnaliseRefeitorio = AnaliseRefeitorio
        Me._AnaliseFinanceiraBufete = AnaliseFinanceiraBufete
        Me._AnaliseFinanceiraLeiteEscolar = AnaliseFinanceiraLeiteEscolar
        Me._AnaliseFinanceiraPapelaria = AnaliseFinanceiraPapelaria
        Me._AnaliseFinanceiraSeguroEscolar = AnaliseFinanceiraSeguroEscolar
        Me._AnaliseFinanceiraAuxiliosFinanceiros = AnaliseFinanceiraAuxiliosFinanceiros
    End Sub
End Class
End Namespace
