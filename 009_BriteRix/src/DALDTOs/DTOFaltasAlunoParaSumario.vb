' Carries one student's absence line for a lesson summary. It holds the absence line key, the
' enrolment line and student keys, the student's name, process and order numbers, and five absence
' counters. The eleven-argument constructor copies every value into its field, and the read/write
' properties expose them with no checks. The class is declared Partial, so other declarations of
' it may add members.
Namespace DALDTOs
Partial Public Class DTOFaltasAlunoParaSumario

    Private _PK_LinhaMatriculaFalta As Integer
    Public Property PK_LinhaMatriculaFalta() As Integer
        Get
            Return _PK_LinhaMatriculaFalta
        End Get
        Set(ByVal value As Integer)
            _PK_LinhaMatriculaFalta = value
        End Set
    End Property

    Private _FK_LinhaMatricula As Integer
    Public Property FK_LinhaMatricula() As Integer
        Get
            Return _FK_LinhaMatricula
        End Get
        Set(ByVal value As Integer)
            _FK_LinhaMatricula = value
        End Set
    End Property

    Private _FK_Aluno As Integer
    Public Property FK_Aluno() As Integer
        Get
            Return _FK_Aluno
        End Get
        Set(ByVal value As Integer)
            _FK_Aluno = value
        End Set
    End Property

    Private _Nome_Aluno As String
    Public Property Nome_Aluno() As String
        Get
            Return _Nome_Aluno
        End Get
        Set(ByVal value As String)
            _Nome_Aluno = value
        End Set
    End Property

    ''' <summary>
    ''' The field is named _NumeroProcesso while the property is Numero_Processo. Search for both
    ''' spellings when tracing the value.
    ''' </summary>
    Private _NumeroProcesso As Integer
    Public Property Numero_Processo() As Integer
        Get
            Return _NumeroProcesso
        End Get
        Set(ByVal value As Integer)
            _NumeroProcesso = value
        End Set
    End Property

    ''' <summary>
    ''' Numero_Ordem is stored as given; this class neither sorts rows by it nor checks it for
    ''' duplicates.
    ''' </summary>
    Private _Numero_Ordem As Integer
    Public Property Numero_Ordem() As Integer
        Get
            Return _Numero_Ordem
        End Get
        Set(ByVal value As Integer)
            _Numero_Ordem = value
        End Set
    End Property

    ''' <summary>
    ''' The five counters are separate Integer fields and nothing here sums them. A total such as 1
    ''' + 2 + 0 + 0 + 1 = 4 must be worked out by the caller.
    ''' </summary>
    Private _Falta_Injustificada As Integer
    Public Property Falta_Injustificada() As Integer
        Get
            Return _Falta_Injustificada
        End Get
        Set(ByVal value As Integer)
            _Falta_Injustificada = value
        End Set
    End Property

    Private _Falta_Justificada As Integer
    Public Property Falta_Justificada() As Integer
        Get
            Return _Falta_Justificada
        End Get
        Set(ByVal value As Integer)
            _Falta_Justificada = value
        End Set
    End Property

    Private _Falta_Material As Integer
    Public Property Falta_Material() As Integer
        Get
            Return _Falta_Material
        End Get
        Set(ByVal value As Integer)
            _Falta_Material = value
        End Set
    End Property

    Private _Falta_Disciplinar As Integer
    Public Property Falta_Disciplinar() As Integer
        Get
            Return _Falta_Disciplinar
        End Get
        Set(ByVal value As Integer)
            _Falta_Disciplinar = value
        End Set
    End Property

    Private _Falta_Pontualidade As Integer
    Public Property Falta_Pontualidade() As Integer
        Get
            Return _Falta_Pontualidade
        End Get
        Set(ByVal value As Integer)
            _Falta_Pontualidade = value
        End Set
    End Property

    ''' <summary>
    ''' Eleven positional arguments, ten of them Integer. The five counters sit side by side, so
    ''' passing FaltaJustificada where FaltaInjustificada belongs compiles and silently swaps the
    ''' two counts.
    ''' </summary>
    Public Sub New(
                    ByVal PKLinhaMatriculaFalta As Integer,
                    ByVal FKLinhaMatricula As Integer,
                    ByVal FKAluno As Integer,
                    ByVal NomeAluno As String,
                    ByVal NumeroProcesso As Integer,
                    ByVal NumeroOrdem As Integer,
                    ByVal FaltaInjustificada As Integer,
                    ByVal FaltaJustificada As Integer,
                    ByVal FaltaMaterial As Integer,
                    ByVal FaltaDisciplinar As Integer,
                    ByVal FaltaPontualidade As Integer
                   )
        ' Fields are assigned directly in argument order and no argument is validated, so Nothing
        ' for NomeAluno or a negative counter is kept as passed.
        _PK_LinhaMatriculaFalta = PKLinhaMatriculaFalta
        _FK_LinhaMatricula = FKLinhaMatricula
        _FK_Aluno = FKAluno
        _Nome_Aluno = NomeAluno
        _NumeroProcesso = NumeroProcesso
        _Numero_Ordem = NumeroOrdem
        _Falta_Injustificada = FaltaInjustificada
        _Falta_Justificada = FaltaJustificada
        _Falta_Material = FaltaMaterial
        _Falta_Disciplinar = FaltaDisciplinar
        _Falta_Pontualidade = FaltaPontualidade
    End Sub
End Class
End Namespace
