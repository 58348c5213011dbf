Public Class CursosArtisticosAntigos

    ''' <summary>
    ''' Always returns a new empty list, never Nothing.
    ''' </summary>
    Public Function ListaCursos() As List(Of Cursos.Curso)
        Dim lst = New List(Of Cursos.Curso)
        Return lst

    End Function

End Class
