Imports InovarDal

Namespace SASE
    ''' <summary>
    ''' The social services' sectors (E_Sector), as the cash sheet and charges read them.
    ''' </summary>
    Partial Public Class SetoresService

        ''' <summary>
        ''' The keys of the sectors of one group (GrupoSector), in key order; empty when none.
        ''' </summary>
        Public Function GetIDSectoresPeloGrupo(ByVal GrupoSetor As String) As List(Of Integer)
            Dim ret As New List(Of Integer)
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Sector.Columns.Pk_Sector).From(DALSASE.Sector.Schema) _
                .Where(DALSASE.Sector.Columns.GrupoSector).IsEqualTo(GrupoSetor) _
                .OrderAsc(DALSASE.Sector.Columns.Pk_Sector).ExecuteDataSet().Tables(0)
            For Each row As DataRow In dt.Rows
                ret.Add(CInt(row(0)))
            Next
            Return ret
        End Function

    End Class
End Namespace
