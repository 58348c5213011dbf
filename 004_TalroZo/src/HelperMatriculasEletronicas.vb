Imports InovarDal

''' <summary>
''' The reads the renewal forms (RenovacaoDeMatriculaAlunoLoger.GetModel) make about an enrolment and its student.
''' </summary>
Public Class HelperMatriculasEletronicas

    ' The description of the Catholic moral and religious education, as the renewal prints compare it.
    Private Const MoralCatolicaNome As String = "Católica"

    ''' <summary>The student of the enrolment (an empty record when the enrolment is not found).</summary>
    Public Shared Function IdentAluno(ByVal fkMatricula As Integer) As DALIDENT.IdentAluno
        Dim mat As New DALENSINOBASICO.Matricula(fkMatricula)
        If mat.IsNew Then Return New DALIDENT.IdentAluno()
        Return New DALIDENT.IdentAluno(mat.Fk_Aluno)
    End Function

    ''' <summary>The parish's name ("" when not found).</summary>
    Public Shared Function Freguesia(ByVal idFreguesia As Integer) As String
        Return If(New DALMISI.Freguesias_Misi(idFreguesia).Freguesia, "")
    End Function

    ''' <summary>
    ''' The municipality of the parish (a municipality's code is the first 4 digits of its parishes', as
    ''' AlunoService.Get_DadosMoradaNaturalidade reads it); "" when not found.
    ''' </summary>
    Public Shared Function Conselho(ByVal idFreguesia As Integer) As String
        Dim codFreg = If(New DALMISI.Freguesias_Misi(idFreguesia).CodFreg, "").Trim()
        If codFreg.Length < 4 Then Return ""
        Return If(New DALMISI.Concelhos_Misi(DALMISI.Concelhos_Misi.Columns.CodConc, codFreg.Substring(0, 4)).Concelho, "")
    End Function

    ''' <summary>The student wants moral and religious education, Catholic.</summary>
    Public Shared Function MoralCatolica(ByVal temMoral As Boolean, ByVal nomeMoral As String) As Boolean
        Return temMoral AndAlso String.Equals(If(nomeMoral, "").Trim(), MoralCatolicaNome, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The student wants moral and religious education of another confession (named, not Catholic).</summary>
    Public Shared Function MoralOutraConfissao(ByVal temMoral As Boolean, ByVal nomeMoral As String) As Boolean
        Return temMoral AndAlso Not String.IsNullOrWhiteSpace(nomeMoral) AndAlso Not MoralCatolica(temMoral, nomeMoral)
    End Function

    ''' <summary>The subject's full name ("" for none or not found).</summary>
    Public Shared Function NomeDisciplina(ByVal idDisciplina As Integer) As String
        If idDisciplina <= 0 Then Return ""
        Return If(New DALENSINOBASICO.Disciplina(idDisciplina).NomeExtenso, "")
    End Function

    ''' <summary>
    ''' Whether the form hides the foreign languages: a foreign language is chosen on entering the 2nd cycle
    ''' (the 5º, LEI) and the 3rd (the 7º, LEII), so the section shows for a student of the 4º to the 8º year
    ''' (the year read from the enrolment's level name, as RenovaMatriculaService reads it) and hides otherwise.
    ''' </summary>
    Public Shared Function SuprimeSeccaoLinguasEstrangeiras(ByVal fkMatricula As Integer) As Boolean
        Dim mat As New DALENSINOBASICO.Matricula(fkMatricula)
        If mat.IsNew Then Return True
        Dim designacao = New DALIDENT.NomeAnoEscolar(mat.Fk_Nivel).Designacao
        If Not IsNumeric(designacao) Then Return True
        Dim ano = CInt(designacao)
        Return ano < 4 OrElse ano > 8
    End Function

    ''' <summary>The course of the enrolment's class (through its curricular offers); 0 when it has none.</summary>
    Public Shared Function IDCursoPelaMatricula(ByVal fkMatricula As Integer) As Integer
        Dim mat As New DALENSINOBASICO.Matricula(fkMatricula)
        If mat.IsNew Then Return 0
        Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName) _
               .From(DALENSINOBASICO.OfertaCurricular.Schema) _
               .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
               .Where(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(mat.Fk_Turma) _
               .ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>The course's name by its id (empty when the course is not found).</summary>
    Public Shared Function HashCursos(ByVal idCurso As Integer) As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)
        Dim curso As New DALENSINOBASICO.Curso(idCurso)
        If Not curso.IsNew Then res(idCurso) = If(curso.Nome, "")
        Return res
    End Function

End Class
