' Holds one record as plain properties: an integer key, integer foreign keys, two dates, start and
' end times kept as strings, and several numbering fields. All three constructors end in the
' twenty-argument one, which copies each argument into its property without checks. The shorter
' overloads pass 0 for whichever numbering arguments they lack. AulaConjunta and HorasSumario are
' not stored; they are worked out from the current property values on every read, so later changes
' to the setters show up in them.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOSumarios
    Public Property PK_ProfessorSumario As Integer
    Public Property FK_Professor As Integer
    Public Property DataSumario As Date
    Public Property FK_TempoLectivo As Integer
    Public Property FK_Turma As Integer
    Public Property FK_OfertaTurno As Integer
    Public Property FK_Disciplina As Integer
    Public Property NumeroSumario As Integer
    Public Property DescricaoSumario As String
    Public Property DataGravacao As Date
    Public Property FK_DistribuicaoModulo As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property SumarioAulasConjuntas As String
    Public Property TipoSumario As Integer
    Public Property NumeroTurno As Integer
    Public Property NumeroModulo As Integer
    Public Property NumeroSumarioAoModulo As Integer
    ''' <summary>
    ''' Double, unlike the other counters, so a fractional count such as 1.5 can be held.
    ''' </summary>
    Public Property NumeroTemposDoModulo As Double
    ''' <summary>
    ''' Set last by every constructor, from the SumarioNaoNumerado argument.
    ''' </summary>
    Public Property _SumarioNaoNumerado As Boolean
    ''' <summary>
    ''' True only when SumarioAulasConjuntas has at least one non-whitespace character; Nothing, ""
    ''' and "   " all give False.
    ''' </summary>
    Public ReadOnly Property AulaConjunta As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(SumarioAulasConjuntas)
        End Get
    End Property
    ''' <summary>
    ''' Joins the two time strings with " - ", so "08:00" and "09:30" give "08:00 - 09:30"; VB
    ''' string + treats Nothing as empty, so a missing HoraInicio gives " - 09:30".
    ''' </summary>
    Public ReadOnly Property HorasSumario As String
        Get
            Return HoraInicio + " - " + HoraTermo
        End Get
    End Property

    ''' <summary>
    ''' Short overload: forwards everything and supplies 0 for turn number, module number, summary
    ''' number within the module and module period count.
    ''' </summary>
    Public Sub New(pkProfessorSumario As Integer, fkProfessor As Integer, dataSumario As Date, fkTempoLectivo As Integer, fkTurma As Integer, fkOfertaTurno As Integer, fkDisciplina As Integer, numeroSumario As Integer, descricaoSumario As String, dataGravacao As Date, fkDistribuicaoModulo As Integer, horaInicio As String, horaTermo As String, sumarioAulasConjuntas As String, tipoSumario As Integer, SumarioNaoNumerado As Boolean)
        Me.New(pkProfessorSumario, fkProfessor, dataSumario, fkTempoLectivo, fkTurma, fkOfertaTurno, fkDisciplina, numeroSumario, descricaoSumario, dataGravacao, fkDistribuicaoModulo, horaInicio, horaTermo, sumarioAulasConjuntas, tipoSumario, 0, 0, 0, 0, SumarioNaoNumerado)
    End Sub
    ''' <summary>
    ''' Keeps the given turn and module numbers but sets summary number within the module and module
    ''' period count to 0.
    ''' </summary>
    Public Sub New(pkProfessorSumario As Integer, fkProfessor As Integer, dataSumario As Date, fkTempoLectivo As Integer, fkTurma As Integer, fkOfertaTurno As Integer, fkDisciplina As Integer, numeroSumario As Integer, descricaoSumario As String, dataGravacao As Date, fkDistribuicaoModulo As Integer, horaInicio As String, horaTermo As String, sumarioAulasConjuntas As String, tipoSumario As Integer, nturno As Integer, numModulo As Integer, SumarioNaoNumerado As Boolean)
        Me.New(pkProfessorSumario, fkProfessor, dataSumario, fkTempoLectivo, fkTurma, fkOfertaTurno, fkDisciplina, numeroSumario, descricaoSumario, dataGravacao, fkDistribuicaoModulo, horaInicio, horaTermo, sumarioAulasConjuntas, tipoSumario, nturno, numModulo, 0, 0, SumarioNaoNumerado)
    End Sub
    ''' <summary>
    ''' Assigns each argument to the matching property. Parameter names nturno and numModulo map to
    ''' NumeroTurno and NumeroModulo.
    ''' </summary>
    Public Sub New(pkProfessorSumario As Integer, fkProfessor As Integer, dataSumario As Date, fkTempoLectivo As Integer, fkTurma As Integer, fkOfertaTurno As Integer, fkDisciplina As Integer, numeroSumario As Integer, descricaoSumario As String, dataGravacao As Date, fkDistribuicaoModulo As Integer, horaInicio As String, horaTermo As String, sumarioAulasConjuntas As String, tipoSumario As Integer, nturno As Integer, numModulo As Integer, numeroSumarioAoModulo As Integer, numeroTemposDoModulo As Double, SumarioNaoNumerado As Boolean)
        Me.PK_ProfessorSumario = pkProfessorSumario
        Me.FK_Professor = fkProfessor
        Me.DataSumario = dataSumario
        Me.FK_TempoLectivo = fkTempoLectivo
        Me.FK_Turma = fkTurma
        Me.FK_OfertaTurno = fkOfertaTurno
        Me.FK_Disciplina = fkDisciplina
        Me.NumeroSumario = numeroSumario
        Me.DescricaoSumario = descricaoSumario
        Me.DataGravacao = dataGravacao
        Me.FK_DistribuicaoModulo = fkDistribuicaoModulo
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.SumarioAulasConjuntas = sumarioAulasConjuntas
        Me.TipoSumario = tipoSumario
        Me.NumeroTurno = nturno
        Me.NumeroModulo = numModulo
        Me.NumeroSumarioAoModulo = numeroSumarioAoModulo
        Me.NumeroTemposDoModulo = numeroTemposDoModulo
        Me._SumarioNaoNumerado = SumarioNaoNumerado
    End Sub
End Class
End Namespace
