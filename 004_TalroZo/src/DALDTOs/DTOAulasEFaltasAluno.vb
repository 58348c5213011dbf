' Holds a student's lesson and absence counts and derives totals from them: FaltasTotais adds
' justified and unjustified absences, and AulasAssistidas subtracts that total from the lessons
' given. Both derived values are recomputed on each read, so they reflect the current counts after
' any setter changes them.
Namespace DALDTOs

    Public Class DTOAulasEFaltasAluno

        ''' <summary>
        ''' Planned lessons are only stored; neither derived value reads them.
        ''' </summary>
        Private _AulasPrevistas As Integer
        Public Property AulasPrevistas() As Integer
            Get
                Return _AulasPrevistas
            End Get
            Set(ByVal value As Integer)
                _AulasPrevistas = value
            End Set
        End Property

        Private _AulasDadas As Integer
        Public Property AulasDadas() As Integer
            Get
                Return _AulasDadas
            End Get
            Set(ByVal value As Integer)
                _AulasDadas = value
            End Set
        End Property

        ''' <summary>
        ''' Attended lessons, never below zero: 30 lessons given with 2 justified and 3 unjustified
        ''' absences gives 25, while 4 given with 6 absences gives -2, which is clamped to 0.
        ''' </summary>
        Public ReadOnly Property AulasAssistidas() As Integer
            Get
                Dim assistidas As Integer = _AulasDadas - FaltasTotais
                Return If(assistidas < 0, 0, assistidas)
            End Get
        End Property

        Private _FaltasJustificadas As Integer
        Public Property FaltasJustificadas() As Integer
            Get
                Return _FaltasJustificadas
            End Get
            Set(ByVal value As Integer)
                _FaltasJustificadas = value
            End Set
        End Property

        Private _FaltasInjustificadas As Integer
        Public Property FaltasInjustificadas() As Integer
            Get
                Return _FaltasInjustificadas
            End Get
            Set(ByVal value As Integer)
                _FaltasInjustificadas = value
            End Set
        End Property

        ''' <summary>
        ''' A plain sum with no bound, so negative counts passed to the constructor would lower it.
        ''' </summary>
        Public ReadOnly Property FaltasTotais() As Integer
            Get
                Return _FaltasInjustificadas + _FaltasJustificadas
            End Get
        End Property

        Public Sub New(ByVal aulasPrevistas As Integer, ByVal aulasDadas As Integer, ByVal faltasJustificadas As Integer, ByVal faltasInjustificadas As Integer)
            _AulasPrevistas = aulasPrevistas
            _AulasDadas = aulasDadas
            _FaltasJustificadas = faltasJustificadas
            _FaltasInjustificadas = faltasInjustificadas
        End Sub

    End Class

End Namespace
