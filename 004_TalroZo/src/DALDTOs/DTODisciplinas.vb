' Holds one subject's key, full name, short name, abbreviation and official flag as a plain data
' object. Values arrive through the five-argument constructor, through NewDTO on an instance made
' with the empty constructor, or through the property setters. Each property only reads or writes
' its backing field, with no checks.
Namespace DALDTOs
Public Class DTODisciplinas

#Region "Construtores"
    ''' <summary>
    ''' Construtor default
    ''' </summary>
    ''' <remarks>Antes: Disciplinas()</remarks>
    Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal NomeDiscReduzido As String, ByVal Abreviatura As String, ByVal DiscOficial As Boolean)
        Me._Pk_Disciplina = PKDisciplina
        Me._NomeExtenso = NomeDisciplina
        Me._NomeReduzido = NomeDiscReduzido
        Me._Sigla = Abreviatura
        Me._Oficial = DiscOficial
    End Sub

    ''' <summary>
    ''' Leaves the key at 0, the three names as Nothing and Oficial as False until they are set.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Overwrites all five fields of the current instance and returns that same instance, not a new
    ''' one. This allows chaining such as New DTODisciplinas().NewDTO(...). Calling it on an object
    ''' already held elsewhere changes what every holder of that reference sees.
    ''' </summary>
    Function NewDTO(ByVal PKDisciplina As Integer, _
                           ByVal NomeDisciplina As String, _
                           ByVal NomeDiscReduzido As String, _
                           ByVal Abreviatura As String, _
                           ByVal DiscOficial As Boolean) As TalroZo.DALDTOs.DTODisciplinas
        Me._Pk_Disciplina = PKDisciplina
        Me._NomeExtenso = NomeDisciplina
        Me._NomeReduzido = NomeDiscReduzido
        Me._Sigla = Abreviatura
        Me._Oficial = DiscOficial
        Return Me
    End Function
#End Region

#Region "Atributos"
    Private _Pk_Disciplina As Integer
    Public Property Pk_Disciplina() As Integer
        Get
            Return _Pk_Disciplina
        End Get
        Set(ByVal value As Integer)
            _Pk_Disciplina = value
        End Set
    End Property

    Private _NomeExtenso As String
    Public Property NomeExtenso() As String
        Get
            Return _NomeExtenso
        End Get
        Set(ByVal value As String)
            _NomeExtenso = value
        End Set
    End Property

    Private _NomeReduzido As String
    Public Property NomeReduzido() As String
        Get
            Return _NomeReduzido
        End Get
        Set(ByVal value As String)
            _NomeReduzido = value
        End Set
    End Property

    Private _Sigla As String
    Public Property Sigla() As String
        Get
            Return _Sigla
        End Get
        Set(ByVal value As String)
            _Sigla = value
        End Set
    End Property

    Private _Oficial As Boolean
    Public Property Oficial() As Boolean
        Get
            Return _Oficial
        End Get
        Set(ByVal value As Boolean)
            _Oficial = value
        End Set
    End Property
#End Region


End Class
End Namespace
