' Pairs an enrolment key with an enrolment-line key. Each key is stored in a backing field behind
' a read/write property.
Namespace DALDTOs
Public Class DTOMatriculaLinhaMatricula
        Private _ID_Matricula As Integer
        Private _ID_LinhaMatricula As Integer

        Public Property ID_Matricula() As Integer
            Get
                Return _ID_Matricula
            End Get
            Set(ByVal value As Integer)
                _ID_Matricula = value
            End Set
        End Property

        Public Property ID_LinhaMatricula() As Integer
            Get
                Return _ID_LinhaMatricula
            End Get
            Set(ByVal value As Integer)
                _ID_LinhaMatricula = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor assigns the fields directly, so any logic later added to the setters
        ''' will not run during construction.
        ''' </summary>
        Public Sub New(ByVal IDMatricula As Integer, ByVal IDLinhaMatricula As Integer)
            _ID_Matricula = IDMatricula
            _ID_LinhaMatricula = IDLinhaMatricula
        End Sub
    End Class
End Namespace
