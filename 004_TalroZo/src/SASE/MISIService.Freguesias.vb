Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class MISIService

        ''' <summary>
        ''' The parish of residence (MISI parish id) of each student, by student id; students with none are left out.
        ''' </summary>
        Public Function GetDicIDAlunoIdFregesia(IDsAlunos As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' Returned empty rather than Nothing when there are no ids, so callers can iterate the
            ' result without a null check.
            Dim d As New Dictionary(Of Integer, Integer)
            ' Null or empty input returns at once, without querying the database.
            If IDsAlunos Is Nothing OrElse IDsAlunos.Count = 0 Then Return d
            ' Duplicate ids are dropped before the IN clause, and ids with no student row add no
            ' entry.
            Dim dt As DataTable = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, InovarDal.DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia).
                From(InovarDal.DALIDENT.IdentAluno.Schema).
                Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(IDsAlunos.Distinct.ToList).
                ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' A null or missing parish column reads as 0 through Try, and 0 counts as having
                ' no parish.
                Dim idFreguesia As Integer = dr.Try(InovarDal.DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia, 0)
                If idFreguesia <> 0 Then d(dr.Try(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = idFreguesia
            Next
            Return d
        End Function

    End Class
End Namespace
