' Carries one record of a student in support. It holds the student, teacher, subject, class,
' enrolment and enrolment-line keys with their display texts, an attendance flag and an entry
' date. The sixteen-argument constructor copies each value as given. The eighteen-argument one
' turns a nullable entry date into text, hands everything else to the first constructor, then adds
' the support type and end date. DataEntrada is a String on both paths, while DataDeTermo remains
' a nullable Date.
Option Strict On
Namespace DALDTOs
Partial Public Class DTOAlunoEmApoio

    Public Property PK_Aluno_Em_Apoio() As Integer

    Public Property Processo() As Integer

    Public Property FK_Aluno() As Integer

    Public Property Nome_Aluno() As String

    Public Property FK_Professor() As Integer

    Public Property FK_Disciplina() As Integer

    Public Property Disciplina() As String

    Public Property Grupo() As String

    Public Property Frequenta() As Boolean

    Public Property Escola() As String

    Public Property FK_Turma() As Integer

    Public Property Turma() As String

    Public Property FK_Matricula() As Integer

    Public Property FK_LinhaMatricula() As Integer

    Public Property DataEntrada() As String

    Public Property NumMatricula() As Integer

    Public Property FK_TipoApoio() As Integer

    ''' <summary>
    ''' Nullable, unlike DataEntrada. The sixteen-argument constructor leaves it Nothing and leaves
    ''' FK_TipoApoio at 0.
    ''' </summary>
    Public Property DataDeTermo() As Date?

    Public Sub New(
                   PKAlunoEmApoio As Integer, 
                   Processo As Integer, 
                   FKAluno As Integer, 
                   NomeAluno As String, 
                   FKProfessor As Integer, 
                   FKDisciplina As Integer, 
                   Disciplina As String, 
                   Grupo As String, 
                   Frequenta As Boolean, 
                   Escola As String, 
                   FKTurma As Integer, 
                   Turma As String,
                   FKMatricula As Integer,
                   FKLinhaMatricula As Integer,
                   dataEntrada As String,
                   numMatricula As Integer
                )

        Me.PK_Aluno_Em_Apoio = PKAlunoEmApoio
        ' Me. is required because VB names are case-insensitive, so parameters such as Processo,
        ' Disciplina and Turma hide the properties of the same name.
        Me.Processo = Processo
        Me.FK_Aluno = FKAluno
        Me.Nome_Aluno = NomeAluno
        Me.FK_Professor = FKProfessor
        Me.FK_Disciplina = FKDisciplina
        Me.Disciplina = Disciplina
        Me.Grupo = Grupo
        Me.Frequenta = Frequenta
        Me.Escola = Escola
        Me.FK_Turma = FKTurma
        Me.Turma = Turma
        Me.FK_Matricula = FKMatricula
        Me.FK_LinhaMatricula = FKLinhaMatricula
        Me.DataEntrada = dataEntrada
        Me.NumMatricula = numMatricula
    
    End Sub

    ''' <summary>
    ''' As the constructor above, with the support's start as a date (DataEntrada as "dd-MM-yyyy", "" when not
    ''' given), its type and its end.
    ''' </summary>
    Public Sub New(PKAlunoEmApoio As Integer, Processo As Integer, FKAluno As Integer, NomeAluno As String, FKProfessor As Integer,
                   FKDisciplina As Integer, Disciplina As String, Grupo As String, Frequenta As Boolean, Escola As String,
                   FKTurma As Integer, Turma As String, FKMatricula As Integer, FKLinhaMatricula As Integer, dataEntrada As Date?,
                   numMatricula As Integer, fkTipoApoio As Integer, dataDeTermo As Date?)
        ' Passes the shared fields through the shorter constructor so each is assigned in one
        ' place. For example, an entry date of day 5, month 3 reaches DataEntrada as "05-03-" plus
        ' the four-digit year, whatever the culture's date separator, because the hyphens in the
        ' custom format are literal.
        Me.New(PKAlunoEmApoio, Processo, FKAluno, NomeAluno, FKProfessor, FKDisciplina, Disciplina, Grupo, Frequenta, Escola, FKTurma, Turma,
               FKMatricula, FKLinhaMatricula, If(dataEntrada.HasValue, dataEntrada.Value.ToString("dd-MM-yyyy"), ""), numMatricula)
        Me.FK_TipoApoio = fkTipoApoio
        Me.DataDeTermo = dataDeTermo
    End Sub

End Class 
End Namespace
