Imports DW

''' <summary>Todos os metodos de tratamento dos dados para gráficos.</summary>
Public Class GraficoAnoAse
    Implements IResetable

#Region "Cache reload"

    ' Para listar apenas disciplinas que realmente tenham dados...
    ' ReSharper disable once NotAccessedField.Local
    Dim ListaAnos As List(Of LevelEnum)

#End Region

    Public Property AnoLetivo As Integer

    Public Property DataGeracao As DateTime

    Public Property Dados As New Dictionary(Of Integer, Dictionary(Of Integer, List(Of AnoAse)))

    Public Property EscolaAcores As Boolean

    Public Property NIFEscola As String

    ''' <summary>WareHouse associado a calculos.</summary>
    Dim WareHouse As WareHouse

    ' Variavel que fica com os níveis a mostrar...
    Dim LevelsToShow As LevelEnum()

    ' DataWareHouse dos Anos
    Dim DecAno As DataWareHouseAnoDec

    Private IntervalosNotasSecundarioDictionary As Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Sets nothing. Init must run before Save, which needs LevelsToShow and DecAno.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String)
        Init(anoLetivo, escolaAcores, nifEscola)
    End Sub

    ''' <summary>Inicia a classe</summary>
    Public Sub Init(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String) Implements IResetable.Init
        Me.AnoLetivo = anoLetivo
        Me.NIFEscola = nifEscola
        Me.EscolaAcores = escolaAcores

        ' Todos os níveis que devem ser mostrados em Graficos
        LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.P3, LevelEnum.CEF_4).ToArray()
        ' Carrega Warehouse
        WareHouse = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo, Me.EscolaAcores, Me.NIFEscola)
        ' Cria DWHAnoDec com alias de WareHouse
        DecAno = New DataWareHouseAnoDec(WareHouse)
        IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)

        ' Load either restores stored data or builds it, so the warehouse fields above must
        ' already be set.
        Load()
    End Sub

    Private Function GenerateKey(ByVal anoLetivo As Integer) As String
        ' The key holds only the type name and the school year. The school and the Azores flag
        ' are not part of it.
        Return [GetType]().FullName & "#" & anoLetivo
    End Function

    ''' <summary>
    ''' Computed on first use and cleared by UpdateSource, so Reset rebuilds it from the current
    ''' warehouse.
    ''' </summary>
    Private Function GetAnos() As List(Of LevelEnum)
        If (ListaAnos Is Nothing) Then
            ListaAnos = DecAno.GetLevels().Intersect(LevelsToShow).ToList()
        End If
        Return ListaAnos
    End Function

    ''' <summary>
    ''' Salva a informação na cache e também no disco se tiver uma BD definida.
    ''' </summary>
    Private Sub Save()
        ' Cleared first, so a rebuild never mixes with entries from an earlier run.
        Dados.Clear()
        ' Guarda para cada periodo, para cada ano, todas as Disciplinas com Avaliações
        For Each tempoRecolhaDadosDados As PeriodsEnum In {PeriodsEnum.P1, PeriodsEnum.P2, PeriodsEnum.P3, PeriodsEnum.Final}
            For Each ano As LevelEnum In GetAnos
                ' Necessário porque para o secundario mostarmos sempre as 7 
                ' ou 6 notas independentemente de terem avaliação ou não...
                Dim ordemAvaliacoes As Dictionary(Of String, List(Of String))
                ' Secondary years always use the fixed grade intervals, so every band appears
                ' even with no grades in it. Other years take their order from the grades
                ' actually recorded for that year and period.
                If ano.NivelDeEnsino.Equals(NivelDeEnsino.Secundario) Then
                    ordemAvaliacoes = IntervalosNotasSecundarioDictionary
                Else
                    ordemAvaliacoes = GraficosBasico.OrderAvaliacoesDictionary(DecAno.MergeNotasAno(ano, tempoRecolhaDadosDados), ano.ID)
                End If
                ' A year's list is created before the no-grades check below, so a year with no
                ' grades still gets an empty list for that period and no missing key.
                If (Not Dados.ContainsKey(tempoRecolhaDadosDados)) Then
                    Dados(tempoRecolhaDadosDados) = New Dictionary(Of Integer, List(Of AnoAse))
                    Dados(tempoRecolhaDadosDados)(ano.ID) = New List(Of AnoAse)
                Else
                    If (Not Dados(tempoRecolhaDadosDados).ContainsKey(ano.ID)) Then
                        Dados(tempoRecolhaDadosDados)(ano.ID) = New List(Of AnoAse)
                    End If
                End If

                ' Se na Disciplina não tiver Avaliação não metemos no gráfico
                If (DecAno.MergeNotasAno(ano, tempoRecolhaDadosDados).Count = 0) Then
                    ' Skipping here leaves the empty list in Dados, so every level in GetAnos
                    ' has an entry for every period.
                    Continue For
                End If

                ' Each grade band produces one entry per support bracket, all in the same
                ' period and year list.
                For Each item As KeyValuePair(Of String, List(Of String)) In ordemAvaliacoes
                    ' Blank or whitespace-only brackets are left out, so no entry has an empty
                    ' Escalao.
                    For Each ase As String In WareHouse.GetEscaloesASEAno(ano).Where(Function(x) Not Trim(x) = "")
                        ' Guarda à percentagem absoluta, de ALUNOS COM NOTA...
                        Dim dadosAno = Dados(tempoRecolhaDadosDados)(ano.ID)
                        Dim novoAnoAse = New AnoAse()
                        novoAnoAse.IDAno = ano.ID
                        novoAnoAse.Escalao = ase
                        ' Rounded to two decimals by formatting and parsing back, e.g. 33.3333
                        ' becomes "33.33" and then 33.33. Both steps use the current culture.
                        novoAnoAse.Percentagem = CDbl(DecAno.PercentAlunosComNotaComAseAno(ano, tempoRecolhaDadosDados, item.Value.ToArray(), ase).ToString("0.00"))

                        novoAnoAse.Nota = item.Key
                        ' Holds the same integer value used as the outer key of Dados.
                        novoAnoAse.Periodo = CInt(tempoRecolhaDadosDados)
                        dadosAno.Add(novoAnoAse)
                    Next
                Next
            Next
        Next

        DataGeracao = Now
        ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid(), GenerateKey(AnoLetivo))
    End Sub

    Private Sub Load()
        ' Uses the first stored model for the key. If none is stored, the data is built and
        ' stored.
        Dim anoGlobal As GraficoAnoAse =
        ModelPersister.GetModels(Of GraficoAnoAse)(GenerateKey(AnoLetivo)) _
                  .FirstOrDefault.Value

        If (anoGlobal Is Nothing) Then
            Save()
        Else
            ' Takes the stored dictionary itself rather than rebuilding it, so the warehouse
            ' is not read here.
            Dados = anoGlobal.Dados
            DataGeracao = anoGlobal.DataGeracao
        End If
    End Sub

    Public Sub Reset() Implements IResetable.Reset
        ' Must run before Save, so the rebuild reads the reloaded warehouse and not the one
        ' loaded at Init.
        UpdateSource()
        Save()
    End Sub

    ''' <summary>
    ''' updates or refreshes the informations from the source (dbs)
    ''' </summary>
    Public Sub UpdateSource() Implements IResetable.UpdateSource
        ' Carrega Warehouse
        WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
        ' Cria DWHAnoDec com alias de WareHouse
        DecAno = New DataWareHouseAnoDec(WareHouse)
        ListaAnos = Nothing
        IntervalosNotasSecundarioDictionary = DataWareHouseV2.DataWareHouseLoaderV2.GetCorrespondenciaNotasAsDictionaryGama(False)
    End Sub


    ''' <summary>Tem informação de uma escala para o Ano/ASE </summary>
    Public Class AnoAse

        Public Sub New()
        End Sub

        ''' <summary>ID do Ano</summary>
        Public Property IDAno As Integer

        ''' <summary>Designacao do escalao</summary>
        Public Property Escalao As String

        ''' <summary>Valor Percentual</summary>
        Public Property Percentagem As Double

        ''' <summary>Pode ser Avaliação ou Operação</summary>
        Public Property Nota As String

        ''' <summary>PErtencente ao Nivel de ensino</summary>
        Public Property Periodo As Integer

        ''' <summary>
        ''' Devolve o ano letivo associado a este registo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetAnoEScolar() As LevelEnum
            Return LevelEnum.GetLevelByID(IDAno)
        End Function
    End Class

End Class

''' <summary>Todos os metodos de tratamento dos dados para gráficos por nível.</summary>
Partial Public Class GraficoAnoGlobalNivel
    Inherits GraficoAnoGlobalBase

