' Holds one timetable slot for a date: its own key, the shift-offer and module-offer keys, the
' subject abbreviation, and the room's key and abbreviation. The constructor sets every value, and
' each property only reads or writes its private field with no validation.
Namespace DALDTOs
Public Class DTOHorarioDatasDetalhesProfij
	Private _PK_HorarioDatas As Integer
	Private _Fk_OfertaTurno As Integer
	Private _SiglaDisciplina As String
	Private _FK_Sala As Integer
	Private _AbreviaturaSala As String
	''' <summary>
	''' Kept alongside _Fk_OfertaTurno; the class sets both from the constructor and does nothing to
	''' relate them.
	''' </summary>
	Private _Fk_OfertaTurnoModulo As Integer

	Public Property PK_HorarioDatas() As Integer
		Get
			Return _PK_HorarioDatas
		End Get
		Set(ByVal value As Integer)
			_PK_HorarioDatas = value
		End Set
	End Property
	Public Property Fk_OfertaTurno() As Integer
		Get
			Return _Fk_OfertaTurno
		End Get
		Set(ByVal value As Integer)
			_Fk_OfertaTurno = value
		End Set
	End Property
	Public Property SiglaDisciplina() As String
		Get
			Return _SiglaDisciplina
		End Get
		Set(ByVal value As String)
			_SiglaDisciplina = value
		End Set
	End Property
	Public Property FK_Sala() As Integer
		Get
			Return _FK_Sala
		End Get
		Set(ByVal value As Integer)
			_FK_Sala = value
		End Set
	End Property
	Public Property AbreviaturaSala() As String
		Get
			Return _AbreviaturaSala
		End Get
		Set(ByVal value As String)
			_AbreviaturaSala = value
		End Set
	End Property
	Public Property Fk_OfertaTurnoModulo() As Integer
		Get
			Return _Fk_OfertaTurnoModulo
		End Get
		Set(ByVal value As Integer)
			_Fk_OfertaTurnoModulo = value
		End Set
	End Property

	''' <summary>
	''' Each argument is stored in the field of the same name, and strings are kept as given,
	''' Nothing included.
	''' </summary>
	Public Sub New(ByVal pkHorarioDatas As Integer, ByVal fkOfertaTurno As Integer, ByVal siglaDisciplina As String, ByVal fkSala As Integer, ByVal abreviaturaSala As String, ByVal fkOfertaTurnoModulo As Integer)
		_PK_HorarioDatas = pkHorarioDatas
		_Fk_OfertaTurno = fkOfertaTurno
		_SiglaDisciplina = siglaDisciplina
		_FK_Sala = fkSala
		_AbreviaturaSala = abreviaturaSala
		_Fk_OfertaTurnoModulo = fkOfertaTurnoModulo
	End Sub
End Class
End Namespace
