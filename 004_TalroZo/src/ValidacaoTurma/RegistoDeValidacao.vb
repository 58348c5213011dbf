' Holds one validation finding for a student in a class: identity, class, years and anomaly kind.
' The student's identity record is loaded from the process number on first access and then cached,
' and Pk_Aluno reads through that record.
Namespace ValidacaoTurma
Public Class RegistoDeValidacao
    Public Property NomeAluno As String
    Public Property Processo As Integer
    Public Property Turma As String
    Public Property AnoLectivo As Integer
    Public Property AnoTurma As Integer
    Public Property Anomalia As Anomalias

    Private _identAluno As InovarDal.DALIDENT.IdentAluno
    ''' <summary>
    ''' The student of the record, found by its process number (read once).
    ''' </summary>
    Public ReadOnly Property IdentAluno As InovarDal.DALIDENT.IdentAluno
        Get
            ' The lookup uses Processo as it is at first access, so changing Processo later does
            ' not refresh the cached record.
            If _identAluno Is Nothing Then _identAluno = New InovarDal.DALIDENT.IdentAluno(InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, Processo)
            Return _identAluno
        End Get
    End Property

    Public ReadOnly Property Pk_Aluno As Integer
        Get
            Return IdentAluno.Pk_IdentAluno
        End Get
    End Property
    ''' <summary>
    ''' Callers must pass the class year before the school year.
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
