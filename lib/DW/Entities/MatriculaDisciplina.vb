Namespace Entities

    ''' <summary>
    ''' A student's enrolment in one discipline: its grades by moment, absences and behaviour records.
    ''' </summary>
    Public Class MatriculaDisciplina

        Public Property Code As Integer
        Public Property Disciplina As String
        Public Property Sigla As String
        Public Property Situacao As RegistrationSituationEnum
        Public Property OpcaoDisciplinar As String
        Public Property DataSituacao As Date
        Public Property IDTurma As Integer
        Public Property ComplementoCurricular As Boolean
        Public Property Ordem As Integer
        Public Property Evaluations As New List(Of Nota)
        Public Property Faltas As New List(Of Falta)
        Public Property Comportamentos As New List(Of Comportamento)

        Public Sub New(disciplina As String, sigla As String, situacao As RegistrationSituationEnum, opcaoDisciplinar As String,
                       dataSituacao As Date, idTurma As Integer, complementoCurricular As Boolean, ordem As Integer)
            Me.Disciplina = disciplina
            Me.Sigla = sigla
            Me.Situacao = situacao
            Me.OpcaoDisciplinar = opcaoDisciplinar
            Me.DataSituacao = dataSituacao
            Me.IDTurma = idTurma
            Me.ComplementoCurricular = complementoCurricular
            Me.Ordem = ordem
        End Sub

        Public ReadOnly Property Nome As String
            Get
                Return Disciplina
            End Get
        End Property

        ''' <summary>
        ''' Sets the grade of a moment as given under the organisation's period; a later grade for the same
        ''' moment and period replaces the earlier one.
        ''' </summary>
        Public Sub SetRate(period As PeriodsEnum, periodOrg As PeriodsOrgEnum, rate As String, positive As Boolean, alinea As String)
            Evaluations.RemoveAll(Function(x) x.Period = period AndAlso x.PeriodOrg = periodOrg)
            Evaluations.Add(New Nota(period, periodOrg, rate, positive, alinea))
        End Sub

        ''' <summary>
        ''' Sets the grade of a module (its name, code and order) given in the moment; a later grade of the
        ''' same module, moment and period replaces the earlier one, the other modules' grades stay.
        ''' </summary>
        Public Sub SetRate(period As PeriodsEnum, periodOrg As PeriodsOrgEnum, rate As String, positive As Boolean, alinea As String,
                           modulo As String, moduloCodigo As String, ordem As Integer)
            Evaluations.RemoveAll(Function(x) x.Period = period AndAlso x.PeriodOrg = periodOrg AndAlso x.ModuloCodigo = moduloCodigo)
            Evaluations.Add(New Nota(period, periodOrg, rate, positive, alinea) With {.Modulo = modulo, .ModuloCodigo = moduloCodigo, .Ordem = ordem})
        End Sub

        ''' <summary>The first grade of the moment that is not empty, or Nothing.</summary>
        Public Function GetEvaluation(period As PeriodsEnum) As Nota
            Return Evaluations.FirstOrDefault(Function(x) x.Period = period AndAlso Not x.IsEmpty)
        End Function

        ''' <summary>The moment's grade as a number, or Nothing when it has none or it is not numeric.</summary>
        Public Function GetRate(period As PeriodsEnum) As Double?
            Dim nota = GetEvaluation(period)
            Return If(nota Is Nothing, Nothing, Utils.RateToDouble(nota.Classification))
        End Function

        Public Sub AddAbsence(day As Date, horaInicio As String, horaTermo As String, type As AbsenceTypeEnum)
            Faltas.Add(New Falta With {.Day = day, .HoraInicio = horaInicio, .HoraTermo = horaTermo, .Type = type})
        End Sub

        ''' <summary>An absence of a vocational module: its record's id and the module's code and name.</summary>
        Public Sub AddAbsence(id As Integer, day As Date, horaInicio As String, horaTermo As String, type As AbsenceTypeEnum,
                              moduloCodigo As String, modulo As String)
            Faltas.Add(New Falta With {.Id = id, .Day = day, .HoraInicio = horaInicio, .HoraTermo = horaTermo, .Type = type,
                                       .ModuloCodigo = moduloCodigo, .Modulo = modulo})
        End Sub

        Public Sub AddComportamento(data As Date, positivo As Boolean)
            Comportamentos.Add(New Comportamento With {.Data = data, .Positivo = positivo})
        End Sub

    End Class

End Namespace

''' <summary>
''' A grade: the moment and the organisation's period it was given in, the grade (numeric or
''' qualitative), whether it is positive, and its alinea.
''' </summary>
Public Class Nota
    Public Property Period As PeriodsEnum
    Public Property PeriodOrg As PeriodsOrgEnum
    Public Property Classification As String
    Public Property Positive As Boolean
    Public Property Alinea As String
    ''' <summary>The module of a vocational grade (name, code, order); Nothing and 0 otherwise.</summary>
    Public Property Modulo As String
    Public Property ModuloCodigo As String
    Public Property Ordem As Integer

    Public Sub New(period As PeriodsEnum, periodOrg As PeriodsOrgEnum, classification As String, positive As Boolean, alinea As String)
        Me.Period = period
        Me.PeriodOrg = periodOrg
        Me.Classification = classification
        Me.Positive = positive
        Me.Alinea = alinea
    End Sub

    ''' <summary>Whether neither the grade nor the alinea holds anything.</summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Utils.ISEmptyRate(Classification) AndAlso Utils.ISEmptyRate(Alinea)
        End Get
    End Property
End Class

Public Class Falta
    Public Property Day As Date
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property Type As AbsenceTypeEnum
    ''' <summary>The absence record's id and the vocational module's code and name (0 and Nothing otherwise).</summary>
    Public Property Id As Integer
    Public Property ModuloCodigo As String
    Public Property Modulo As String
End Class

Public Class Comportamento
    Public Property Data As Date
    Public Property Positivo As Boolean
End Class

