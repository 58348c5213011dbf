' Holds one student of a class with the student's and the EE's personal and institutional e-mail
' addresses, all set at once by its one constructor.
Namespace DALDTOs
Public Class DTOAlunoTurmaParaEmail

    ''' <summary>
    ''' The constructor sets neither Selected nor Observacoes, so a new object starts as False and
    ''' Nothing until a caller assigns them.
    ''' </summary>
    Public Property Selected() As Boolean
    Public Property Observacoes() As String
    Public Property NumOrdem() As Integer
    Public Property FK_Aluno() As Integer
    Public Property NomeAluno() As String
    Public Property Processo() As Integer
    Public Property Idade_Aluno() As Integer
    Public Property IDMatricula() As Integer

    Public Property Email_Aluno() As String
    Public Property Email_Aluno_Institucional() As String
    Public Property Nome_EE() As String
    Public Property Email_EE() As String
    Public Property Email_EE_Institucional() As String

    Public Property PK_Turma() As Integer

    Public Property Situacao() As String

    ''' <summary>
    ''' Several arguments feed properties with other names: OrdemNaTurma goes to NumOrdem, Aluno to
    ''' NomeAluno and PKMatricula to IDMatricula. The institutional e-mails come after pkturma
    ''' rather than beside the personal ones, and a swapped string argument would still compile.
    ''' </summary>
    Public Sub New(OrdemNaTurma As Integer, FKAluno As Integer, Aluno As String, NumeroProcesso As Integer, IdadeAluno As Integer,
                   PKMatricula As Integer, EmailAluno As String, NomeEE As String, EmailEE As String, pkturma As Integer,
                   emailAlunoInstitucional As String, emailEEInstitucional As String, situacao As String)

        Me.NumOrdem = OrdemNaTurma
        Me.FK_Aluno = FKAluno
        Me.NomeAluno = Aluno
        Me.Processo = NumeroProcesso
        Me.Idade_Aluno = IdadeAluno
        Me.IDMatricula = PKMatricula
        Me.Email_Aluno = EmailAluno
        Me.Nome_EE = NomeEE
        Me.Email_EE = EmailEE
        Me.PK_Turma = pkturma
        Me.Email_Aluno_Institucional = emailAlunoInstitucional
        Me.Email_EE_Institucional = emailEEInstitucional
        Me.Situacao = situacao
    End Sub

End Class
End Namespace
