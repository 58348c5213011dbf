' Carries one student row for a meeting-history listing: the meeting-history id, process number,
' student and enrolment ids, name, age and order number in the class, the guardian's name and
' email, institutional email data and a status text. The constructor copies every argument into
' its matching property. Historico is worked out on each read from the Email and Impresso flags,
' so it follows any later change to either flag.
Namespace DALDTOs
Public Class DTOAlunoReuniaoEncEdc

    Public Property PK_ReuniaoHistorico As Int32
    Public Property Processo As Integer
    Public Property FK_Aluno As Integer
    Public Property Nome As String
    Public Property Email As Boolean
    Public Property Impresso As Boolean
    Public Property EmailEncEdc As String
    Public Property Idade As Int32
    Public Property NomeEncEdc As String
    Public Property NumOrdemTurma As Int32
    Public Property FK_Matricula As Integer

    Public Property _EmailEncEdcInstitucional As String

    Public Property _EmailInstitucional As Boolean

    Public ReadOnly Property Historico As String
        Get
            ' Gives "E/I" when both flags are True, "E" for Email only, "I" for Impresso only, and
            ' "" when both are False; the slash is added only when both are set.
            Return If(Email, "E", "") & If(Email AndAlso Impresso, "/", "") & If(Impresso, "I", "")
        End Get
    End Property


    ''' <summary>
    ''' The empty default applies only to instances built without this constructor, because the
    ''' constructor always overwrites it with the value passed in, even when that value is Nothing.
    ''' </summary>
    Public Property Situacao As String = ""

    ''' <summary>
    ''' Parameter order differs from property order: nomeEncEdc comes before idade. Positional
    ''' callers must keep that order, because swapping them would not compile (String and Integer)
    ''' only when Option Strict is on.
    ''' </summary>
    Public Sub New(pkReuniaoHistorico As Integer, _
                   processo As Integer,
                   fkAluno As Integer,
                   nome As String,
                   email As Boolean,
                   impresso As Boolean,
                   emailEncEdc As String,
                   nomeEncEdc As String, _
                   idade As Integer, _
                   numOrdemTurma As Integer,
                   fkMatricula As Integer,
                   EmailEncEdcInstitucional As String,
                   EmailInstitucional As Boolean,
                   situacao As String)
        Me.FK_Matricula = fkMatricula
        Me.PK_ReuniaoHistorico = pkReuniaoHistorico
        Me.Processo = processo
        Me.FK_Aluno = fkAluno
        Me.Nome = nome
        Me.Email = email
        Me.Impresso = impresso
        Me.EmailEncEdc = emailEncEdc
        Me.Idade = idade
        Me.NomeEncEdc = nomeEncEdc
        Me.NumOrdemTurma = numOrdemTurma
        Me._EmailEncEdcInstitucional = EmailEncEdcInstitucional
        Me._EmailInstitucional = EmailInstitucional
        Me.Situacao = situacao
    End Sub
End Class
End Namespace
