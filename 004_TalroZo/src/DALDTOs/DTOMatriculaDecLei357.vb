Namespace DALDTOs
''' <summary>
''' An enrolment under Decree-Law 357 (course conclusion) of a school year, with its subjects.
''' </summary>
Public Class DTOMatriculaDecLei357
    ''' <summary>
    ''' Both dates are text kept as supplied, and Concluiu_Curso is not tied to Data_Conclusao, so a
    ''' concluded course may carry any date string, including an empty one.
    ''' </summary>
    Public Property PK_MatriculaDecLei As Integer
    Public Property FK_Aluno As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Aluno As String
    Public Property Data_Matricula As String
    Public Property FK_Modalidade As Integer
    Public Property Modalidade As String
    Public Property Concluiu_Curso As Boolean
    Public Property Data_Conclusao As String
    Public Property Exportar_MISI As Boolean
    Public Property Lista_Disciplinas As List(Of DTOMatriculaDecLei357Disciplina)
    Public Property Codigo_Escola As String

    ''' <summary>
    ''' Leaves Lista_Disciplinas as Nothing, not as an empty list, so code that reads the subjects
    ''' after this constructor must assign the list first.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Stores the list reference it is given, so later changes to that list show in this enrolment,
    ''' and a Nothing list stays Nothing.
    ''' </summary>
    Sub New(pkMatriculaDecLei As Integer, fkAluno As Integer, numeroProcesso As Integer, nomeAluno As String, dataMatricula As String,
            fkModalidade As Integer, modalidade As String, concluiuCurso As Boolean, dataConclusao As String, exportarMISI As Boolean,
            listaDisciplinas As List(Of DTOMatriculaDecLei357Disciplina), codigoEscola As String)
        Me.PK_MatriculaDecLei = pkMatriculaDecLei
        Me.FK_Aluno = fkAluno
        Me.Numero_Processo = numeroProcesso
        Me.Nome_Aluno = nomeAluno
        Me.Data_Matricula = dataMatricula
        Me.FK_Modalidade = fkModalidade
        Me.Modalidade = modalidade
        Me.Concluiu_Curso = concluiuCurso
        Me.Data_Conclusao = dataConclusao
        Me.Exportar_MISI = exportarMISI
        Me.Lista_Disciplinas = listaDisciplinas
        Me.Codigo_Escola = codigoEscola
    End Sub
End Class

''' <summary>
''' One MISI subject of a Decree-Law 357 enrolment, with its parameter and grade.
''' </summary>
Public Class DTOMatriculaDecLei357Disciplina
    Public Property PK_MatriculaDisciplina As Integer
    Public Property FK_DisciplinaMISI As Integer
    Public Property Nome_Disciplina As String
    ''' <summary>
    ''' The MISI code is an Integer, while the parameter and the grade are text kept as given;
    ''' nothing checks the grade against the parameter.
    ''' </summary>
    Public Property Codigo_MISI As Integer
    Public Property Parametro_MISI As String
    Public Property Nota_Avaliacao As String

    ''' <summary>
    ''' Leaves every key at 0 and every text as Nothing, for the caller to fill property by
    ''' property.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(pkMatriculaDisciplina As Integer, fkDisciplinaMISI As Integer, nomeDisciplina As String, codigoMISI As Integer, parametroMISI As String, notaAvaliacao As String)
        Me.PK_MatriculaDisciplina = pkMatriculaDisciplina
        Me.FK_DisciplinaMISI = fkDisciplinaMISI
        Me.Nome_Disciplina = nomeDisciplina
        Me.Codigo_MISI = codigoMISI
        Me.Parametro_MISI = parametroMISI
        Me.Nota_Avaliacao = notaAvaliacao
    End Sub
End Class
End Namespace
