Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    ''' <summary>
    ''' The records of a CEF enrolment's final stage: its qualification (ECT and PAF marks) and the student's
    ''' work placement in the course.
    ''' </summary>
    Public Class ECTService

        ''' <summary>
        ''' The qualification of the enrolment; when it has none, a new one for it, which Save creates.
        ''' </summary>
        Public Shared Function GetHabilitacao(pkMatricula As Integer) As Habilitacao
            Dim h As New Habilitacao(Habilitacao.Columns.Fk_Matricula, pkMatricula)
            If h.IsNew Then h.Fk_Matricula = pkMatricula
            Return h
        End Function

        ''' <summary>
        ''' The work placement of the enrolment's student in the enrolment's course (one per student and course,
        ''' as EmpresaService keeps them); a new record when there is none.
        ''' </summary>
        Public Shared Function GetMatricula(pkMatricula As Integer) As MatriculaAlunoCEFECT
            Dim mat = (New MatriculaService).GetAlunoCurso(pkMatricula)
            Dim pk As Integer = MilaLia.Core.Extensions.Data.FirstCell(Of Integer)(DB.Select(MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT) _
                                                 .From(MatriculaAlunoCEFECT.Schema).Where(MatriculaAlunoCEFECT.Columns.Fk_Aluno).IsEqualTo(mat.fkAluno) _
                                                 .And(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(mat.fkCurso) _
                                                 .ExecuteDataSet.Tables(0), 0)
            If pk = 0 Then Return New MatriculaAlunoCEFECT
            Return New MatriculaAlunoCEFECT(pk)
        End Function

    End Class
End Namespace
