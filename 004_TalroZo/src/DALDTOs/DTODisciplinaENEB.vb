' Mutable record for a subject within a curriculum matrix: subject key, option-group key, name,
' code, matrix key, an editable flag and an ID. The constructor fills five of the seven fields.
' Editavel and ID keep their defaults, False and 0, until they are set through their properties.
' Each property reads and writes only its own backing field, with no checks.
Namespace DALDTOs
Public Class DTODisciplinaENEB
    Private _PK_Disciplina As Integer
    Private _FK_GrupoOpcaoDisciplinar As Integer
    Private _Nome As String
    Private _Codigo As String
    Private _PK_MatrizCurricular As Integer
    ''' <summary>
    ''' The constructor never sets this, so a new instance starts as not editable until a caller
    ''' assigns Editavel.
    ''' </summary>
    Private _Editavel As Boolean
    ''' <summary>
    ''' Also left at 0 by the constructor, so callers that need an ID must assign it themselves.
    ''' </summary>
    Private _ID As Integer


    Public Property PK_Disciplina As Integer
        Get
            Return _PK_Disciplina
        End Get
        Set(value As Integer)
            _PK_Disciplina = value
        End Set
    End Property
    Public Property FK_GrupoOpcaoDisciplinar As Integer
        Get
            Return _FK_GrupoOpcaoDisciplinar
        End Get
        Set(value As Integer)
            _FK_GrupoOpcaoDisciplinar = value
        End Set
    End Property
    Public Property Nome As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            _Codigo = value
        End Set
    End Property

    Public Property PK_MatrizCurricular As Integer
        Get
            Return _PK_MatrizCurricular
        End Get
        Set(value As Integer)
            _PK_MatrizCurricular = value
        End Set
    End Property

    Public Property Editavel As Boolean
        Get
            Return _Editavel
        End Get
        Set(value As Boolean)
            _Editavel = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' The disciplina argument becomes Nome. Editavel and ID are not parameters here.
    ''' </summary>
    Public Sub New(pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, disciplina As String, codigo As String, pkMatrizCurricular As Integer)
        _PK_Disciplina = pkDisciplina
        _FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        _Nome = disciplina
        _Codigo = codigo
        _PK_MatrizCurricular = pkMatrizCurricular
    End Sub


End Class
End Namespace
