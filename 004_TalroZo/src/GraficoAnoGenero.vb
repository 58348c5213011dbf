' Builds, for each of P1, P2, P3 and FA, a list with one entry per level from P3 to CEF_4 holding
' student counts and PercentagemPositivasAnoGenero values for MASCULINO and FEMININO, and keeps it
' in ModelPersister under the type name and year. Init gets the warehouse, wraps it in
' DataWareHouseAnoDec and calls Load, which reuses a stored copy or else calls Save. Reset
' refreshes the source, which drops the cached level list, and saves again.
Imports DW

Public Class GraficoAnoGenero
	Implements IResetable

	Public Class AnoGenero
		Public Property IDAno As Integer
		Public Property TotalMasculino As Integer
		Public Property PercentagemPositivasMasculino As Double
		Public Property TotalFeminino As Integer
		Public Property PercentagemPositivasFeminino As Double

		''' <summary>
		''' Turns the stored IDAno back into its level through GetLevelByID.
		''' </summary>
		Public Function GetAnoEScolar() As LevelEnum
			Return LevelEnum.GetLevelByID(IDAno)
		End Function
	End Class

	Public Property AnoLetivo As Integer
	Public Property DataGeracao As Date
	''' <summary>
	''' Keyed by the period value converted to Integer, one list per period.
	''' </summary>
	Public Property Dados As Dictionary(Of Integer, List(Of AnoGenero)) = New Dictionary(Of Integer, List(Of AnoGenero))
	Public Property EscolaAcores As Boolean
	Public Property NIFEscola As String

	Private ListaAnos As List(Of DW.LevelEnum)

	Private WareHouse As DW.WareHouse
    Private LevelsToShow As LevelEnum()
    Private DecAno As DW.DataWareHouseAnoDec

	Public Sub New()

	End Sub

	Public Sub New(anoLetivoValor As Integer, escolaAcoresValor As Boolean, nifEscolaValor As String)
		Init(anoLetivoValor, escolaAcoresValor, nifEscolaValor)
	End Sub

	Public Sub Init(anoLetivoValor As Integer, escolaAcoresValor As Boolean, nifEscolaValor As String) Implements IResetable.Init
		AnoLetivo = anoLetivoValor
		NIFEscola = nifEscolaValor
		EscolaAcores = escolaAcoresValor

        ' Levels outside P3 to CEF_4 are dropped from the warehouse's level list.
        LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.P3, LevelEnum.CEF_4).ToArray

        WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
		DecAno = New DW.DataWareHouseAnoDec(WareHouse)

		Load()
	End Sub

	Private Function GenerateKey(ano As Integer) As String
		' The key holds only the type name and the year, so NIFEscola and EscolaAcores do not
		' change which stored model is found.
		Return Me.GetType.FullName & "#" & ano
	End Function

	Private Function GetAnos() As List(Of DW.LevelEnum)
		If (ListaAnos Is Nothing) Then
            ' Built once per source and cleared when the source is updated.
            ListaAnos = DecAno.GetLevels.Intersect(LevelsToShow).ToList
        End If

		Return ListaAnos
	End Function

	Private Sub Save()
		Dados.Clear()

		Dim periods As PeriodsEnum() = New PeriodsEnum() {PeriodsEnum.P1, PeriodsEnum.P2, PeriodsEnum.P3, PeriodsEnum.FA}

		' Periods form the outer loop and levels the inner one, so every period list has the same
		' levels in the same order.
		For Each periodo In periods
			If (Not Dados.ContainsKey(periodo)) Then
				Dados(periodo) = New List(Of AnoGenero)
			End If

			For Each ano In GetAnos()
				Dados(periodo).Add(New AnoGenero With {
					.TotalMasculino = DecAno.ContaAlunosAnoGenero(ano, GenderEnum.MASCULINO),
					.PercentagemPositivasMasculino = DecAno.PercentagemPositivasAnoGenero(ano, periodo, GenderEnum.MASCULINO),
					.TotalFeminino = DecAno.ContaAlunosAnoGenero(ano, GenderEnum.FEMININO),
					.PercentagemPositivasFeminino = DecAno.PercentagemPositivasAnoGenero(ano, periodo, GenderEnum.FEMININO),
					.IDAno = ano.ID
				})
			Next
		Next

		DataGeracao = Now

		ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid, GenerateKey(AnoLetivo))
	End Sub

	Private Sub Load()
		Dim obj As GraficoAnoGenero = ModelPersister.GetModels(Of GraficoAnoGenero)(GenerateKey(AnoLetivo)).FirstOrDefault.Value

		If (obj Is Nothing) Then
			Save()
		Else
			' Only Dados and DataGeracao are taken; ListaAnos stays empty until the next Save
			' fills it.
			Dados = obj.Dados
			DataGeracao = obj.DataGeracao
		End If
	End Sub

	Public Sub Reset() Implements IResetable.Reset
		' UpdateSource clears ListaAnos before Save, so the levels are read again from the new
		' warehouse.
		UpdateSource()
		Save()
	End Sub

	Public Sub UpdateSource() Implements IResetable.UpdateSource
		ListaAnos = Nothing
		WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
		DecAno = New DW.DataWareHouseAnoDec(WareHouse)
	End Sub
End Class
