' Builds the chart data showing, per class, how student percentages split across qualification
' bands for one school year, working from a warehouse snapshot taken from a memory cache by year,
' region flag and school number. Init stores those inputs, fixes the level range, wraps the
' warehouse in year and class views, loads the grade-band correspondence and then calls Load. Load
' reuses the first model persisted under the year key, or calls Save when there is none.
' UpdateSource rebuilds the views and clears the cached year and class lists, and Reset follows it
' with Save.
Imports DW
Imports DW.Entities

Partial Public Class GraficoTurmaHabilitacoes
    Implements IResetable

#Region "Class Agregadora"
    ''' <summary>
    ''' One chart row for a class: its year and class identifiers, the percentage in each band from
    ''' unknown to higher education, and a note.
    ''' </summary>
    Public Class TurmaHabilitacoes

        Public Sub New(idano As Integer, idTurma As String, turma As String, percentagemDesconhecida As Double, percentagemQuartoAno As Double, percentagemSextoAno As Double, percentagemNonoAno As Double, percentagemSecundario As Double, percentagemEnsinoSuperior As Double, nota As String)
            Me.IDAno = idano
            Me.IDTurma = idTurma
            Me.Turma = turma
            Me.PercentagemDesconhecida = percentagemDesconhecida
            Me.PercentagemQuartoAno = percentagemQuartoAno
            Me.PercentagemSextoAno = percentagemSextoAno
            Me.PercentagemNonoAno = percentagemNonoAno
            Me.PercentagemSecundario = percentagemSecundario
            Me.PercentagemEnsinoSuperior = percentagemEnsinoSuperior
            Me.Nota = nota
        End Sub

        Property IDAno As Integer
        Property IDTurma As String
        Property Turma As String
        Property PercentagemDesconhecida As Double
        Property PercentagemQuartoAno As Double
        Property PercentagemSextoAno As Double
        Property PercentagemNonoAno As Double
        Property PercentagemSecundario As Double
        Property PercentagemEnsinoSuperior As Double
        Property Nota As String

    End Class

#End Region

#Region "Propriedades"
    Property AnoLetivo As Integer
    Property DataGeracao As Date
    ''' <summary>
    ''' Load replaces this dictionary wholesale with the persisted copy, so together with
    ''' DataGeracao it is the state that carries over between loads.
    ''' </summary>
    Property Dados As Dictionary(Of Integer, List(Of TurmaHabilitacoes))
    Property EscolaAcores As Boolean
    Property NIFEscola As String
#End Region


#Region "Variaveis privadas e partilhadas"
    Private ListaAnos As List(Of LevelEnum)
    Private ListaDeTurmas As List(Of Classe)
    Private DecAno As DataWareHouseAnoDec
    Private DecTurma As DataWareHouseTurmaDec
    Private WareHouse As WareHouse
    Private LevelsToShow As LevelEnum()
    Private IntervalosNotasSecundarioDictionary As Dictionary(Of String, List(Of String))
#End Region

#Region "Construtores"
    ''' <summary>
    ''' Leaves the warehouse views unset, so Init must run before GetAnos or GetTurmas, which
    ''' dereference them.
    ''' </summary>
    Public Sub New()
        Dados = New Dictionary(Of Integer, List(Of TurmaHabilitacoes))
    End Sub

    Public Sub New(ByVal anoLetivo As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String)
        Dados = New Dictionary(Of Integer, List(Of TurmaHabilitacoes))
        Init(anoLetivo, escolaAcores, nifEscola)
    End Sub

#End Region

    Public Sub Init(ByVal anoLetivo As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String) Implements IResetable.Init

        Me.AnoLetivo = anoLetivo
        Me.NIFEscola = nifEscola
        Me.EscolaAcores = escolaAcores

        ' Both the year list and the class list are filtered by this range, so a level outside it
        ' never reaches the chart.
        LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.P3, LevelEnum.CEF_4).ToArray

        WareHouse = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo, Me.EscolaAcores, Me.NIFEscola)
        DecAno = New DataWareHouseAnoDec(WareHouse)
        DecTurma = New DataWareHouseTurmaDec(WareHouse)

        IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)

        ' Load runs last because its fallback Save happens after the warehouse state above is in
        ' place.
        Load()


    End Sub

    Private Function GenerateKey(ByVal anoLetivo As Integer) As String

        ' Only the type name and year form the key, for example the full type name followed by
        ' "#7" for year 7; the school number and region flag are not part of it.
        Return Me.GetType().FullName & "#" & anoLetivo

    End Function

    Public Function GetAnos() As List(Of LevelEnum)

        If ListaAnos Is Nothing Then
            ' Keeps only levels present in both lists, in DecAno's order, with duplicates dropped;
            ' the result is cached until UpdateSource.
            ListaAnos = DecAno.GetLevels.Intersect(LevelsToShow).ToList
        End If
        Return ListaAnos

    End Function

    Public Function GetTurmas() As List(Of Classe)

        If ListaDeTurmas Is Nothing Then
            ListaDeTurmas = DecTurma.GetClasses(LevelsToShow)

        End If
        Return ListaDeTurmas
    End Function

    ''' <summary>
    ''' Returns a new list on each call, empty when no cached class has a Level equal to ano.
    ''' </summary>
    Public Function GetTurmasDoAno(ByVal ano As LevelEnum) As List(Of Classe)

        If ListaDeTurmas Is Nothing Then
            ListaDeTurmas = DecTurma.GetClasses(LevelsToShow)
        End If

        Return GetTurmas().Where(Function(x) x.Level.Equals(ano)).ToList

    End Function

    Private Sub Load()

        ' FirstOrDefault yields Nothing when no model is stored under the key; otherwise the first
        ' entry's value is taken.
        Dim mostLastCached As GraficoTurmaHabilitacoes = (From c In ModelPersister.GetModels(Of GraficoTurmaHabilitacoes)(GenerateKey(Me.AnoLetivo)) Select c.Value).FirstOrDefault

        If mostLastCached Is Nothing Then
            Save()

            Return
        End If

        ' Takes the persisted data and generation date as they are; the warehouse built in Init is
        ' not used to recompute them here.
        Dados = mostLastCached.Dados
        DataGeracao = mostLastCached.DataGeracao
    End Sub

    Public Sub Reset() Implements IResetable.Reset
        UpdateSource()
        Save()
    End Sub

    Public Sub UpdateSource() Implements IResetable.UpdateSource
        WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
        DecAno = New DataWareHouseAnoDec(WareHouse)
        DecTurma = New DataWareHouseTurmaDec(WareHouse)
        ' Clearing these caches makes the next GetAnos and GetTurmas call re-query the new
        ' warehouse views instead of returning stale lists.
        ListaAnos = Nothing
        ListaDeTurmas = Nothing

        IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)

    End Sub
End Class