#Region "Cache reload"

    ' Para listar apenas disciplinas que realmente tenham dados...
    ' ReSharper disable once NotAccessedField.Local
    Dim ListaAnos As List(Of LevelEnum)

#End Region

    ' DataWareHouse dos Turmas
    Dim DecAno As DataWareHouseAnoDec
    Dim DecTurma As DataWareHouseTurmaDec

    ''' <summary>WareHouse associado a calculos.</summary>
    Dim WareHouse As WareHouse

    Dim LevelsToShow As LevelEnum()

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal anoLetivo As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String)
        MyBase.New()
        Init(anoLetivo, escolaAcores, nifEscola)
    End Sub

    Public Overrides Sub Init(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String)
        Me.AnoLetivo = anoLetivo
        Me.NIFEscola = nifEscola
        Me.EscolaAcores = escolaAcores

        ' Todos os níveis que devem ser mostrados em Graficos

        LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.Y1, LevelEnum.Y4).ToArray()
        ' Carrega Warehouse
        WareHouse = DataWareHouseMemoryCache.GetWH(Me.AnoLetivo, Me.EscolaAcores, nifEscola)
        ' Cria DWHAnoDec com alias de WareHouse
        DecAno = New DataWareHouseAnoDec(WareHouse)
        DecTurma = New DataWareHouseTurmaDec(WareHouse)
        ' The levels and warehouse must be set before Load, because Load may call Save.
        Load()
    End Sub

    Private Function GenerateKey(ByVal anoLetivo As Integer) As String
        Return Me.GetType.FullName & "#" & anoLetivo
    End Function

    ''' <summary>
    ''' Salva a informação na cache e também no disco se tiver uma BD definida.
    ''' </summary>
    Private Sub Save()
        ' Nota: como aqui só um thread é que acede faz Clear seguido de adição de dados
        Dados.Clear()

        ' Guarda cada ano por periodo...
        For Each anoNivel As LevelEnum In DecTurma.GetLevelsByNivel().Intersect(LevelEnum.GetLevelsBetween(LevelEnum.Y1, LevelEnum.Y4))
            ' Levels come from DecTurma's levels, limited to Y1 through Y4, not from GetAnos.
            Dim ano As LevelEnum = anoNivel
            For Each tempoRecolhaDadosDados As PeriodsEnum In {PeriodsEnum.P1, PeriodsEnum.P2, PeriodsEnum.P3, PeriodsEnum.Final}
                ' Adds four entries per year, one for each period, with the count and the
                ' percentages below and above the pass mark.
                Dados.Add(New GraficoAnoGlobal.AnoAproveitamento() With {
                          .OrdemPeriodo = CInt(tempoRecolhaDadosDados),
                          .OrdemAno = ano.ID,
                          .Contador = DecAno.DaAlunosComNota(ano, tempoRecolhaDadosDados),
                          .PercentagemNega = DecAno.PercentagemNegativasAno(ano, tempoRecolhaDadosDados),
                          .PercentagemPosi = DecAno.PercentagemPositivasAno(ano, tempoRecolhaDadosDados)
                          })
            Next
        Next
        DataGeracao = Now
        ' Stored under the same key scheme as GraficoAnoAse. Only the type name keeps the two
        ' apart.
        ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid(), GenerateKey(AnoLetivo))
    End Sub

    Private Sub Load()
        Dim anoGlobal As GraficoAnoGlobalNivel =
        ModelPersister.GetModels(Of GraficoAnoGlobalNivel)(GenerateKey(AnoLetivo)) _
                  .FirstOrDefault.Value
        If (anoGlobal Is Nothing) Then
            Save()
        Else
            Dados = anoGlobal.Dados
            DataGeracao = anoGlobal.DataGeracao
        End If
    End Sub

    Private Function GetAnos() As List(Of LevelEnum)
        If (ListaAnos Is Nothing) Then
            ListaAnos = DecAno.GetLevels().Intersect(LevelsToShow).ToList()
        End If
        Return ListaAnos
    End Function

    Public Overrides Sub Reset()
        ' Reloads the warehouse and both decorators before Save rebuilds the data.
        UpdateSource()
        Save()
    End Sub

    Public Overrides Sub UpdateSource()
        ' Carrega Warehouse
        WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
        ' Cria DWHAnoDec com alias de WareHouse
        DecAno = New DataWareHouseAnoDec(WareHouse)
        DecTurma = New DataWareHouseTurmaDec(WareHouse)
        ListaAnos = Nothing
    End Sub

End Class
