' Builds, for AnoLetivo, a table of PercentagemPositivasTurmaDisciplinaNivel values per class and
' discipline for levels Y1 to Y4, and keeps it in ModelPersister. Init gets the warehouse for
' AnoLetivo, EscolaAcores and NIFEscola, wraps it in the two decorators and calls Load, which
' reuses a stored copy or else runs Save. Save walks levels, then classes, then disciplines, using
' the lazily cached lists. Reset refreshes the source, drops those caches and rebuilds and stores
' the table.
Imports DW

Public Class GraficoAnoDisciplinasNivel
	Implements IResetable

	''' <summary>
	''' One row per class and discipline pair; the four percentage fields hold P1, P2, P3 and FA in
	''' that order.
	''' </summary>
	Public Class AnoDisciplina
		Public Property IDAno As Integer
		Public Property Turma As String
		Public Property Disciplina As String
		Public Property IDEscola As Integer
		Public Property NomeEscola As String
		Public Property PercentagemPositivasPorTurma1P As Double
		Public Property PercentagemPositivasPorTurma2P As Double
		Public Property PercentagemPositivasPorTurma3P As Double
		Public Property PercentagemPositivasPorTurma4P As Double
	End Class

	Public Property AnoLetivo As Integer
	Public Property DataGeracao As Date
	''' <summary>
	''' Starts empty so Save can clear it on a fresh object; Load swaps in the stored list instead.
	''' </summary>
	Public Property Dados As List(Of AnoDisciplina) = New List(Of AnoDisciplina)
	Public Property EscolaAcores As Boolean
	Public Property NIFEscola As String

	Private ListaAnosNivel As List(Of DW.LevelEnum)
	Private ListaDeTurmas As List(Of DW.Entities.Classe)
	Private ListaDeDisciplinasTurma As Dictionary(Of DW.Entities.Classe, List(Of String))

	Private DecAno As DW.DataWareHouseAnoDec
	Private DecTurma As DW.DataWareHouseTurmaDec
	Private WareHouse As DW.WareHouse

    Private LevelsToShow As LevelEnum()

    ''' <summary>
    ''' Leaves the warehouse and decorators unset, so Init must run before any Get method, Save or
    ''' Reset.
    ''' </summary>
    Public Sub New()
    End Sub

	Public Sub New(anoLetivoValor As Integer, escolaAcoresValor As Boolean, nifEscolaValor As String)
		Init(anoLetivoValor, escolaAcoresValor, nifEscolaValor)
	End Sub

	Public Sub Init(anoLetivoValor As Integer, escolaAcoresValor As Boolean, nifEscolaValor As String) Implements IResetable.Init
		AnoLetivo = anoLetivoValor
		NIFEscola = nifEscolaValor
		EscolaAcores = escolaAcoresValor

        ' Every level list below is cut down to this Y1 to Y4 range.
        LevelsToShow = LevelEnum.GetLevelsBetween(LevelEnum.Y1, LevelEnum.Y4).ToArray

        WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, nifEscolaValor)
		DecAno = New DW.DataWareHouseAnoDec(WareHouse)
		DecTurma = New DW.DataWareHouseTurmaDec(WareHouse)

		Load()
	End Sub

	Public Function GetAnosNivel() As List(Of DW.LevelEnum)
        ' Built on first use. UpdateSource alone does not clear it; Reset does, so it is rebuilt
        ' from the current warehouse.
        If (ListaAnosNivel Is Nothing) Then
            ' Intersect keeps only levels that are also in LevelsToShow, without duplicates, in
            ' the order DecTurma returns them.
            ListaAnosNivel = DecTurma.GetLevelsByNivel.Intersect(LevelsToShow).ToList
        End If

        Return ListaAnosNivel
    End Function

	Public Function GetTurmas() As List(Of DW.Entities.Classe)
		If (ListaDeTurmas Is Nothing) Then
			' Holds the classes for all shown levels until Reset clears it.
			ListaDeTurmas = DecTurma.GetClasses(LevelsToShow)
		End If

		Return ListaDeTurmas
	End Function

	Public Function GetTurmasDoAno(ano As DW.LevelEnum) As List(Of DW.Entities.Classe)
		' Builds a new list on each call from the cached classes whose Level equals ano.
		Return GetTurmas().Where(Function(x) x.Level.Equals(ano)).ToList
	End Function

	Public Function GetDisciplinasTurma(turma As DW.Entities.Classe) As List(Of String)
		' Entries are filled one class at a time and are cleared by Reset.
		If (ListaDeDisciplinasTurma IsNot Nothing AndAlso ListaDeDisciplinasTurma.ContainsKey(turma)) Then
			Return ListaDeDisciplinasTurma(turma)
		Else
			If (ListaDeDisciplinasTurma Is Nothing) Then
				ListaDeDisciplinasTurma = New Dictionary(Of DW.Entities.Classe, List(Of String))
			End If

			' The warehouse is asked only the first time a class is requested; later calls reuse
			' the stored list.
			ListaDeDisciplinasTurma(turma) = WareHouse.GetDisciplines(turma.ID, turma.TipoEnsino)

			Return ListaDeDisciplinasTurma(turma)
		End If
	End Function

	Private Function GenerateKey(ano As Integer) As String
		' The key holds only the type name and the year, so NIFEscola and EscolaAcores do not
		' change which stored model is found.
		Return Me.GetType.FullName & "#" & ano
	End Function

	Function GetDisciplinasAnoNivel(ano As LevelEnum) As List(Of String)
		' Always asks for regular teaching in period P1.
		Return DecTurma.GetDisciplinasDoAnoAluno(ano, DW.TipoEnsino.REGULAR, DW.PeriodsEnum.P1)
	End Function

	Private Sub Save()
		Dados.Clear()

		' Calling GetAnosNivel here also fills ListaAnosNivel, which the year-name lookup below
		' reads directly.
		For Each anoNivel In GetAnosNivel()
			For Each turma In DecTurma.GetTurmaDoAnoAluno(anoNivel, DW.TipoEnsino.REGULAR, DW.PeriodsEnum.P1)
				For Each disciplina In GetDisciplinasAnoNivel(anoNivel)

                    ' A discipline of the level is skipped for any class whose own discipline list
                    ' lacks it.
                    If (GetDisciplinasTurma(turma).Contains(disciplina)) Then
                        Dim nomeAno As String = ""
                        ' A class listed under a level other than its own AnoID gets its own
                        ' year's NomeReduzido and a space put before its name, so class "A" from a
                        ' year with short name "X" shows as "X A".
                        If (anoNivel.ID <> turma.AnoID) Then
                            nomeAno = ListaAnosNivel.FirstOrDefault(Function(x) x.ID = turma.AnoID).NomeReduzido & " "
                        End If

                        Dados.Add(New AnoDisciplina With {
                             .Turma = nomeAno & turma.Nome,
                             .PercentagemPositivasPorTurma1P = DecTurma.PercentagemPositivasTurmaDisciplinaNivel(turma.ID, disciplina, DW.PeriodsEnum.P1, DW.TipoEnsino.REGULAR, anoNivel).ToString("0.00"),
                             .PercentagemPositivasPorTurma2P = DecTurma.PercentagemPositivasTurmaDisciplinaNivel(turma.ID, disciplina, DW.PeriodsEnum.P2, DW.TipoEnsino.REGULAR, anoNivel).ToString("0.00"),
                             .PercentagemPositivasPorTurma3P = DecTurma.PercentagemPositivasTurmaDisciplinaNivel(turma.ID, disciplina, DW.PeriodsEnum.P3, DW.TipoEnsino.REGULAR, anoNivel).ToString("0.00"),
                             .PercentagemPositivasPorTurma4P = DecTurma.PercentagemPositivasTurmaDisciplinaNivel(turma.ID, disciplina, DW.PeriodsEnum.FA, DW.TipoEnsino.REGULAR, anoNivel).ToString("0.00"),
                             .IDAno = anoNivel.ID,
							 .Disciplina = disciplina,
							 .IDEscola = 0,
							.NomeEscola = turma.Escola
						 })
                    End If

                Next
			Next
		Next

		DataGeracao = Now

		' Each save gets a fresh Guid but the same key supplement, which is what Load searches by.
		ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid, GenerateKey(AnoLetivo))
	End Sub

	Private Sub Load()
		' When nothing is stored under the key, the default entry carries no Value, so obj is
		' Nothing and Save builds the data.
		Dim obj As GraficoAnoDisciplinasNivel = ModelPersister.GetModels(Of GraficoAnoDisciplinasNivel)(GenerateKey(AnoLetivo)).FirstOrDefault.Value

		If (obj Is Nothing) Then
			Save()
		Else
			' Only Dados and DataGeracao are copied; the cached lists stay empty until a Get
			' method fills them.
			Dados = obj.Dados
			DataGeracao = obj.DataGeracao
		End If
	End Sub

	Public Sub Reset() Implements IResetable.Reset
		' The source is refreshed first so the cleared caches and Save read from the new
		' warehouse.
		UpdateSource()
		ListaAnosNivel = Nothing
		ListaDeTurmas = Nothing
		ListaDeDisciplinasTurma = Nothing
		Save()
	End Sub

	Public Sub UpdateSource() Implements IResetable.UpdateSource
		WareHouse = DataWareHouseMemoryCache.GetWH(AnoLetivo, EscolaAcores, NIFEscola)
		DecAno = New DW.DataWareHouseAnoDec(WareHouse)
		DecTurma = New DW.DataWareHouseTurmaDec(WareHouse)
	End Sub
End Class
