' Carries a discipline's final grade together with its id, name and two further integer keys.
' Every property is a plain read/write wrapper over its private field, with no checks and no
' derived values.
Namespace DTOConsultas
    Public Class DTONotaFinalDaDisciplina
        ''' <summary>
        ''' Integer fields default to 0 until set, so an unset key looks the same as a key whose
        ''' value is 0.
        ''' </summary>
        Private _idDisciplina As Integer
        Private _NomeDisciplina As String
        ''' <summary>
        ''' Double keeps fractional grades. An unset grade reads as 0, the same as a real zero
        ''' grade.
        ''' </summary>
        Private _NotaFinalDisciplina As Double
        Private _PK_LinhaMatricula As Integer
        Private _Pk_OfertaCurricular As Integer

        Public Property idDisciplina() As Integer
            Get
                Return _idDisciplina
            End Get
            Set(ByVal Value As Integer)
                _idDisciplina = Value
            End Set
        End Property

        Public Property NomeDisciplina() As String
            Get
                Return _NomeDisciplina
            End Get
            Set(ByVal Value As String)
                _NomeDisciplina = Value
            End Set
        End Property

        Public Property NotaFinalDisciplina() As Double
            Get
                Return _NotaFinalDisciplina
            End Get
            Set(ByVal Value As Double)
                _NotaFinalDisciplina = Value
            End Set
        End Property

        Public Property PK_LinhaMatricula() As Integer
            Get
                Return _PK_LinhaMatricula
            End Get
            Set(ByVal Value As Integer)
                _PK_LinhaMatricula = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores any value, including negatives or 0, exactly as given.
        ''' </summary>
        Public Property Pk_OfertaCurricular() As Integer
            Get
                Return _Pk_OfertaCurricular
            End Get
            Set(ByVal Value As Integer)
                _Pk_OfertaCurricular = Value
            End Set
        End Property
    End Class
End Namespace
