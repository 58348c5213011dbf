Namespace DALDTOs
    ''' <summary>
    ''' A student of a class with the shift he attends in one subject.
    ''' </summary>
    Public Class DTOAlunoTurnoTurma

        ''' <summary>
        ''' FK_Aluno, PK_LinhaMatricula and FK_Matricula link the row to the student, his enrolment
        ''' line and his enrolment.
        ''' </summary>
        Public Property FK_Aluno As Integer
        Public Property PK_LinhaMatricula As Integer
        Public Property FK_Matricula As Integer
        Public Property Numero_Ordem As Integer
        Public Property Numero_Processo As Integer
        Public Property Nome_Aluno As String
        ''' <summary>
        ''' Numero_Turno and Turno are kept as two separate integers. The constructor only copies
        ''' them and never relates one to the other.
        ''' </summary>
        Public Property Numero_Turno As Integer
        Public Property Turno As Integer

        ''' <summary>
        ''' Each argument goes to the property of the same name. There is no parameterless
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal FK_Aluno As Integer, ByVal PK_LinhaMatricula As Integer, ByVal FK_Matricula As Integer, ByVal Numero_Ordem As Integer, ByVal Numero_Processo As Integer, ByVal Nome_Aluno As String, ByVal Numero_Turno As Integer, ByVal Turno As Integer)
            Me.FK_Aluno = FK_Aluno
            Me.PK_LinhaMatricula = PK_LinhaMatricula
            Me.FK_Matricula = FK_Matricula
            Me.Numero_Ordem = Numero_Ordem
            Me.Numero_Processo = Numero_Processo
            Me.Nome_Aluno = Nome_Aluno
            Me.Numero_Turno = Numero_Turno
            Me.Turno = Turno
        End Sub

    End Class
End Namespace
