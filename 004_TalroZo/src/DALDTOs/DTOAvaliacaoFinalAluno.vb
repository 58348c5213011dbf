' Immutable record for one subject's final assessment row for a student: the subject key and name,
' a grade, an ordering value, a ComponenteCEF category and a final grade. The constructor sets all
' six values once and read-only properties expose them, so any change needs a new instance. Both
' grades are kept as strings and are never parsed.
Imports TalroZo.EnsinoBasico

Namespace DALDTOs
Public Class DTOAvaliacaoFinalAluno

    Private _PK_Disciplina As Integer
    Private _Disciplina As String
    Private _Nota As String
    Private _Ordem As Integer
    Private _Categoria As ComponenteCEF
    Private _NotaFinal As String

    Public ReadOnly Property PK_Disciplina As Integer
        Get
            Return _PK_Disciplina
        End Get
    End Property

    Public ReadOnly Property Disciplina As String
        Get
            Return _Disciplina
        End Get
    End Property

    Public ReadOnly Property Nota As String
        Get
            Return _Nota
        End Get
    End Property
    Public ReadOnly Property Ordem As Integer
        Get
            Return _Ordem
        End Get
    End Property
    Public ReadOnly Property Categoria As ComponenteCEF
        Get
            Return _Categoria
        End Get
    End Property

    Public ReadOnly Property NotaFinal As String
        Get
            Return _NotaFinal
        End Get
    End Property

    ''' <summary>
    ''' Arguments map one to one onto the fields. No argument is checked, so null strings pass
    ''' straight through to the properties.
    ''' </summary>
    Public Sub New(pkDisciplina As Integer, disciplina As String, nota As String, ordem As Integer, categoria As ComponenteCEF, notaFinal As String)
        _PK_Disciplina = pkDisciplina
        _Disciplina = disciplina
        _Nota = nota
        _Ordem = ordem
        _Categoria = categoria
        _NotaFinal = notaFinal
    End Sub

End Class
End Namespace
