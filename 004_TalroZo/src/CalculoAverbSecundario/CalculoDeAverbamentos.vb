Namespace CalculoAverbSecundario

    ''' <summary>
    ''' The year outcome of a regular secondary enrolment, by the rules of CalculoDeAverbamentos9128
    ''' (grades merged with the record, each subject's outcome, then the year's).
    ''' </summary>
    Public Class CalculoDeAverbamentos
        Private ReadOnly calculo As New CalculoDeAverbamentos9128

        Public ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
            Get
                Return calculo.disciplinas
            End Get
        End Property

        ''' <summary>
        ''' As CalculoDeAverbamentos9128.FillContext. A student whose years up to the 11th come from
        ''' a foreign equivalence is calculated without exams, as when the record ignores them.
        ''' </summary>
        Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula), habilitacoes As List(Of DTODisciplinaDaHabilitacao), anoLetivo As Integer, ignoraExame As Boolean, idAluno As Integer, equivalenciaEstrangeira11Ano As Boolean)
            calculo.FillContext(idAno, codigoInternoCurso, disciplinasMatricula, habilitacoes, anoLetivo, ignoraExame OrElse equivalenciaEstrangeira11Ano, idAluno)
        End Sub

        Public Function GetAverbamento() As AverbFinalMatricula
            Return calculo.GetAverbamento()
        End Function
    End Class

End Namespace
