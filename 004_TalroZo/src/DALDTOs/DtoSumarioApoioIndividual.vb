' Represents the summary of one individual support lesson and turns its date plus its text start
' and end times into full Date values. Fields are set by either constructor or directly through
' the auto-properties. DataInicio and DataTermo read DataSumario together with HoraInicio or
' HoraTermo on each call.
Namespace DALDTOs
    Public Class DtoSumarioApoioIndividual

        Public Property Pk_SumarioApoio As Integer
        Public Property Fk_ProfessorAulasApoio As Integer
        Public Property DataSumario As Date
        Public Property DataSumarioTexto As String
        Public Property NumeroSumario As Integer
        Public Property DescricaoSumario As String
        Public Property DataGravacao As Date
        Public Property Grupo As String
        Public Property Fk_Professor As Integer
        Public Property Fk_Disciplina As Integer
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Disciplina As String
        ''' <summary>
        ''' NovoLimite, Faltas and the two sumarioSemNumeracao flags are set by neither constructor,
        ''' so they start as False until assigned.
        ''' </summary>
        Public Property NovoLimite As Boolean
        Public Property Faltas As Boolean
        Public Property sumarioSemNumeracao() As Boolean
        Public Property sumarioSemNumeracaoPelaGestao() As Boolean

        Public Sub New(PKSumarioApoio As Integer, FKProfessorAulasApoio As Integer, DataSumario As Date, DataSumarioTexto As String, NumeroSumario As Integer,
                       DescricaoSumario As String, DataGravacao As Date, Grupo As String, FKProfessor As Integer, FKDisciplina As Integer,
                       ByVal horaInicio As String, ByVal horaTermo As String, disciplina As String)
            Me.Pk_SumarioApoio = PKSumarioApoio
            Me.Fk_ProfessorAulasApoio = FKProfessorAulasApoio
            Me.DataSumario = DataSumario
            Me.DataSumarioTexto = DataSumarioTexto
            Me.NumeroSumario = NumeroSumario
            Me.DescricaoSumario = DescricaoSumario
            Me.DataGravacao = DataGravacao
            Me.Grupo = Grupo
            Me.Fk_Professor = FKProfessor
            Me.Fk_Disciplina = FKDisciplina
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.Disciplina = disciplina

        End Sub

        ''' <summary>
        ''' Nothing for a Date gives Date.MinValue, and both times default to "00:00", so on a fresh
        ''' instance DataInicio and DataTermo both pass "00:00" to AddTime on Date.MinValue.
        ''' </summary>
        Public Sub New()
            Me.Pk_SumarioApoio = 0
            Me.Fk_ProfessorAulasApoio = 0
            Me.DataSumario = Nothing
            Me.DataSumarioTexto = ""
            Me.NumeroSumario = 0
            Me.DescricaoSumario = ""
            Me.DataGravacao = Nothing
            Me.Grupo = ""
            Me.Fk_Professor = 0
            Me.Fk_Disciplina = 0
            Me.HoraInicio = "00:00"
            Me.HoraTermo = "00:00"
            Me.Disciplina = ""
        End Sub
        Public Function DataInicio() As Date
            ' Taking .Date first drops any time already held in DataSumario, so only HoraInicio
            ' sets the time; DataTermo does the same with HoraTermo.
            Return Me.DataSumario.Date.AddTime(HoraInicio)
        End Function

        Public Function DataTermo() As Date
            Return Me.DataSumario.Date.AddTime(HoraTermo)
        End Function
    End Class

End Namespace
