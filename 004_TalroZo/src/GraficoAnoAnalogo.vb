' Builds and persists, per school year, the percentage of positive results for each shown grade
' level and each period, over the current year and the eight years before it. Init fetches the
' current year's warehouse, then calls Load, which reuses a stored instance under a key made from
' the type name and year, or else calls Save to compute one. Save loads the past warehouses, then
' for each period and level walks the history from newest to oldest, adding one AnoAnalogo per
' year, and upserts the result. Reset refreshes the current warehouse through UpdateSource and
' recomputes, while past-year warehouses already loaded are kept.
Imports Newtonsoft.Json
Imports DW

Public Class GraficoAnoAnalogo
    Implements IResetable


    Public Property AnoLetivo As Integer

    Public Property DataGeracao As DateTime

    ''' <summary>
    ''' Maps period value to level id to a list of nine AnoAnalogo, ordered from the current school
    ''' year back eight years.
    ''' </summary>
    Public Property Dados As New Dictionary(Of Integer, Dictionary(Of Integer, List(Of AnoAnalogo)))
    Public Property EscolaAcores As Boolean
    Public Property NIFEscola As String
    Private ListaAnos As List(Of DW.LevelEnum)
    Private DecAno As DataWareHouseAnoDec
    Private WareHouse As WareHouse
    ''' <summary>
    ''' Each past-year warehouse is filled by CarregaHistorico only while it is Nothing, so repeated
    ''' Save calls reuse the same objects.
    ''' </summary>
    Private WareHouseUmAnoAtras As WareHouse
    Private WareHouseDoisAnoAtras As WareHouse
    Private WareHouseTresAnoAtras As WareHouse
    Private WareHouseQuatroAnoAtras As WareHouse
    Private WareHouseCincoAnoAtras As WareHouse
    Private WareHouseSeisAnoAtras As WareHouse
    Private WareHouseSeteAnoAtras As WareHouse
    Private WareHouseOitoAnoAtras As WareHouse
    Private LevelsToShow As LevelEnum()

    Public Sub New()

    End Sub
    Public Sub New(ByVal anoLetivo As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String)
        Init(anoLetivo, escolaAcores, nifEscola)
    End Sub
    Public Sub Init(ByVal anoLetivo As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String) Implements IResetable.Init
        Me.AnoLetivo = anoLetivo
        Me.NIFEscola = nifEscola
        Me.EscolaAcores = escolaAcores
        LevelsToShow = DW.LevelEnum.GetLevelsBetween(DW.LevelEnum.P3, DW.LevelEnum.CEF_4).ToArray()
        ' WareHouse and DecAno must be set before Load, because Save takes the level list and the
        ' newest history entry from DecAno.
        WareHouse = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo, Me.EscolaAcores, nifEscola)
        DecAno = New DataWareHouseAnoDec(WareHouse)

        Me.Load()
    End Sub


    Private Function GenerateKey(ByVal anoLetivo As Integer) As String
        ' Built from the type's full name and the year alone, e.g. year 2020 gives the full name
        ' followed by "#2020".
        Return Me.GetType.FullName & "#" & anoLetivo
    End Function
    Private Sub Save()

        ' Clearing first ensures that a recompute after Reset replaces the stored data instead of
        ' appending to it.
        Me.Dados.Clear()


        ' The past warehouses must be loaded before GetHistoricoAno, which wraps each of them.
        CarregaHistorico()

        ' The enum values act as the Integer keys of Dados, so each stored entry records which
        ' period it belongs to.
        Dim periodos As PeriodsEnum() = {PeriodsEnum.Periodo_1, PeriodsEnum.Periodo_2, PeriodsEnum.Periodo_3, PeriodsEnum.TotalFinal}

        For i = 0 To periodos.Length - 1
            Dim Periodo = periodos(i)
            If Not Dados.ContainsKey(Periodo) Then
                Me.Dados(Periodo) = New Dictionary(Of Integer, List(Of AnoAnalogo))
            End If

            For Each Ano In Me.GetAnos()
                If Not Me.Dados(Periodo).ContainsKey(Ano.ID) Then
                    Me.Dados(Periodo)(Ano.ID) = New List(Of AnoAnalogo)
                End If
                ' Restarted for each level and decremented once per history entry, so it labels
                ' each entry with its own year, e.g. 2020, 2019 and so on down to 2012, in the
                ' order GetHistoricoAno returns them.
                Dim AnoLetivo = Me.AnoLetivo
                For Each DWINFO In Me.GetHistoricoAno()
                    Dim AnoAnalogo = New AnoAnalogo
                    AnoAnalogo.IDAno = Ano.ID
                    AnoAnalogo.PercentagemAno = DWINFO.PercentagemPositivasAno(Ano, Periodo)
                    AnoAnalogo.AnoLetivo = AnoLetivo
                    AnoAnalogo.Periodo = Periodo

                    With Me.Dados(Periodo)(Ano.ID)
                        .Add(AnoAnalogo)
                    End With
                    AnoLetivo = AnoLetivo - 1
                Next
            Next
        Next

        DataGeracao = Now

        ' DataGeracao is set before the upsert so the stored model records when it was computed.
        ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid, GenerateKey(Me.AnoLetivo))
    End Sub
    Private Sub CarregaHistorico()
        Dim nifEscolaAtual = NIFEscola
        If IsNothing(WareHouseUmAnoAtras) Then
            WareHouseUmAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 1, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseDoisAnoAtras) Then
            WareHouseDoisAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 2, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseTresAnoAtras) Then
            WareHouseTresAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 3, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseQuatroAnoAtras) Then
            WareHouseQuatroAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 4, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseCincoAnoAtras) Then
            WareHouseCincoAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 5, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseSeisAnoAtras) Then
            WareHouseSeisAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 6, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseSeteAnoAtras) Then
            WareHouseSeteAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 7, Me.EscolaAcores, nifEscolaAtual)
        End If
        If IsNothing(WareHouseOitoAnoAtras) Then
            WareHouseOitoAnoAtras = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo - 8, Me.EscolaAcores, nifEscolaAtual)
        End If
    End Sub
    ''' <summary>
    ''' Returns nine entries: the existing DecAno for the current year, then one new wrapper for
    ''' each of one through eight years back, in that order.
    ''' </summary>
    Public Function GetHistoricoAno() As List(Of DataWareHouseAnoDec)
        Dim dic As New Dictionary(Of Integer, List(Of DataWareHouseAnoDec))
        Return {DecAno,
                New DataWareHouseAnoDec(Me.WareHouseUmAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseDoisAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseTresAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseQuatroAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseCincoAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseSeisAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseSeteAnoAtras),
                New DataWareHouseAnoDec(Me.WareHouseOitoAnoAtras)}.ToList
    End Function
    Private Sub Load()
        ' Takes the first model stored under this year's key; only when none exists is the data
        ' computed and saved.
        Dim inst = ModelPersister.GetModels(Of GraficoAnoAnalogo)(GenerateKey(Me.AnoLetivo)).FirstOrDefault.Value
        If IsNothing(inst) Then
            Save()

        Else
            ' Only the computed data and its timestamp are copied; the warehouses and settings
            ' from Init stay as they are.
            Me.Dados = inst.Dados
            Me.DataGeracao = inst.DataGeracao
        End If
    End Sub

    Private Function GetAnos() As List(Of DW.LevelEnum)
        If ListaAnos Is Nothing Then
            ' Only grades found in the current year's warehouse and between P3 and CEF_4 are
            ' shown. Grades found only in past years are left out. The result is kept until
            ' UpdateSource refreshes the current year.
            ListaAnos = DecAno.GetLevels().Intersect(LevelsToShow).ToList()
        End If

        Return ListaAnos
    End Function

    Public Sub Reset() Implements IResetable.Reset
        ' Refreshing first means Save takes the levels and the current-year figures from the new
        ' warehouse.
        UpdateSource()

        Save()

    End Sub

    Public Sub UpdateSource() Implements IResetable.UpdateSource
        WareHouse = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo, Me.EscolaAcores, Me.NIFEscola)
        DecAno = New DataWareHouseAnoDec(WareHouse)
        ' Clearing the cache makes the next GetAnos call recompute the levels from the new DecAno.
        ListaAnos = Nothing
    End Sub

    Public Class AnoAnalogo
        ''' <summary>
        ''' Holds the PeriodsEnum value as an Integer, matching the outer key of Dados.
        ''' </summary>
        Public Property Periodo As Integer
        Public Property IDAno As Integer
        Public Property AnoLetivo As Integer
        Public Property PercentagemAno As Double

        Public Function GetAnoString() As String
            ' Addition binds before concatenation, so year 2020 gives "2020/2021".
            Return Me.AnoLetivo & "/" & Me.AnoLetivo + 1
        End Function
        Public Function GetAnoEScolar() As DW.LevelEnum
            Return DW.LevelEnum.GetLevelByID(Me.IDAno)

        End Function
    End Class

End Class
