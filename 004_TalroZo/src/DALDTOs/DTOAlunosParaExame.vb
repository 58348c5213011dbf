' Carries one student's identification and class data for exam handling: document number, birth
' date and sex as text, school year and class, parents' names, class and enrolment keys, and two
' error flags. The constructor assigns every value once and does no validation or conversion.
Imports InovarDal

Namespace DALDTOs
Public Class DTOAlunosParaExame

#Region "Variaveis"
    ''' <summary>
    ''' The type is resolved through the InovarDal import; this class just keeps the reference it is
    ''' given.
    ''' </summary>
    Public Property IdentAluno As DALIDENT.IdentAluno
    Public Property PK_Aluno As Integer
    Public Property Pk_Turma As Integer
    Public Property NumBI As String
    Public Property LocBI As Integer
    Public Property Nome As String
    Public Property Nascimento As String
    Public Property Sexo As String
    Public Property Ano As String
    Public Property Turma As String
    Public Property Processo As String
    Public Property NomePai As String
    Public Property NomeMae As String
    Public Property PK_Matricula As Integer
    ''' <summary>
    ''' Nothing in this class computes the two error flags; they arrive through the constructor
    ''' already decided.
    ''' </summary>
    Public Property ErroNome As Boolean
    Public Property ErroTipoDoc As Boolean
    Public Property IdEscola As Integer
#End Region

#Region "Construtor"
    ''' <summary>
    ''' The integer keys pkTurma, idAluno and idMatricula sit near the end and share a type, so
    ''' swapping them compiles silently; callers must keep this order.
    ''' </summary>
    Public Sub New(nBI As String,
                    nLocBI As Integer,
                    nomeAluno As String,
                    dataNascimento As String,
                    sexotxt As String,
                    anoEscolar As String,
                    turmatxt As String,
                    proc As String,
                    nomedopai As String,
                    nomedamae As String,
                    pkTurma As Integer,
                    idAluno As Integer,
                    idMatricula As Integer,
                    erroNoNome As Boolean,
                    erroNoTipoDocumento As Boolean,
                    identificacao As DALIDENT.IdentAluno,
                    pkEscola As Integer)

        IdEscola = pkEscola
        IdentAluno = identificacao
        ErroNome = erroNoNome
        ErroTipoDoc = erroNoTipoDocumento
        PK_Matricula = idMatricula
        PK_Aluno = idAluno
        Pk_Turma = pkTurma
        NumBI = nBI
        LocBI = nLocBI
        Nome = nomeAluno
        Nascimento = dataNascimento
        Sexo = sexotxt
        Ano = anoEscolar
        Turma = turmatxt
        Processo = proc
        NomePai = nomedopai
        NomeMae = nomedamae
    End Sub
#End Region

End Class
End Namespace
