' Carries one enrolment of a student in a course: inscription and preference keys, name,
' preference rank, an RVCC flag, training hours, process number and hours completed. Values enter
' through an eight-argument constructor and leave through read/write properties. Clone builds a
' copy by feeding the current property values back into that same constructor, so the
' constructor's argument order and Clone's argument order must change together.
Namespace DALDTOs
Public Class DTOAlunosIncritosPorCurso
    Implements System.ICloneable

    Private _Nome As String
    Private _Preferencia As Integer
    Private _RVCC As Boolean
    Private _HorasFormacao As Integer
    Private _Pk_Preferencia As Integer
    Private _Pk_Inscricao As Integer
    Private _Processo As Integer
    Private _HorasRealizadas As Integer

    Public Property Pk_Inscricao() As Integer
        Get
            Return _Pk_Inscricao
        End Get
        Set(ByVal value As Integer)
            _Pk_Inscricao = value
        End Set
    End Property

    Public Property Pk_Preferencia() As Integer
        Get
            Return _Pk_Preferencia
        End Get
        Set(ByVal value As Integer)
            _Pk_Preferencia = value
        End Set
    End Property
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    Public Property Preferencia() As Integer
        Get
            Return _Preferencia
        End Get
        Set(ByVal value As Integer)
            _Preferencia = value
        End Set
    End Property

    Public Property RVCC() As Boolean
        Get
            Return _RVCC
        End Get
        Set(ByVal value As Boolean)
            _RVCC = value
        End Set
    End Property

    Public Property HorasFormacao() As Integer
        Get
            Return _HorasFormacao
        End Get
        Set(ByVal value As Integer)
            _HorasFormacao = value
        End Set
    End Property

    Public Property Processo() As Integer
        Get
            Return _Processo
        End Get
        Set(ByVal value As Integer)
            _Processo = value
        End Set
    End Property

    Public Property HorasRealizadas() As Integer
        Get
            Return _HorasRealizadas
        End Get
        Set(ByVal value As Integer)
            _HorasRealizadas = value
        End Set
    End Property
    ''' <summary>
    ''' Arguments map by position, not by name: the first (Pk_Incricao) fills Pk_Inscricao, and the
    ''' second, named Pk_Inscricao, fills Pk_Preferencia. For example, New(5, 9, ...) gives
    ''' Pk_Inscricao = 5 and Pk_Preferencia = 9.
    ''' </summary>
    Public Sub New(ByVal Pk_Incricao As Integer, ByVal Pk_Inscricao As Integer, ByVal Nome As String, ByVal Preferencia As Integer, ByVal RVCC As Boolean, ByVal HorasFormacao As Integer, ByVal Processo As Integer, ByVal HorasRealizadas As Integer)
        _Pk_Inscricao = Pk_Incricao
        _Pk_Preferencia = Pk_Inscricao
        _Nome = Nome
        _Preferencia = Preferencia
        _RVCC = RVCC
        _HorasFormacao = HorasFormacao
        _Processo = Processo
        _HorasRealizadas = HorasRealizadas
    End Sub

    ''' <summary>
    ''' Passes Pk_Inscricao and then Pk_Preferencia, matching the constructor's positions, so a
    ''' clone keeps both keys in place. Every field is a value type or an immutable string, so
    ''' editing the clone's properties never changes the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New DTOAlunosIncritosPorCurso(Pk_Inscricao, Pk_Preferencia, Nome, Preferencia, RVCC, HorasFormacao, Processo, HorasRealizadas)
    End Function

End Class
End Namespace
