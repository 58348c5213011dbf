Namespace DALDTOs
''' <summary>
''' dto para a gravação de notas ect
''' </summary>
''' <remarks></remarks>
Public Class DTONotasECT

    ''' <summary>
    ''' Permite identificar a matricula
    ''' </summary>
    ''' <remarks></remarks>
    Private _PK_Matricula As Integer
    Public Property PK_Matricula() As Integer
        Get
            Return _PK_Matricula
        End Get
        Set(ByVal Value As Integer)
            _PK_Matricula = Value
        End Set
    End Property
    ''' <summary>
    ''' Permite identificar o aluno
    ''' </summary>
    ''' <remarks></remarks>
    Private _PK_Aluno As Integer
    Public Property PK_Aluno() As Integer
        Get
            Return _PK_Aluno
        End Get
        Set(ByVal Value As Integer)
            _PK_Aluno = Value
        End Set
    End Property
    ''' <summary>
    ''' Permite identificar a disciplina
    ''' </summary>
    ''' <remarks></remarks>
    Private _PK_LinhaMatricula As Integer
    Public Property PK_LinhaMatricula() As Integer
        Get
            Return _PK_LinhaMatricula
        End Get
        Set(ByVal Value As Integer)
            _PK_LinhaMatricula = Value
        End Set
    End Property
    ''' <summary>
    ''' Permite identificar a chave primária da LinhaMatriculaNota atualmente sobre edição para o Profesor
    ''' </summary>
    ''' <remarks></remarks>
    Private _PK_LinhaMatriculaNota As Integer
    Public Property PK_LinhaMatriculaNota() As Integer
        Get
            Return _PK_LinhaMatriculaNota
        End Get
        Set(ByVal Value As Integer)
            _PK_LinhaMatriculaNota = Value
        End Set
    End Property

    ''' <summary>
    ''' Permite identificar a nota que está guardada em BD atualmente para o Aluno no Ano letivo recente
    ''' </summary>
    ''' <remarks></remarks>
    Private _Nota As String
    ''' <summary>
    ''' The grade is kept as free text, and no format, Nothing or empty value is checked here.
    ''' </summary>
    Public Property Nota() As String
        Get
            Return _Nota
        End Get
        Set(ByVal Value As String)
            _Nota = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no parameterless constructor, so all five values must be given. Backing fields are
    ''' written directly, so any logic later added to a setter will not run for these values.
    ''' </summary>
    Public Sub New(ByVal pkMatricula As Integer, ByVal pkAluno As Integer, ByVal pkLinhaMatricula As Integer, ByVal pkLinhaMatriculaNota As Integer, ByVal nota As String)
        ' This is the Object base constructor, and the same call would happen without this line.
        MyBase.New()
        Me._PK_Matricula = pkMatricula
        Me._PK_Aluno = pkAluno
        Me._PK_LinhaMatricula = pkLinhaMatricula
        Me._PK_LinhaMatriculaNota = pkLinhaMatriculaNota
        Me._Nota = nota
    End Sub
End Class
End Namespace
