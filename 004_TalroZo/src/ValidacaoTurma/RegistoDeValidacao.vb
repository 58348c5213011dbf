Namespace ValidacaoTurma
Public Class RegistoDeValidacao
    Public Property NomeAluno As String
    Public Property Processo As Integer
    Public Property Turma As String
    Public Property AnoLectivo As Integer
    Public Property AnoTurma As Integer
    Public Property Anomalia As Anomalias
    ''' <summary>
    ''' Class year comes before school year here, unlike the property order; both are Integer, so
    ''' swapped arguments still compile.
    ''' </summary>
    Public Sub New(aluno As String, nproc As Integer, nometurma As String, ano_turma As Integer, ano_lectivo As Integer, tipoAnomalia As Anomalias)
        NomeAluno = aluno
        Processo = nproc
        Me.Turma = nometurma
        AnoLectivo = ano_lectivo
        AnoTurma = ano_turma
        Anomalia = tipoAnomalia
    End Sub
End Class
End Namespace
