' Carries one record, keyed by PK_EstatutoAlunoProvaRecuperacao, that ties an enrolment, a class,
' a curriculum matrix and a subject to a date, the subject name, two description texts and two
' absence counts. The constructor takes all eleven values by position and copies them into backing
' fields. The read/write properties then expose those fields with no checks, conversion or change
' notification. The class declares only a parameterized constructor, so Visual Basic supplies no
' parameterless one, and every instance must be built with all values up front.
Namespace DALDTOs
Public Class DTOEstatutoAlunoProvaRecup
    ''' <summary>
    ''' Primary key of the record, taken as the constructor's first argument. Nothing here checks
    ''' that it is positive or unique.
    ''' </summary>
    Private _PK_EstatutoAlunoProvaRecuperacao As Integer
    Public Property PK_EstatutoAlunoProvaRecuperacao() As Integer
        Get
            Return _PK_EstatutoAlunoProvaRecuperacao
        End Get
        Set(ByVal value As Integer)
            _PK_EstatutoAlunoProvaRecuperacao = value
        End Set
    End Property

    Private _FK_Matricula As Integer
    Public Property FK_Matricula() As Integer
        Get
            Return _FK_Matricula
        End Get
        Set(ByVal value As Integer)
            _FK_Matricula = value
        End Set
    End Property

    Private _FK_Turma As Integer
    Public Property FK_Turma() As Integer
        Get
            Return _FK_Turma
        End Get
        Set(ByVal value As Integer)
            _FK_Turma = value
        End Set
    End Property

    ''' <summary>
    ''' The date is kept as a String, so whatever text the caller supplies is stored and returned
    ''' unchanged. No parsing or format check happens here, and code that needs a Date must convert
    ''' it itself.
    ''' </summary>
    Private _Data_Medida As String
    Public Property Data_Medida() As String
        Get
            Return _Data_Medida
        End Get
        Set(ByVal value As String)
            _Data_Medida = value
        End Set
    End Property

    Private _FK_MatrizCurricular As Integer
    Public Property FK_MatrizCurricular() As Integer
        Get
            Return _FK_MatrizCurricular
        End Get
        Set(ByVal value As Integer)
            _FK_MatrizCurricular = value
        End Set
    End Property

    Private _FK_Disciplina As Integer
    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _FK_Disciplina = value
        End Set
    End Property

    Private _Nome_Disciplina As String
    Public Property Nome_Disciplina() As String
        Get
            Return _Nome_Disciplina
        End Get
        Set(ByVal value As String)
            _Nome_Disciplina = value
        End Set
    End Property

    Private _Descricao_Modalidade As String
    Public Property Descricao_Modalidade() As String
        Get
            Return _Descricao_Modalidade
        End Get
        Set(ByVal value As String)
            _Descricao_Modalidade = value
        End Set
    End Property

    Private _Descricao_Avaliacao As String
    Public Property Descricao_Avaliacao() As String
        Get
            Return _Descricao_Avaliacao
        End Get
        Set(ByVal value As String)
            _Descricao_Avaliacao = value
        End Set
    End Property

    ''' <summary>
    ''' Justified and unjustified absences are separate Integer counts. Nothing here totals them or
    ''' rejects negative values.
    ''' </summary>
    Private _Faltas_Justificadas As Integer
    Public Property Faltas_Justificadas() As Integer
        Get
            Return _Faltas_Justificadas
        End Get
        Set(ByVal value As Integer)
            _Faltas_Justificadas = value
        End Set
    End Property

    Private _Faltas_Injustificadas As Integer
    Public Property Faltas_Injustificadas() As Integer
        Get
            Return _Faltas_Injustificadas
        End Get
        Set(ByVal value As Integer)
            _Faltas_Injustificadas = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments are positional and seven of the eleven are Integer. Swapping FKTurma and
    ''' FKMatrizCurricular, for example, still compiles and silently stores each id in the other's
    ''' property, so callers must keep the declared order.
    ''' </summary>
    Public Sub New(ByVal PKEstatutoAlunoProvaRecuperacao As Integer, ByVal FKMatricula As Integer, ByVal FKTurma As Integer, ByVal DataMedida As String, ByVal FKMatrizCurricular As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal DescricaoModalidade As String, ByVal DescricaoAvaliacao As String, ByVal FaltasJustificadas As Integer, ByVal FaltasInjustificadas As Integer)
        ' Fields are set directly rather than through the properties. The effect is the same,
        ' since every setter in this class only assigns its field.
        _PK_EstatutoAlunoProvaRecuperacao = PKEstatutoAlunoProvaRecuperacao
        _FK_Matricula = FKMatricula
        _FK_Turma = FKTurma
        _Data_Medida = DataMedida
        _FK_MatrizCurricular = FKMatrizCurricular
        _FK_Disciplina = FKDisciplina
        _Nome_Disciplina = NomeDisciplina
        _Descricao_Modalidade = DescricaoModalidade
        _Descricao_Avaliacao = DescricaoAvaliacao
        _Faltas_Justificadas = FaltasJustificadas
        _Faltas_Injustificadas = FaltasInjustificadas
    End Sub
End Class
End Namespace
