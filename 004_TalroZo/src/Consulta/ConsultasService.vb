Namespace Consulta
    ''' <summary>
    ''' The consultation's view of a school year.
    ''' </summary>
    Public Class ConsultasService

        ''' <summary>
        ''' An assessment moment shown in the consultation: a classic period (Periodo, 1 to 3) or,
        ''' where the class uses semesters (Semestres), a period of its organisation (Id).
        ''' </summary>
        Public Class Momento
            Public Property Id As Integer
            Public Property Periodo As Integer
            Public Property Semestres As Boolean
        End Class

    End Class
End Namespace
