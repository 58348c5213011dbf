' Holds one row of student results: year, class, student, subject, three term grades and an exam
' grade, all kept as text. The constructor fills all eight values. Each property only reads or
' writes its private backing field, with no validation or conversion, so blank or non-numeric
' grades pass through unchanged.
Namespace DALDTOs
Public Class DTOEstatisticaAlunos

#Region "Constructor"

    ''' <summary>
    ''' Construtor
    ''' </summary>
    Public Sub New(ano As String, turma As String, aluno As String, disciplina As String, nota1p As String, nota2p As String, nota3p As String, notaexame As String)
        ' Me. is needed here because VB names are case-insensitive, so a bare ano resolves to the
        ' parameter and Ano = ano would assign the parameter to itself. The grade parameters have
        ' different names (nota1p to Nota1, notaexame to Exame), so those lines can omit Me. for
        ' the first three grades.
        Me.Ano = ano
        Me.Turma = turma
        Me.Aluno = aluno
        Me.Disciplina = disciplina
        Nota1 = nota1p
        Nota2 = nota2p
        Nota3 = nota3p
        Me.Exame = notaexame
    End Sub


#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Every backing field starts as Nothing until the constructor or a setter assigns it.
    ''' </summary>
    Private _Ano As String
    Private _Turma As String
    Private _Aluno As String
    Private _Disciplina As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _Nota3 As String
    Private _Exame As String

    Public Property Ano() As String
        Get
            Return _Ano
        End Get
        Set(ByVal value As String)
            _Ano = value
        End Set
    End Property

    Public Property Turma() As String
        Get
            Return _Turma
        End Get
        Set(ByVal value As String)
            _Turma = value
        End Set
    End Property

    Public Property Aluno() As String
        Get
            Return _Aluno
        End Get
        Set(ByVal value As String)
            _Aluno = value
        End Set
    End Property

    Public Property Disciplina() As String
        Get
            Return _Disciplina
        End Get
        Set(ByVal value As String)
            _Disciplina = value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal value As String)
            _Nota1 = value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal value As String)
            _Nota2 = value
        End Set
    End Property

    Public Property Nota3() As String
        Get
            Return _Nota3
        End Get
        Set(ByVal value As String)
            _Nota3 = value
        End Set
    End Property

    Public Property Exame() As String
        Get
            Return _Exame
        End Get
        Set(ByVal value As String)
            _Exame = value
        End Set
    End Property

#End Region

End Class
End Namespace
