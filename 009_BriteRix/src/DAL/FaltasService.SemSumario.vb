Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class FaltasService

        ''' <summary>
        ''' As GetLinhaMatriculasModulos_EF_NF, for a summary not saved yet: the module distribution and
        ''' the lesson's date are given. Entries are "enrolment line key#EF" (failed by absences before
        ''' the lesson's day) or "#NF" (did not attend).
        ''' </summary>
        Public Function GetLinhaMatriculasModulos_EF_NF_SemSumario(IDDistribuicaoModulo As Integer, DataSumario As Date) As List(Of String)
            Dim LstEF_NF As New List(Of String)
            Dim dt As DataTable = DB.Select(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, LinhaMatriculaModulo.Columns.DataSituacaoModulo) _
                .From(LinhaMatriculaModulo.Schema) _
                .Where(LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo).IsEqualTo(IDDistribuicaoModulo) _
                .And(LinhaMatriculaModulo.Columns.Fk_SituacaoModulo).In(New List(Of Integer) From {4, 5}) _
                .ExecuteDataSet.Tables(0)
            For Each r As DataRow In dt.Rows
                Dim PkLinhaMatricula As Integer = r.Try("FK_LinhaMatricula", 0)
                Select Case r.Try("Fk_SituacaoModulo", 0)
                    Case 4
                        If r.Try(Of Date)("DataSituacaoModulo", New Date(1900, 1, 1)).Date < DataSumario.Date Then LstEF_NF.Add(PkLinhaMatricula & "#EF")
                    Case 5
                        LstEF_NF.Add(PkLinhaMatricula & "#NF")
                End Select
            Next
            Return LstEF_NF
        End Function

    End Class
End Namespace
