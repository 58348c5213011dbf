' Counts and checks a teacher's supervision records. Two functions build SQL text that counts
' summaries for one year, one month, one class and one supervising teacher: one works on FCT
' enrolments and one on PAP enrolments. Each reads the total from the first cell of the result. A
' third function uses the query builder to test whether the teacher is secretary of a pedagogical
' team minute, and a fourth reads a teacher's name. No state is shared.
Imports System.Linq
Imports System.Data
Imports BriteRix.DAL
Imports BriteRix.DalService

Namespace DAL

    Partial Public Class ProfessorService


#Region "Sumarios"


        Public Function DaTotalSumariosDoMesFCT(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Integer
            Dim Dt As New System.Data.DataSet

            ' Keeps summaries whose date falls in month Mes of year Ano, so Mes 3 keeps only March
            ' summaries of that year. The join makes the teacher and class filters apply to the
            ' FCT enrolment, and only summaries of type FCT are counted.
            Dim sql As String = "SELECT COUNT(" & SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno & ") AS Total "
            sql &= "FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN "
            sql &= Tables.MatriculaAlunoFCT & " ON "
            sql &= Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = "
            sql &= Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " "
            sql &= "WHERE (YEAR(" & SumarioOrientadorAluno.Columns.DataSumario & ") = " & Ano & ") "
            sql &= "AND (MONTH(" & SumarioOrientadorAluno.Columns.DataSumario & ") = " & Mes & ") "
            sql &= "AND (" & MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " = " & IDProfessor & ") "
            sql &= "AND (" & SumarioOrientadorAluno.Columns.TipoSumario & " = 'FCT') "
            sql &= "AND (" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") "

            Dt = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

            ' A COUNT without GROUP BY returns one row, so 0 comes back only if the result table
            ' is empty; otherwise the first column holds the total.
            If Dt.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                Return CInt(Dt.Tables(0).Rows(0).Item(0))
            End If
        End Function

        Public Function DaTotalSumariosDoMesPAP(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Integer
            Dim Dt As New System.Data.DataSet

            ' Same count as the FCT version, joined to PAP enrolments through the same foreign key
            ' column of the summary table, and limited to type PAP.
            Dim sql As String = "SELECT COUNT(" & SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno & ") AS Total "
            sql &= "FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN "
            sql &= Tables.MatriculaAlunoPAP & " ON "
            sql &= Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = "
            sql &= Tables.MatriculaAlunoPAP & "." & MatriculaAlunoPAP.Columns.Pk_MatriculaAlunoPAP & " "
            sql &= "WHERE (YEAR(" & SumarioOrientadorAluno.Columns.DataSumario & ") = " & Ano & ") "
            sql &= "AND (MONTH(" & SumarioOrientadorAluno.Columns.DataSumario & ") = " & Mes & ") "
            sql &= "AND (" & MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador & " = " & IDProfessor & ") "
            sql &= "AND (" & SumarioOrientadorAluno.Columns.TipoSumario & " = 'PAP') "
            sql &= "AND (" & MatriculaAlunoPAP.Columns.Fk_Turma & " = " & IDTurma & ") "


            Dt = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

            If Dt.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                Return CInt(Dt.Tables(0).Rows(0).Item(0))
            End If
        End Function

        Public Function VerificaProfessorSecretariodaActaEquipaPedagogica(ByVal AnoLectivo As Integer, ByVal IDProfessor As Integer, ByVal IDEscola As Integer) As Boolean
            Dim dtProfDirTurma As New System.Data.DataSet

            ' The selected director column is never read; only whether a row exists matters. Both
            ' joins go through the class key, so a row needs a minute with this secretary, in that
            ' school year, for a class with a curricular offer at that school.
            dtProfDirTurma = DB.Select(Turma.Columns.Fk_ProfessorDirectorTurma) _
                    .From(Turma.Schema) _
                    .InnerJoin(EquipaPedagogicaActa.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                    .InnerJoin(OfertaCurricular.Fk_TurmaColumn, EquipaPedagogicaActa.Fk_TurmaColumn) _
                    .Where(EquipaPedagogicaActa.Columns.Fk_Secretario).IsEqualTo(IDProfessor) _
                    .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                    .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .ExecuteDataSet()

            ' Several matching minutes or offers give several rows, which still returns True.
            If dtProfDirTurma.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Function GetNomeProfessor(ByVal PKProf As Integer) As String
            ' Loads the teacher record by its key and returns its name.
            Dim objProf As New BriteRix.DALIDENT.Professor(PKProf)
            Return objProf.Nome
        End Function

#End Region


    End Class


End Namespace
