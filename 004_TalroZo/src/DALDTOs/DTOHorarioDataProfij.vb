' Pairs a date with the timetable slots scheduled on it.
Namespace DALDTOs
Public Class DtoHorarioDataProfij
	Private _Data As DateTime
	Public Property Data() As DateTime
		Get
			Return _Data
		End Get
		Set(ByVal value As DateTime)
			_Data = value
		End Set
	End Property
	Public ReadOnly Property naoHaAulas() As Boolean
		Get
			' The holiday check runs on every read with a new UtilService, so the result is never
			' cached.
			Dim _util As New GLOBAL_.UtilService
			Return _util.DiaFeriado(_Data)
		End Get
	End Property
	Private _DetalhesHorario As List(Of DTOHorarioDatasDetalhesProfij)
	Public Property DetalhesHorario() As List(Of DTOHorarioDatasDetalhesProfij)
		Get
			Return _DetalhesHorario
		End Get
		Set(ByVal value As List(Of DTOHorarioDatasDetalhesProfij))
			_DetalhesHorario = value
		End Set
	End Property

	Public Sub New()
		' The list starts empty, so callers can add slots without a null check.
		_DetalhesHorario = New List(Of DTOHorarioDatasDetalhesProfij)
	End Sub
End Class
End Namespace
