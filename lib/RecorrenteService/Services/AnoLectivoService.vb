Imports InovarRecorrenteDAL.DAL

Namespace Services
    Public Class AnoLectivoService

        ''' <summary>
        ''' The key of the school's active school year, or 0 when none is active.
        ''' </summary>
        Public Function DaPKAnoLectivoActivo(ByVal IDEscola As Integer) As Integer
            Dim PKSQL As DataSet = DB.Select(AnoLectivo.Pk_AnoLectivoColumn).From(AnoLectivo.Schema) _
                .Where(AnoLectivo.Fk_EscolaColumn).IsEqualTo(IDEscola).And(AnoLectivo.ActivoColumn).IsEqualTo(True).ExecuteDataSet()

            If PKSQL.Tables(0).Rows.Count <> 0 Then
                Return CInt(PKSQL.Tables(0).Rows(0)(0))
            End If

            Return 0
        End Function

    End Class
End Namespace
