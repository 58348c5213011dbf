Namespace DALDTOs
    ''' <summary>
    ''' A student's enrolment in one school year: the enrolment, class, year and school, and which of
    ''' the programmes (basic/secondary, adult education, vocational) it was found in.
    ''' </summary>
    Public Class DTOAlunoTurmaMatricula
        ''' <summary>
        ''' The three flags Matricula_Basico, Matricula_EFA and Matricula_Profissional are set
        ''' separately by the constructor. Nothing in this class makes exactly one of them true, so
        ''' code that needs the programme has to test each flag in turn.
        ''' </summary>
        Public Property FK_Aluno As Integer
        ''' <summary>
        ''' NumeroProcesso is an Integer here, while DTOAlunoParaExame keeps the process number as a
        ''' String. Copying between the two needs a conversion, and leading zeros or non-digit text
        ''' cannot be held here.
        ''' </summary>
        Public Property NumeroProcesso As Integer
        Public Property Nome As String
        Public Property FK_Matricula As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Ano As Integer
        Public Property Nome_AnoEscolar As String
        Public Property Nome_Turma As String
        Public Property FK_EscolaAgrupamento As Integer
        Public Property Nome_Escola As String
        Public Property Matricula_Basico As Boolean
        Public Property Matricula_EFA As Boolean
        Public Property Matricula_Profissional As Boolean
        ''' <summary>The enrolment date as dd-mm-yyyy, or "" when unknown.</summary>
        Public Property DataMatriculaStr As String = ""

        ''' <summary>
        ''' Every property except DataMatriculaStr is filled from the arguments, in the same order
        ''' the properties are declared. DataMatriculaStr keeps its "" initializer until a caller
        ''' assigns it after construction. A new field needs a new parameter and a new assignment,
        ''' kept in that order.
        ''' </summary>
        Public Sub New(fkAluno As Integer, numeroProcesso As Integer, nome As String, fkMatricula As Integer, fkTurma As Integer, fkAno As Integer,
                       nomeAnoEscolar As String, nomeTurma As String, fkEscolaAgrupamento As Integer, nomeEscola As String,
                       matriculaBasico As Boolean, matriculaEFA As Boolean, matriculaProfissional As Boolean)
            Me.FK_Aluno = fkAluno
            Me.NumeroProcesso = numeroProcesso
            Me.Nome = nome
            Me.FK_Matricula = fkMatricula
            Me.FK_Turma = fkTurma
            Me.FK_Ano = fkAno
            Me.Nome_AnoEscolar = nomeAnoEscolar
            Me.Nome_Turma = nomeTurma
            Me.FK_EscolaAgrupamento = fkEscolaAgrupamento
            Me.Nome_Escola = nomeEscola
            Me.Matricula_Basico = matriculaBasico
            Me.Matricula_EFA = matriculaEFA
            Me.Matricula_Profissional = matriculaProfissional
        End Sub
    End Class
End Namespace
