' Represents one attendance mark for the enrolment referenced by FK_MatriculaAlunoFCT: the mark's
' own key, the day as text, the hours as a Double and an absence flag. The constructor fills all
' five values, and the properties expose them unchanged.
Namespace DALDTOs
Public Class DTOFCTAssiduidade
    Private _PK_MatriculaAlunoAssiduidadeFCT As Integer
    Public Property PK_MatriculaAlunoAssiduidadeFCT() As Integer
        Get
            Return _PK_MatriculaAlunoAssiduidadeFCT
        End Get
        Set(ByVal value As Integer)
            _PK_MatriculaAlunoAssiduidadeFCT = value
        End Set
    End Property

    Private _FK_MatriculaAlunoFCT As Integer
    Public Property FK_MatriculaAlunoFCT() As Integer
        Get
            Return _FK_MatriculaAlunoFCT
        End Get
        Set(ByVal value As Integer)
            _FK_MatriculaAlunoFCT = value
        End Set
    End Property

    Private _Dia_Marcacao As String
    Public Property Dia_Marcacao() As String
        Get
            Return _Dia_Marcacao
        End Get
        Set(ByVal value As String)
            _Dia_Marcacao = value
        End Set
    End Property

    ''' <summary>
    ''' Double allows fractional hours such as 3.5. No range check is made, so zero or negative
    ''' values are stored as given.
    ''' </summary>
    Private _Horas_Marcacao As Double
    Public Property Horas_Marcacao() As Double
        Get
            Return _Horas_Marcacao
        End Get
        Set(ByVal value As Double)
            _Horas_Marcacao = value
        End Set
    End Property

    ''' <summary>
    ''' The absence flag is exposed as the property _Faltou over the field __Faltou. The leading
    ''' underscore is part of the public name that callers must use.
    ''' </summary>
    Private __Faltou As Boolean
    Public Property _Faltou() As Boolean
        Get
            Return __Faltou
        End Get
        Set(ByVal value As Boolean)
            __Faltou = value
        End Set
    End Property

    Public Sub New(ByVal PKMatriculaAlunoAssiduidadeFCT As Integer, ByVal FKMatriculaAlunoFCT As Integer, ByVal DiaMarcacao As String, ByVal HorasMarcacao As Double, ByVal Faltou As Boolean)
        _PK_MatriculaAlunoAssiduidadeFCT = PKMatriculaAlunoAssiduidadeFCT
        _FK_MatriculaAlunoFCT = FKMatriculaAlunoFCT
        _Dia_Marcacao = DiaMarcacao
        _Horas_Marcacao = HorasMarcacao
        ' Unlike the lines above, this assigns through the _Faltou property setter, which writes
        ' __Faltou, so the result matches a direct field assignment.
        _Faltou = Faltou
    End Sub
End Class
End Namespace
