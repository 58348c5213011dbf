Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace IOStudentGalmelio
    ''' <summary>
    ''' One school year of a student's career, read from one student and saved for another: the year, the class,
    ''' its school year's name, the school and the enrolment date, from the student's enrolment of that year (the
    ''' latest when there are several).
    ''' </summary>
    Public Class StudentCareerPerYear
        Public Property SchoolYear As Integer
        Public Property ClassName As String = ""
        Public Property YearName As String = ""
        Public Property SchoolName As String = ""
        Public Property EnrolmentDate As Date

        Public Sub New(ByVal idStudent As Integer, ByVal schoolYear As Integer)
            FillCareerYear(idStudent, schoolYear)
        End Sub

        ''' <summary>
        ''' Leaves the properties empty; SchoolYear must be set before SaveCareerYear or it exits without writing.
        ''' </summary>
        Public Sub New()
        End Sub

        Private Sub FillCareerYear(ByVal idStudent As Integer, ByVal schoolYear As Integer)
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName & " DataMatricula",
                                                            DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName & " Designacao",
                                                            DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano",
                                                            DALENSINOBASICO.Turma.Fk_EscolaColumn.QualifiedName & " Fk_Escola") _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idStudent) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(schoolYear) _
                .OrderDesc(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Exit Sub
            Dim r = dt.Rows(0)
            Me.SchoolYear = schoolYear
            ClassName = r.Try("Designacao", "")
            EnrolmentDate = r.Try("DataMatricula", Date.MinValue)
            Dim fkAno As Integer = r.Try("Fk_Ano", 0)
            If fkAno <> 0 Then YearName = New DALIDENT.NomeAnoEscolar(fkAno).Designacao & ""
            Dim escolas = EnsinoBasico.UtilService.HashEscolaAgrupamento({r.Try("Fk_Escola", 0)})
            If escolas.Count > 0 Then SchoolName = escolas.Values.First().NomeEscola & ""
        End Sub

        ''' <summary>
        ''' Writes the year as an entry of the student's path (HistoricoPercurso): no file shows another store for a
        ''' career year received from another school, so it is kept as HistoricoDePercursoService.SetHistorico keeps one.
        ''' </summary>
        Public Sub SaveCareerYear(ByVal idStudent As Integer, userAndIp As String)
            If SchoolYear = 0 Then Exit Sub
            Dim situacao As String = String.Join(" ", {CStr(SchoolYear), YearName, ClassName}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
            Dim his As New DALIDENT.HistoricoPercurso() With {.Fk_Aluno = idStudent, .Data = EnrolmentDate, .Situacao = situacao, .Escola = SchoolName}
            his.Save(userAndIp)
        End Sub

    End Class

End Namespace
