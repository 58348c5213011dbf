' Pairs a shift-offer key and a subject key with a descriptive text, using explicit backing fields
' that the constructors write directly.
Namespace DALDTOs
    Public Class DTODescricaoDisciplinaOfertaTurno
        Private _PK_OfertaTurno As Integer
        Property PK_OfertaTurno() As Integer
            Get
                Return _PK_OfertaTurno
            End Get
            Set(ByVal Value As Integer)
                _PK_OfertaTurno = Value
            End Set
        End Property

        Private _Texto As String
        Property Texto() As String
            Get
                Return _Texto
            End Get
            Set(ByVal Value As String)
                _Texto = Value
            End Set
        End Property

        Private _PK_Disciplina As Integer
        Property PK_Disciplina() As Integer
            Get
                Return _PK_Disciplina
            End Get
            Set(ByVal Value As Integer)
                _PK_Disciplina = Value
            End Set
        End Property

        Public Sub New(pkOfertaTurno As Integer, texto As String, pkDisciplina As Integer)
            _PK_OfertaTurno = pkOfertaTurno
            _Texto = texto
            _PK_Disciplina = pkDisciplina
        End Sub
        ''' <summary>
        ''' Chains to the full constructor, so an empty instance has both keys at 0 and Texto as an
        ''' empty string rather than Nothing.
        ''' </summary>
        Public Sub New()
            Me.New(0, "", 0)
        End Sub
    End Class

End Namespace
