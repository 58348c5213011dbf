Namespace Pessoal
''' <summary>Angola's payroll: the months an extra processing of a month covers.</summary>
Partial Public Class VencimentosAngolaService

    ''' <summary>The month and its additional months (23 to 93 for March), as a comma-separated list for an SQL IN.</summary>
    Public Function GetMesParaProcessamentoExtra(ByVal Mes As Integer) As String
        Dim Meses As New List(Of Integer) From {Mes}
        Meses.AddRange(UtilVencimentosService.DaCodigosMesesAdicionais(UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)))
        Return String.Join(", ", Meses.Distinct())
    End Function

End Class
End Namespace
