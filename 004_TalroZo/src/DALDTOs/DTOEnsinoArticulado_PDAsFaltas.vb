' Holds lesson and absence counts: lessons planned, given and attended, plus justified and
' unjustified absences. The constructor supplies the values, and the properties can overwrite
' them. Nothing enforces a relation between the counts; for example, attended may exceed given,
' and negative numbers are accepted.
Namespace DALDTOs
Public Class DTOEnsinoArticulado_PDAsFaltas
    Private _AulasPrevistas As Integer
    Private _AulasDadas As Integer
    Private _AulasAssistidas As Integer
    Private _FaltasInjustificadas As Integer
    Private _FaltasJustificadas As Integer

    Public Property AulasPrevistas As Integer
        Get
            Return _AulasPrevistas
        End Get
        Set(value As Integer)
            _AulasPrevistas = value
        End Set
    End Property

    Public Property AulasDadas As Integer
        Get
            Return _AulasDadas
        End Get
        Set(value As Integer)
            _AulasDadas = value
        End Set
    End Property
    Public Property AulasAssistidas As Integer
        Get
            Return _AulasAssistidas
        End Get
        Set(value As Integer)
            _AulasAssistidas = value
        End Set
    End Property
    Public Property FaltasInjustificadas As Integer
        Get
            Return _FaltasInjustificadas
        End Get
        Set(value As Integer)
            _FaltasInjustificadas = value
        End Set
    End Property
    Public Property FaltasJustificadas As Integer
        Get
            Return _FaltasJustificadas
        End Get
        Set(value As Integer)
            _FaltasJustificadas = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter order puts justificadas before injustificadas, which is the reverse of the
    ''' field order. Positional callers must follow the parameter list, because both are Integer and
    ''' a swap would compile silently and exchange the two absence counts.
    ''' </summary>
    Public Sub New(previstas As Integer, dadas As Integer, assistidas As Integer, justificadas As Integer, injustificadas As Integer)
        _AulasPrevistas = previstas
        _AulasDadas = dadas
        _AulasAssistidas = assistidas
        _FaltasJustificadas = justificadas
        _FaltasInjustificadas = injustificadas
    End Sub
End Class
End Namespace
