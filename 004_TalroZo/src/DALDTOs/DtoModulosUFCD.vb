' Carries one UFCD row linked to a course: its code, name and workload, plus the reference, area,
' level, component and acronym data that come with it. Its constructor fills it once, and it is
' then read or changed through plain properties that perform no checks.
Namespace DALDTOs

    ''' <summary>
    ''' Relação: CURSOS -> UFCDS -> PLANOS DE CursoS 
    ''' </summary>
    Public Class DtoModulosUFCD

        ''' <summary>
        ''' Exposed as PK_Curso_UFCD and filled from the constructor parameter idCurso_UFCD.
        ''' </summary>
        Private _PK_Curso_UFCD As Int32

        ''' <summary>
        ''' Textual code of the unit, kept separately from the numeric key PK_Curso_UFCD.
        ''' </summary>
        Private _CodigoUFCD As String

        Private _UFCD As String

        ''' <summary>
        ''' Workload of this unit. CargaHorariaArea below is a separate value, and both are Doubles
        ''' so fractional hours are kept.
        ''' </summary>
        Private _CargaHorariaUnidade As Double

        Private _CodigoReferencia As String

        Private _CodigoArea As String

        Private _Area As String

        Private _Referencial As String

        ''' <summary>
        ''' Stored as an integer with no range enforced.
        ''' </summary>
        Private _Nivel As Int32

        Private _CargaHorariaArea As Double

        Private _Componente As String

        Private _Sigla As String


        Public Property PK_Curso_UFCD As Integer
            Get
                Return _PK_Curso_UFCD
            End Get
            Set(value As Integer)
                _PK_Curso_UFCD = value
            End Set
        End Property

        Public Property CodigoUFCD As String
            Get
                Return _CodigoUFCD
            End Get
            Set(value As String)
                _CodigoUFCD = value
            End Set
        End Property

        Public Property UFCD As String
            Get
                Return _UFCD
            End Get
            Set(value As String)
                _UFCD = value
            End Set
        End Property

        Public Property CargaHorariaUnidade As Double
            Get
                Return _CargaHorariaUnidade
            End Get
            Set(value As Double)
                _CargaHorariaUnidade = value
            End Set
        End Property

        Public Property CodigoReferencia As String
            Get
                Return _CodigoReferencia
            End Get
            Set(value As String)
                _CodigoReferencia = value
            End Set
        End Property

        Public Property CodigoArea As String
            Get
                Return _CodigoArea
            End Get
            Set(value As String)
                _CodigoArea = value
            End Set
        End Property

        Public Property Area As String
            Get
                Return _Area
            End Get
            Set(value As String)
                _Area = value
            End Set
        End Property

        Public Property Referencial As String
            Get
                Return _Referencial
            End Get
            Set(value As String)
                _Referencial = value
            End Set
        End Property

        Public Property Nivel As Integer
            Get
                Return _Nivel
            End Get
            Set(value As Integer)
                _Nivel = value
            End Set
        End Property

        Public Property CargaHorariaArea As Double
            Get
                Return _CargaHorariaArea
            End Get
            Set(value As Double)
                _CargaHorariaArea = value
            End Set
        End Property

        Public Property Componente As String
            Get
                Return _Componente
            End Get
            Set(value As String)
                _Componente = value
            End Set
        End Property

        Public Property Sigla As String
            Get
                Return _Sigla
            End Get
            Set(value As String)
                _Sigla = value
            End Set
        End Property

        ''' <summary>
        ''' Because a parameterized constructor is declared, VB supplies no parameterless one, so
        ''' every instance must be created with all twelve values in this order. The parameters
        ''' differ from the properties only in letter case, which VB ignores, so a bare name would
        ''' resolve to the parameter itself. For that reason the body writes to the underscore
        ''' fields through Me instead of to the properties. Nothing values are stored as given.
        ''' </summary>
        Public Sub New(idCurso_UFCD As Int32, codigoUFCD As String, uFCD As String, cargaHorariaUnidade As Double, codigoReferencia As String, codigoArea As String, area As String, referencial As String, nivel As Int32, cargaHorariaArea As Double, componente As String, sigla As String)
            Me._PK_Curso_UFCD = idCurso_UFCD
            Me._CodigoUFCD = codigoUFCD
            Me._UFCD = uFCD
            Me._CargaHorariaUnidade = cargaHorariaUnidade
            Me._CodigoReferencia = codigoReferencia
            Me._CodigoArea = codigoArea
            Me._Area = area
            Me._Referencial = referencial
            Me._Nivel = nivel
            Me._CargaHorariaArea = cargaHorariaArea
            Me._Componente = componente
            Me._Sigla = sigla
        End Sub


    End Class

End Namespace
