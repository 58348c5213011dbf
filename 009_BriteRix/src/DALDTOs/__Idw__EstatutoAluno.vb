' Holds student-statute data of two kinds. The first is a corrective measure taken for an
' enrolment in a subject, with counts of recovered justified and unjustified absences. The second
' is a month with a flag saying whether it is blocked. The measure record is set through its
' constructor straight into backing fields, while the month record keeps explicit private fields
' behind pass-through properties.
Namespace DALDTOs
Public Class DTOEstatoAlunoMedidasCorr
    Property PK_EstatutoAlunoMedidasCorrectivas As Integer
    Property FK_Matricula As Integer
    Property FK_Turma As Integer
    Property Data_Medida As String
    Property FK_MatrizCurricular As Integer
    Property FK_Disciplina As Integer
    Property Nome_Disciplina As String
    Property Descricao_Modalidade As String
    Property Descricao_Avaliacao As String
    Property RecupFaltas_Justificadas As Integer
    Property RecupFaltas_Injust As Integer

    ''' <summary>
    ''' The argument named PKTurma is stored in FK_Turma. Data_Medida stays a string as given, and
    ''' the two absence counts are plain Integers with no range check.
    ''' </summary>
    Sub New(ByVal PKEstatutoAlunoMedidasCorrectivas As Integer, ByVal FKMatricula As Integer, ByVal PKTurma As Integer, ByVal DataMedida As String, ByVal FKMatrizCurricular As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal DescricaoModalidade As String, ByVal DescricaoAvaliacao As String, ByVal RecuFaltasJustificadas As Integer, ByVal RecupFaltasInjust As Integer)
        _PK_EstatutoAlunoMedidasCorrectivas = PKEstatutoAlunoMedidasCorrectivas
        _FK_Matricula = FKMatricula
        _FK_Turma = PKTurma
        _Data_Medida = DataMedida
        _FK_MatrizCurricular = FKMatrizCurricular
        _FK_Disciplina = FKDisciplina
        _Nome_Disciplina = NomeDisciplina
        _Descricao_Modalidade = DescricaoModalidade
        _Descricao_Avaliacao = DescricaoAvaliacao
        _RecupFaltas_Justificadas = RecuFaltasJustificadas
        _RecupFaltas_Injust = RecupFaltasInjust

    End Sub
End Class

Public Class DTOEstatutoAlunoMesBloqueado
    ''' <summary>
    ''' The double underscore keeps these fields from clashing with the property names, which
    ''' themselves begin with one underscore.
    ''' </summary>
    Private __PKEstatutoAlunoMesBloqueado As Integer
    Private __Mes As Integer
    Private __NomeMes As String
    Private __MesBloqueado As Boolean

    Property _PKEstatutoAlunoMesBloqueado() As Integer
        Get
            Return __PKEstatutoAlunoMesBloqueado
        End Get
        Set(ByVal Value As Integer)
            __PKEstatutoAlunoMesBloqueado = Value
        End Set
    End Property

    Property _Mes() As Integer
        Get
            Return __Mes
        End Get
        Set(ByVal Value As Integer)
            __Mes = Value
        End Set
    End Property

    Property _NomeMes() As String
        Get
            Return __NomeMes
        End Get
        Set(ByVal Value As String)
            __NomeMes = Value
        End Set
    End Property

    Property _MesBloqueado() As Boolean
        Get
            Return __MesBloqueado
        End Get
        Set(ByVal Value As Boolean)
            __MesBloqueado = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigns through the properties, which just store into the private fields. Mes and NomeMes
    ''' are kept side by side, and nothing checks that they name the same month.
    ''' </summary>
    Sub New(ByVal PKEstatutoAlunoMesBloqueado As Integer, ByVal Mes As Integer, ByVal NomeMes As String, ByVal MesBloqueado As Boolean)
        _PKEstatutoAlunoMesBloqueado = PKEstatutoAlunoMesBloqueado
        _Mes = Mes
        _NomeMes = NomeMes
        _MesBloqueado = MesBloqueado
    End Sub

End Class
End Namespace
