' Groups one course and grade with lists of ids, and builds a display label from them.
Namespace EnsinoArtistico.DTO
Public Class CursoAnoDisciplinas

    Public Property IdCurso As Integer
    Public Property Curso As String
    Public Property Grau As Integer
    Public Property IdAno As Integer
    Public Property IdTurma As Integer
    ''' <summary>
    ''' Both lists are Nothing until a caller assigns them.
    ''' </summary>
    Public Property IdDisciplinas As List(Of Integer)
    Public Property IdOfertasTurno As List(Of Integer)

    ''' <summary>
    ''' The label is built from Grau and Curso on every read. For example, Grau 2 with Curso "Piano"
    ''' gives "2.º grau - Piano". It is declared As Object but returns a String.
    ''' </summary>
    Public ReadOnly Property DisplayName As Object

        Get
            Return String.Format("{0}.º grau - {1}", Grau, Curso)
        End Get

    End Property

End Class

End Namespace
