' Course lookups: all courses, one course by ID, or several from a list of IDs.
Namespace Cursos

    Public Interface ICurso

        Function ListaCursos() As List(Of Curso)
        Function CursoByID(idCurso As Integer) As Curso
        Function CursosByListOfIDs(lIdsCurso As List(Of Integer)) As List(Of Curso)

    End Interface
End Namespace
