Imports InovarDal.DALENSINOBASICO

Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' The classes grouped under another for the MISI export (TurmaAgrupadaParaMISI): each grouped class's key
    ''' with, first in its list, the key of the class it is grouped under (as TurmasMISI.DadosTurmas reads
    ''' them). Profissional and Recorrente pick the vocational or the recurrent groupings, neither the regular ones.
    ''' </summary>
    Public Function DaListaTurmasAgrupadasParaExportacaoMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Profissional As Boolean, ByVal Recorrente As Boolean) As Dictionary(Of Integer, List(Of String))
        ' The table holds no school or year column; the callers look up only the classes of the year they export, so other rows do no harm.
        Dim dic As New Dictionary(Of Integer, List(Of String))
        Dim dt As DataTable = DB.Select(TurmaAgrupadaParaMISI.Columns.Fk_TurmaAgrupada, TurmaAgrupadaParaMISI.Columns.Fk_Turma,
                                        TurmaAgrupadaParaMISI.Columns.Regular, TurmaAgrupadaParaMISI.Columns.Profissional, TurmaAgrupadaParaMISI.Columns.Recorrente) _
            .From(TurmaAgrupadaParaMISI.Schema) _
            .OrderAsc(TurmaAgrupadaParaMISI.Columns.Pk_TurmaAgrupadaParaMISI) _
            .ExecuteDataSet().Tables(0)
        For Each r As DataRow In dt.Rows
            Dim ehProfissional As Boolean = Marcado(r(3))
            Dim ehRecorrente As Boolean = Marcado(r(4))
            Dim escolhida As Boolean
            If Profissional Then
                escolhida = ehProfissional
            ElseIf Recorrente Then
                escolhida = ehRecorrente
            Else
                escolhida = Marcado(r(2)) OrElse (Not ehProfissional AndAlso Not ehRecorrente)
            End If
            If Not escolhida OrElse IsDBNull(r(0)) OrElse IsDBNull(r(1)) Then Continue For
            Dim agrupada As Integer = CInt(r(0))
            If agrupada = 0 OrElse dic.ContainsKey(agrupada) Then Continue For
            dic.Add(agrupada, New List(Of String) From {CStr(CInt(r(1)))})
        Next
        Return dic
    End Function

    ''' <summary>A flag column (bit, or text such as "1"/"True") that is set.</summary>
    Private Shared Function Marcado(valor As Object) As Boolean
        If valor Is Nothing OrElse IsDBNull(valor) Then Return False
        Dim texto As String = Trim(CStr(valor))
        Return texto <> "" AndAlso texto <> "0" AndAlso Not String.Equals(texto, "False", StringComparison.OrdinalIgnoreCase)
    End Function

End Class
End Namespace
