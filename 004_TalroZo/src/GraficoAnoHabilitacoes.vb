' Builds a per-year chart model whose data is cached under a key made from the type name and the
' school year. Init stores the year and school, limits levels to the P3 to CEF_4 range, fetches a
' warehouse from the memory cache, wraps it in DataWareHouseAnoDec and loads the grade
' correspondence table. It then calls Load, which reuses a stored model or calls Save when none
' exists. Reset refreshes those sources through UpdateSource and saves again.
Imports DW

Partial Public Class GraficoAnoHabilitacoes
  Implements IResetable

  Private ListaAnos As List(Of LevelEnum)

  Public Property AnoLetivo As Integer
  Public Property DataGeracao As DateTime
  ''' <summary>
  ''' Load replaces this whole dictionary with the cached copy instead of merging into it.
  ''' </summary>
  Public Property Dados As Dictionary(Of Integer, Dictionary(Of Integer, List(Of AnoHabilitacoes)))
  Public Property EscolaAcores As Boolean
  Public Property NIFEscola As String

  Private WareHouse As DW.WareHouse
  Private LevelsToShow As LevelEnum()
  Private DecAno As DW.DataWareHouseAnoDec
  Private IntervalosNotasSecundarioDictionary As Dictionary(Of String, List(Of String))

  Public Sub New()
    ' This constructor sets up only an empty Dados, so WareHouse and DecAno stay Nothing until
    ' Init runs.
    Dados = New Dictionary(Of Integer, Dictionary(Of Integer, List(Of AnoHabilitacoes)))()
  End Sub

  Public Sub New(ByVal pAnoLetivo As Integer, ByVal pEscolaAcores As Boolean, ByVal pNifEscola As String)
    Dados = New Dictionary(Of Integer, Dictionary(Of Integer, List(Of AnoHabilitacoes)))()
    Init(pAnoLetivo, pEscolaAcores, pNifEscola)
  End Sub

  Private Function GenerateKey(ByVal pAnoLetivo As Integer) As String
    ' For year 2023 the key is the class's full name followed by "#2023". NIFEscola and
    ' EscolaAcores are not part of it.
    Return Me.GetType().FullName & "#" & pAnoLetivo
  End Function

  Private Function GetAnos() As List(Of LevelEnum)
    ' This list is computed on the first call and kept until UpdateSource replaces DecAno.
    If ListaAnos Is Nothing Then ListaAnos = DecAno.GetLevels().Intersect(LevelsToShow).ToList()
    Return ListaAnos
  End Function

  Private Sub Load()
    ' When no model is stored, the default item's Value is Nothing, which sends Load to the Save
    ' branch.
    Dim cache = (From item In ModelPersister.GetModels(Of GraficoAnoHabilitacoes)(GenerateKey(AnoLetivo))).FirstOrDefault()
    If cache.Value Is Nothing Then
      Save()
    Else
      ' Only Dados and DataGeracao are copied, so the warehouse fields built in Init stay in use.
      Dados = cache.Value.Dados
      DataGeracao = cache.Value.DataGeracao
    End If

  End Sub

  Public Sub Init(ByVal pAnoLetivo As Integer, ByVal pEscolaAcores As Boolean, ByVal pNifEscola As String) Implements IResetable.Init

    AnoLetivo = pAnoLetivo
    NIFEscola = pNifEscola
    EscolaAcores = pEscolaAcores

    LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.P3, LevelEnum.CEF_4).ToArray()

    WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
    DecAno = New DW.DataWareHouseAnoDec(WareHouse)

    IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)
    ' Load runs after every source is set, so any Save it triggers sees a fully initialised
    ' object.
    Load()

  End Sub

  Public Sub Reset() Implements IResetable.Reset
    ' UpdateSource runs first so Save works from a freshly fetched warehouse.
    UpdateSource()
    Save()
  End Sub

  Public Sub UpdateSource() Implements IResetable.UpdateSource
    WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
    DecAno = New DW.DataWareHouseAnoDec(WareHouse)
    ' Clearing the list makes the next GetAnos call intersect the new DecAno levels.
    ListaAnos = Nothing

    IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)

  End Sub

  Public Class AnoHabilitacoes

    Public Sub New()
    End Sub

    Public Property IDAno As Integer
    Public Property PercentagemDesconhecida As Double
    Public Property PercentagemQuartoAno As Double
    Public Property PercentagemSextoAno As Double
    Public Property PercentagemNonoAno As Double
    Public Property PercentagemSecundario As Double
    Public Property PercentagemEnsinoSuperior As Double
    Public Property Nota As String
    Public Property Periodo As Integer

    Public Function GetAnoEScolar() As LevelEnum
      ' The row's level comes from IDAno via GetLevelByID.
      Return LevelEnum.GetLevelByID(IDAno)
    End Function

  End Class

End Class
