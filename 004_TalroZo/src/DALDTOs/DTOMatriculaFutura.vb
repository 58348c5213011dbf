' Carries three integer keys tying a student to a future enrolment and a future class. Each key is
' kept in a private backing field and exposed through a read/write property.
Namespace DALDTOs
Public Class DTOMatriculaFutura
        Private _IDAluno As Integer
        Private _PkMatriculaFutura As Integer
        Private _PkTurmaFutura As Integer

        Public Property IDAluno() As Integer
            Get
                Return _IDAluno
            End Get
            Set(ByVal value As Integer)
                _IDAluno = value
            End Set
        End Property

        Public Property PkMatriculaFutura() As Integer
            Get
                Return _PkMatriculaFutura
            End Get
            Set(ByVal value As Integer)
                _PkMatriculaFutura = value
            End Set
        End Property

        Public Property PkTurmaFutura() As Integer
            Get
                Return _PkTurmaFutura
            End Get
            Set(ByVal value As Integer)
                _PkTurmaFutura = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor writes the backing fields directly rather than going through the
        ''' property setters. Today the result is the same. If a setter later gains validation or
        ''' side effects, construction will skip it.
        ''' </summary>
        Public Sub New(ByVal IdALuno As Integer, ByVal PkMatriculaFutura As Integer, ByVal PkTurmaFutura As Integer)
            _IDAluno = IdALuno
            _PkMatriculaFutura = PkMatriculaFutura
            _PkTurmaFutura = PkTurmaFutura
        End Sub
    End Class
End Namespace
