Namespace DALDTOs
    ''' <summary>
    ''' A step of a student's school career: level, year, school year and school, and whether he moved on.
    ''' </summary>
    Public Class DTOPercursoEscolarAluno

        Public Property PK_PercursoEscolarAluno As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_NivelEscolar As Integer
        Public Property Nivel_Escolar As String
        Public Property FK_AnoEscolar As Integer
        Public Property Ano_Curricular As String
        ''' <summary>
        ''' AnoLectivo_Inteiro and AnoLectivo_Texto are independent constructor arguments. Nothing
        ''' here checks that they describe the same school year.
        ''' </summary>
        Public Property AnoLectivo_Inteiro As Integer
        Public Property AnoLectivo_Texto As String
        Public Property Nome_Escola As String
        Public Property Registo_Manual As Boolean
        ''' <summary>
        ''' FK_Turma and FK_Matricula are non-nullable Integers, so they can never be Nothing.
        ''' Whatever integer the caller passes, including 0, is kept as is.
        ''' </summary>
        Public Property FK_Turma As Integer
        Public Property FK_Matricula As Integer
        Public Property Transita_Ano As Boolean

        ''' <summary>
        ''' Copies thirteen positional values unchanged. Several neighbours share a type:
        ''' FK_NivelEscolar and FK_AnoEscolar are both Integer, and Nivel_Escolar and Ano_Curricular
        ''' are both String. Passing either pair in swapped order compiles and silently stores wrong
        ''' data.
        ''' </summary>
        Public Sub New(ByVal PK_PercursoEscolarAluno As Integer, ByVal FK_Aluno As Integer, ByVal FK_NivelEscolar As Integer, ByVal Nivel_Escolar As String, ByVal FK_AnoEscolar As Integer, ByVal Ano_Curricular As String, ByVal AnoLectivo_Inteiro As Integer, ByVal AnoLectivo_Texto As String, ByVal Nome_Escola As String, ByVal Registo_Manual As Boolean, ByVal FK_Turma As Integer, ByVal FK_Matricula As Integer, ByVal Transita_Ano As Boolean)
            Me.PK_PercursoEscolarAluno = PK_PercursoEscolarAluno
            Me.FK_Aluno = FK_Aluno
            Me.FK_NivelEscolar = FK_NivelEscolar
            Me.Nivel_Escolar = Nivel_Escolar
            Me.FK_AnoEscolar = FK_AnoEscolar
            Me.Ano_Curricular = Ano_Curricular
            Me.AnoLectivo_Inteiro = AnoLectivo_Inteiro
            Me.AnoLectivo_Texto = AnoLectivo_Texto
            Me.Nome_Escola = Nome_Escola
            Me.Registo_Manual = Registo_Manual
            Me.FK_Turma = FK_Turma
            Me.FK_Matricula = FK_Matricula
            Me.Transita_Ano = Transita_Ano
        End Sub

    End Class
End Namespace
