' Carries one subject of a student's enrolment: the subject key, enrolment line key, number,
' enrolment situation key and option group key. The constructor starts every field at zero or an
' empty name. The NomeExtenso getter appends whatever UtilService.ConstroiGrupoOpcaoDisciplinar
' builds from Fk_GrupoOpcaoDisciplinar, so the name read depends on the group key at read time.
Imports TalroZo.EnsinoBasico

''' <summary>
''' Classe para o Aluno
''' Detinada á criação da estrutura de navegação da Página.
''' </summary>
Namespace DALDTOs
Public Class DTODisciplinasAluno

#Region "Construtores"
    ''' <summary>
    ''' Construtor default
    ''' </summary>
    ''' <remarks>Antes: Disciplinas()</remarks>
    Sub New()
        ' Zero defaults mean an unset instance reads as having no subject, no enrolment line and
        ' no option group.
        Me._Fk_Disciplina = 0
        Me._NomeExtenso = ""
        Me._Pk_LinhaMatricula = 0
        Me._Numero = 0
        Me._Fk_SituacaoMatricula = 0
        Me._Fk_GrupoOpcaoDisciplinar = 0
    End Sub
#End Region

#Region "Atributos"
    Private _Fk_Disciplina As Integer
    Public Property Fk_Disciplina() As Integer
        Get
            Return _Fk_Disciplina
        End Get
        Set(ByVal value As Integer)
            _Fk_Disciplina = value
        End Set
    End Property

    Private _NomeExtenso As String
    Public Property NomeExtenso() As String
        Get
            ' The getter does not return the stored value as is; it adds the group suffix. Setting
            ' a value that was read back from this getter stores the suffix too, and the next read
            ' appends it a second time.
            Return _NomeExtenso & (UtilService.ConstroiGrupoOpcaoDisciplinar(Fk_GrupoOpcaoDisciplinar, False))
        End Get
        Set(ByVal value As String)
            _NomeExtenso = value
        End Set
    End Property

    Private _Pk_LinhaMatricula As Integer
    Public Property Pk_LinhaMatricula() As Integer
        Get
            Return _Pk_LinhaMatricula
        End Get
        Set(ByVal value As Integer)
            _Pk_LinhaMatricula = value
        End Set
    End Property

    Private _Numero As Integer
    Public Property Numero() As Integer
        Get
            Return _Numero
        End Get
        Set(ByVal value As Integer)
            _Numero = value
        End Set
    End Property

    Private _Fk_SituacaoMatricula As Integer
    Public Property Fk_SituacaoMatricula() As Integer
        Get
            Return _Fk_SituacaoMatricula
        End Get
        Set(ByVal value As Integer)
            _Fk_SituacaoMatricula = value
        End Set
    End Property


    ''' <summary>
    ''' Changing this key changes the text that NomeExtenso returns afterwards.
    ''' </summary>
    Private _Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Fk_GrupoOpcaoDisciplinar() As Integer
        Get
            Return _Fk_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _Fk_GrupoOpcaoDisciplinar = value
        End Set
    End Property

#End Region


End Class
End Namespace
