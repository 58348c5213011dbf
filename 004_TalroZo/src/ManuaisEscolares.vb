''' <summary>
''' The textbooks of a subject of a course year in a school year.
''' </summary>
Public Class ManuaisEscolares
    Public Property IDEscola As Integer
    Public Property IDCurso As Integer
    Public Property IDAno As Integer
    Public Property AnoLectivo As Integer
    Public Property NomeDisciplina As String
    Public Property Manuais As List(Of Manual)

    ''' <summary>
    ''' A textbook (the library's ManuaisEscolares.Manual, named here where this class hides the
    ''' library's namespace).
    ''' </summary>
    Public Class Manual
        Inherits Global.ManuaisEscolares.Manual
    End Class
End Class
