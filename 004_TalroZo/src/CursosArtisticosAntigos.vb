''' <summary>
''' Returns a new empty course list on every call and keeps no state.
''' </summary>
Public Class CursosArtisticosAntigos

    Public Function ListaCursos() As List(Of Cursos.Curso)
        Return New List(Of Cursos.Curso)

    End Function

End Class
