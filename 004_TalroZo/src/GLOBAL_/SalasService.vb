Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    ''' <summary>
    ''' The school's rooms (D_Sala).
    ''' </summary>
    Public Class SalasService

        ''' <summary>
        ''' Room id to its short name, ordered by name: every room, or only those of pksSalas.
        ''' </summary>
        Public Shared Function HashSalasSimples(Optional pksSalas As IEnumerable(Of Integer) = Nothing) As Dictionary(Of Integer, String)
            Dim q = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.Sala.Columns.Pk_Sala, InovarDal.DALIDENT.Sala.Columns.Abreviatura) _
                    .From(InovarDal.DALIDENT.Sala.Schema)
            If pksSalas IsNot Nothing Then
                Dim ids = pksSalas.Distinct().ToList()
                If ids.Count = 0 Then Return New Dictionary(Of Integer, String)
                q = q.Where(InovarDal.DALIDENT.Sala.Columns.Pk_Sala).In(ids)
            End If
            Dim dt = q.OrderAsc(InovarDal.DALIDENT.Sala.Columns.Abreviatura).ExecuteDataSet().Tables(0)
            Dim res As New Dictionary(Of Integer, String)
            For Each r As DataRow In dt.Rows
                res(r.Try(InovarDal.DALIDENT.Sala.Columns.Pk_Sala, 0)) = r.Try(InovarDal.DALIDENT.Sala.Columns.Abreviatura, "")
            Next
            Return res
        End Function

    End Class
End Namespace
