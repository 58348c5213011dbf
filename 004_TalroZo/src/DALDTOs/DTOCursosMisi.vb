' Maps an internal course key and code to a course code and type. Each property reads or writes a
' plain backing field, and the constructor fills all four fields.
Namespace DALDTOs
Public Class DTOCursosMisi


#Region " Variaveis "

    Private _idCurso As Integer
    Public Property idCurso As Integer
        Get
            Return _idCurso
        End Get
        Set(value As Integer)
            _idCurso = Value
        End Set
    End Property

    Private _codigoInterno As Integer
    Public Property codigoInterno As Integer
        Get
            Return _codigoInterno
        End Get
        Set(value As Integer)
            _codigoInterno = Value
        End Set
    End Property

    Private _codigoCursoMISI As String
    Public Property codigoCursoMISI As String
        Get
            Return _codigoCursoMISI
        End Get
        Set(value As String)
            _codigoCursoMISI = Value
        End Set
    End Property


    Private _TipoCurso As String
    Public Property TipoCurso As String
        Get
            Return _TipoCurso
        End Get
        Set(value As String)
            _TipoCurso = Value
        End Set
    End Property


#End Region


#Region " Contructor "

    ''' <summary>
    ''' codigoMisi arrives as Integer but is stored in a String field, so VB converts it to its
    ''' decimal text; for example, 1234 becomes "1234". Fields are written directly, bypassing the
    ''' setters, which add nothing anyway.
    ''' </summary>
    Public Sub New(pkCurso As Integer, codigo_interno As Integer, codigoMisi As Integer, tipo As String)

        _idCurso = pkCurso
        _codigoInterno = codigo_interno
        _codigoCursoMISI = codigoMisi
        _TipoCurso = tipo

    End Sub

#End Region


End Class
End Namespace
