' Describes one situation entry on an enrollment line: the line id, a discipline name, a numeric
' situation id and the situation date. Unlike the other situation class, the date here is stored
' as a String, so no format or range is enforced.
Namespace DALDTOs
Public Class DTOSituacoesMatricula
    Private _NomeDisciplina As String
    Private _ID_Situacao As Integer
    ''' <summary>
    ''' The date stays as whatever text the caller supplies. Any parsing or comparison happens
    ''' outside this class.
    ''' </summary>
    Private _DataSituacao As String
    Private _ID_LinhaMatricula As Integer

    Public Property NomeDisciplina As String
        Get
            Return _NomeDisciplina
        End Get
        Set(ByVal value As String)
            _NomeDisciplina = value
        End Set
    End Property
    Public Property ID_Situacao As Integer
        Get
            Return _ID_Situacao
        End Get
        Set(ByVal value As Integer)
            _ID_Situacao = value
        End Set
    End Property
    Public Property DataSituacao As String
        Get
            Return _DataSituacao
        End Get
        Set(ByVal value As String)
            _DataSituacao = value
        End Set
    End Property
    Public Property ID_LinhaMatricula As Integer
        Get
            Return _ID_LinhaMatricula
        End Get
        Set(ByVal value As Integer)
            _ID_LinhaMatricula = value
        End Set
    End Property

    ''' <summary>
    ''' The argument order (line id, discipline name, situation id, date text) differs from the
    ''' order in which the properties are declared. Positional calls must follow this signature, or
    ''' values land in the wrong fields.
    ''' </summary>
    Sub New(idLinhaMatricula As Integer, disciplina As String, situacao As Integer, data As String)
        _ID_LinhaMatricula = idLinhaMatricula
        _NomeDisciplina = disciplina
        _ID_Situacao = situacao
        _DataSituacao = data
    End Sub
End Class
End Namespace
