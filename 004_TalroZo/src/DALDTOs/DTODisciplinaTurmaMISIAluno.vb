Namespace DALDTOs
''' <summary>
''' A student's MISI subject parameter in a vocational class (key 0: none saved yet), with the
''' student's process number, name and order number in the class.
''' </summary>
Public Class DTODisciplinaTurmaMISIAluno
    Public Property PK_DisciplinaTurmaMISIAluno As Integer
    Public Property FK_Matricula As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Aluno As String
    Public Property Nome_Parametro As String
    Public Property NumeroOrdem As Integer
    Public Property Observacao As String

    Public Sub New(PK_DisciplinaTurmaMISIAluno As Integer, FK_Matricula As Integer, Numero_Processo As Integer, Nome_Aluno As String,
                   Nome_Parametro As String, NumeroOrdem As Integer, Observacao As String)
        Me.PK_DisciplinaTurmaMISIAluno = PK_DisciplinaTurmaMISIAluno
        Me.FK_Matricula = FK_Matricula
        Me.Numero_Processo = Numero_Processo
        Me.Nome_Aluno = Nome_Aluno
        Me.Nome_Parametro = Nome_Parametro
        Me.NumeroOrdem = NumeroOrdem
        Me.Observacao = Observacao
    End Sub
End Class

''' <summary>
''' A saved MISI subject parameter of a student's enrolment in a class and curricular matrix.
''' </summary>
Public Class DTODisciplinaTurmaMISIAluno_Simple
    Public _Pk_DisciplinaTurmaMISIAluno As Integer
    Public _Fk_Turma As Integer
    Public _Fk_Matricula As Integer
    Public _Fk_Disciplina As Integer
    Public _NomeParametro As String
    Public _Fk_MatrizCurricular As Integer
    Public _Observacao As String

    Public Sub New(Pk_DisciplinaTurmaMISIAluno As Integer, Fk_Turma As Integer, Fk_Matricula As Integer, Fk_Disciplina As Integer,
                   NomeParametro As String, Fk_MatrizCurricular As Integer, Observacao As String)
        _Pk_DisciplinaTurmaMISIAluno = Pk_DisciplinaTurmaMISIAluno
        _Fk_Turma = Fk_Turma
        _Fk_Matricula = Fk_Matricula
        _Fk_Disciplina = Fk_Disciplina
        _NomeParametro = NomeParametro
        _Fk_MatrizCurricular = Fk_MatrizCurricular
        _Observacao = Observacao
    End Sub
End Class
End Namespace
