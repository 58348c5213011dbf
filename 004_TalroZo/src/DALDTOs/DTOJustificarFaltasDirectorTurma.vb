' Carries one absence record for the class director's justification screen. It holds the absence
' key, its date as text, the subject and teaching period (each with key and display text) and four
' Boolean flags describing the absence type. Every value arrives through the constructor and can
' be changed afterwards through the properties without any checks.
Namespace DALDTOs
Public Class DTOJustificarFaltasDirectorTurma
    ''' <summary>
    ''' Arguments are positional, and the four flags are adjacent Booleans, so callers must pass
    ''' them in the order Injustificada, Material, Disciplinar, Justificada. A swap compiles without
    ''' error.
    ''' </summary>
    Public Sub New(PKMatriculaFalta As Integer, DataFalta As String, FKDisciplina As Integer, NomeDisciplina As String, FKTempoLectivo As Integer, TempoLectivo As String,
                   FaltaInjustificada As Boolean, FaltaMaterial As Boolean, FaltaDisciplinar As Boolean, FaltaJustificada As Boolean)
        _PK_MatriculaFalta = PKMatriculaFalta
        _Data_Falta = DataFalta
        _FK_Disciplina = FKDisciplina
        _Nome_Disciplina = NomeDisciplina
        _FK_TempoLectivo = FKTempoLectivo
        _Tempo_Lectivo = TempoLectivo
        _Falta_Injustificada = FaltaInjustificada
        _Falta_Material = FaltaMaterial
        _Falta_Disciplinar = FaltaDisciplinar
        _Falta_Justificada = FaltaJustificada
    End Sub

    Private _PK_MatriculaFalta As Integer
    Public Property PK_MatriculaFalta() As Integer
        Get
            Return _PK_MatriculaFalta
        End Get
        Set(ByVal Value As Integer)
            _PK_MatriculaFalta = Value
        End Set
    End Property

    ''' <summary>
    ''' The date is a string, so its format is whatever the caller supplied; it is neither parsed
    ''' nor validated here.
    ''' </summary>
    Private _Data_Falta As String
    Public Property Data_Falta() As String
        Get
            Return _Data_Falta
        End Get
        Set(ByVal Value As String)
            _Data_Falta = Value
        End Set
    End Property

    Private _FK_Disciplina As Integer
    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(ByVal Value As Integer)
            _FK_Disciplina = Value
        End Set
    End Property

    Private _Nome_Disciplina As String
    Public Property Nome_Disciplina() As String
        Get
            Return _Nome_Disciplina
        End Get
        Set(ByVal Value As String)
            _Nome_Disciplina = Value
        End Set
    End Property

    ''' <summary>
    ''' Pairs with Tempo_Lectivo: the key identifies the period and the string is only display text.
    ''' The class does not keep the two in step.
    ''' </summary>
    Private _FK_TempoLectivo As Integer
    Public Property FK_TempoLectivo() As Integer
        Get
            Return _FK_TempoLectivo
        End Get
        Set(ByVal Value As Integer)
            _FK_TempoLectivo = Value
        End Set
    End Property

    Private _Tempo_Lectivo As String
    Public Property Tempo_Lectivo() As String
        Get
            Return _Tempo_Lectivo
        End Get
        Set(ByVal Value As String)
            _Tempo_Lectivo = Value
        End Set
    End Property

    ''' <summary>
    ''' The four flags are independent fields, and nothing here keeps them mutually exclusive. Any
    ''' combination can be stored, including all false or several true.
    ''' </summary>
    Private _Falta_Injustificada As Boolean
    Public Property Falta_Injustificada() As Boolean
        Get
            Return _Falta_Injustificada
        End Get
        Set(ByVal Value As Boolean)
            _Falta_Injustificada = Value
        End Set
    End Property

    Private _Falta_Material As Boolean
    Public Property Falta_Material() As Boolean
        Get
            Return _Falta_Material
        End Get
        Set(ByVal Value As Boolean)
            _Falta_Material = Value
        End Set
    End Property

    Private _Falta_Disciplinar As Boolean
    Public Property Falta_Disciplinar() As Boolean
        Get
            Return _Falta_Disciplinar
        End Get
        Set(ByVal Value As Boolean)
            _Falta_Disciplinar = Value
        End Set
    End Property

    Private _Falta_Justificada As Boolean
    Public Property Falta_Justificada() As Boolean
        Get
            Return _Falta_Justificada
        End Get
        Set(ByVal Value As Boolean)
            _Falta_Justificada = Value
        End Set
    End Property

End Class
End Namespace
