' Looks up display names for a set of discipline keys and returns them as a key-to-name map. The
' map is empty when no keys are given or the recurring subsystem is off, and keys with no matching
' row are simply absent.
Imports InovarRecorrenteDAL.DAL
Imports SubSonic
Imports MilaLia.Core.Extensions.Data.DataRows
Imports TalroZo.GLOBAL_
Namespace API.Recorrente
Public Class RecorrenteDisciplinasService
    Public Shared Function GetNomesDisciplinas(pkDisciplinas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim u As New UtilService
        Dim dicRetorno As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        If Not pkDisciplinas.HasItems Then Return dicRetorno
        If SubSistema.TemRecorrente Then
            ' Keys are deduplicated and queried in batches of at most 2000, so each IN clause
            ' stays bounded.
            For Each lstPks As List(Of Integer) In u.GetSplittedList(pkDisciplinas.Distinct, 2000)
                Dim dtDisciplinas As DataTable = DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso).From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(lstPks.Distinct).ExecuteDataSet.Tables(0)
                For Each dr As DataRow In dtDisciplinas.Rows
                    ' Assigning through Item overwrites rather than throwing on a repeated key,
                    ' and the Try default yields an empty-string name.
                    dicRetorno.Item(dr.Try(Disciplina.Columns.Pk_Disciplina, 0)) = dr.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                Next
            Next
        End If
        Return dicRetorno
    End Function

End Class
End Namespace
