' Holds a student's identity for exam data: student key, name, process number and whether the
' student is external. It carries nothing about disciplines or grades.
Namespace DALDTOs
Public Class DTOExames2_3CicloNovoLayout

    Private _Fk_Aluno As Integer
    Private _Aluno As String
    Private _Processo As Integer
    Private _AlunoExterno As Boolean

    Public Property Fk_Aluno As Integer
        Get
            Return _Fk_Aluno
        End Get
        Set(value As Integer)
            _Fk_Aluno = value
        End Set
    End Property

    Public Property Aluno As String
        Get
            Return _Aluno
        End Get
        Set(value As String)
            _Aluno = value
        End Set
    End Property

    Public Property Processo As Integer
        Get
            Return _Processo
        End Get
        Set(value As Integer)
            _Processo = value
        End Set
    End Property

    Public Property AlunoExterno As Boolean
        Get
            Return _AlunoExterno
        End Get
        Set(value As Boolean)
            _AlunoExterno = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the four backing fields directly rather than going through the setters. FkAluno and
    ''' Processo are both Integer, so passing them in the wrong order still compiles.
    ''' </summary>
    Sub New(FkAluno As Integer, Aluno As String, Processo As Integer, AlunoExterno As Boolean)
        _Fk_Aluno = FkAluno
        _Aluno = Aluno
        _Processo = Processo
        _AlunoExterno = AlunoExterno
    End Sub
End Class
End Namespace
