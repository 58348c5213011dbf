' Describes a subject for exam use: its key, group and type keys, name, exam code and an average.
' Each property reads or writes its private backing field. The constructor fills all six fields at
' once, so an instance is complete right after construction.
Namespace DALDTOs
Public Class DTODisciplinaExame


#Region "Variaveis"

    Private _PK_Disciplina As Integer
    Public Property PK_Disciplina As Integer
        Get
            Return _PK_Disciplina
        End Get
        Set(value As Integer)
            _PK_Disciplina = Value
        End Set
    End Property

    Private _FK_Grupo As Integer
    Public Property FK_Grupo As Integer
        Get
            Return _FK_Grupo
        End Get
        Set(value As Integer)
            _FK_Grupo = Value
        End Set
    End Property

    Private _FK_Tipo As Integer
    Public Property FK_Tipo As Integer
        Get
            Return _FK_Tipo
        End Get
        Set(value As Integer)
            _FK_Tipo = Value
        End Set
    End Property

    Private _NomeDisciplina As String
    Public Property NomeDisciplina As String
        Get
            Return _NomeDisciplina
        End Get
        Set(value As String)
            _NomeDisciplina = Value
        End Set
    End Property

    Private _CodigoENES As String
    Public Property CodigoENEs As String
        Get
            Return _CodigoENES
        End Get
        Set(value As String)
            _CodigoENES = Value
        End Set
    End Property


    ''' <summary>
    ''' The average is held as Double, so a value such as 14.5 keeps its decimal part; nothing here
    ''' rounds it.
    ''' </summary>
    Private _MediaDisciplina As Double
    Public Property MediaDisciplina As Double
        Get
            Return _MediaDisciplina
        End Get
        Set(value As Double)
            _MediaDisciplina = Value
        End Set
    End Property

#End Region

#Region "Construtor"

    ''' <summary>
    ''' The three Integer keys come first, in the order subject, group, type, and swapping them
    ''' compiles silently. The two strings follow as name, then exam code.
    ''' </summary>
    Public Sub New(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, disciplina As String, enes As String, media As Double)
        _PK_Disciplina = idDisciplina
        _FK_Grupo = idGrupo
        _FK_Tipo = idTipo
        _NomeDisciplina = disciplina
        _CodigoENES = enes
        _MediaDisciplina = media
    End Sub

#End Region

End Class
End Namespace
