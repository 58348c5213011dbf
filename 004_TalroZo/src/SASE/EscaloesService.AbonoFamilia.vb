Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class EscaloesService

        ''' <summary>
        ''' The SASE tiers of the school year grouped by the family-allowance bracket they stand for
        ''' (S_Escaloes.EscalaoAbonoFamilia: 1 = A, 2 = B, 3 = C); tiers with no bracket are left out.
        ''' </summary>
        Public Function GetDicionarioAbonoFamiliaListaIdsEscaloes(ByVal AnoLectivo As Integer) As Dictionary(Of Integer, List(Of Integer))
            Dim d As New Dictionary(Of Integer, List(Of Integer))
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Escalo.Columns.Pk_Escalao, DALSASE.Escalo.Columns.EscalaoAbonoFamilia).
                From(DALSASE.Escalo.Schema).Where(DALSASE.Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim af As Integer = dr.Try(DALSASE.Escalo.Columns.EscalaoAbonoFamilia, 0)
                If af <= 0 Then Continue For
                If Not d.ContainsKey(af) Then d(af) = New List(Of Integer)
                d(af).Add(dr.Try(DALSASE.Escalo.Columns.Pk_Escalao, 0))
            Next
            Return d
        End Function

    End Class
End Namespace
