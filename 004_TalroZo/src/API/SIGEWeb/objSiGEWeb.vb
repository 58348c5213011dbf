' Plain data holders for a timetable result. responseHorarios wraps a success flag and message
' around a list of objHorario. Each objHorario holds one enrolment's school year and user ID with
' a list of objCelulaHorario slots, and each slot refers to an objSala and an objDisciplina. The
' types carry no logic: every constructor only assigns its arguments to properties, and lists are
' stored by reference as passed, so a Nothing list stays Nothing.
Imports Horarios

Namespace API.SIGEWeb
    Public Class responseHorarios
        Public Property Response As Boolean
        Public Property Message As String
        Public Property Horarios As List(Of objHorario)

        Public Sub New(ByVal Response As Boolean, ByVal Message As String, ByVal Horarios As List(Of objHorario))
            Me.Response = Response
            Me.Message = Message
            Me.Horarios = Horarios
        End Sub
    End Class

    Public Class objHorario
        Public Property AnoLetivo As Integer
        Public Property UtilizadorExternalID As String
        Public Property CelulaHorario As List(Of objCelulaHorario)
        Public Property IdMatricula As Integer

        Public Sub New(ByVal anoLetivo As Integer, ByVal UtilizadorExternalID As String, ByVal idMatricula As Integer, ByVal CelulaHorario As List(Of objCelulaHorario))
            Me.AnoLetivo = anoLetivo
            Me.UtilizadorExternalID = UtilizadorExternalID
            Me.IdMatricula = idMatricula
            Me.CelulaHorario = CelulaHorario
        End Sub
    End Class

    Public Class objCelulaHorario
        ''' <summary>
        ''' HoraInicio and HoraTermo are full Date values, and the constructor does not check that
        ''' HoraTermo comes after HoraInicio.
        ''' </summary>
        Public Property HoraInicio As Date
        Public Property HoraTermo As Date
        Public Property Dia As DiaSemana
        Public Property Sala As objSala
        Public Property Disciplina As objDisciplina
        ''' <summary>
        ''' One slot can list several teachers, and an empty or Nothing list is accepted unchanged.
        ''' </summary>
        Public Property ProfessorExternalID As List(Of String)
        Public Property ExternalID As String
        ''' <summary>
        ''' Tipo is not a constructor parameter, so every slot built through New starts as
        ''' TipoHorario.Aulas until a caller assigns another value. Descricao likewise stays Nothing
        ''' unless it is set afterwards.
        ''' </summary>
        Public Property Tipo As TipoHorario = TipoHorario.Aulas
        Public Property Descricao As String

        Public Sub New(ByVal HoraInicio As Date, ByVal HoraTermo As Date, ByVal Dia As DiaSemana, ByVal Sala As objSala, ByVal Disciplina As objDisciplina, ByVal ProfessorExternalID As List(Of String), ByVal ExternalID As String)
            Me.HoraInicio = HoraInicio
            Me.HoraTermo = HoraTermo
            Me.Dia = Dia
            Me.Sala = Sala
            Me.Disciplina = Disciplina
            Me.ProfessorExternalID = ProfessorExternalID
            Me.ExternalID = ExternalID
        End Sub
    End Class

    Public Class objSala
        Public Property ExternalID As String
        Public Property Nome As String

        Public Sub New(ByVal ExternalID As String, ByVal Nome As String)
            Me.ExternalID = ExternalID
            Me.Nome = Nome
        End Sub
    End Class

    Public Class objDisciplina
        Public Property ExternalID As String
        Public Property Nome As String
        Public Property Sigla As String

        Public Sub New(ByVal ExternalID As String, ByVal Nome As String, ByVal Sigla As String)
            Me.ExternalID = ExternalID
            Me.Nome = Nome
            Me.Sigla = Sigla
        End Sub
    End Class
End Namespace
