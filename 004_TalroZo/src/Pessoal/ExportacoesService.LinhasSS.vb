Namespace Pessoal
Partial Public Class ExportacoesService

    ''' <summary>
    ''' The Social Security file's records of one total rate (Taxa) for the lines given: the R1 header, an R2 record per
    ''' line and the R3 total, as CriaFicheiroExportacaoSS writes them for each rate (without the file's R0 record);
    ''' Nothing when no line has that rate.
    ''' </summary>
    Public Function GeraLinhasFicheiroSS(ByVal Ano As Integer, ByVal Mes As Integer, ByVal Linhas As List(Of DALDTOs.DTOLinhaFicheiroSS), ByVal FonteFinanc As Integer, ByVal Taxa As Double,
                                         ByVal NumeroSS As String, ByVal CodigoCaixaPrevidencia As String, ByVal NIFEscola As String, ByVal DescricaoSS As String, ByVal AnoMes As String,
                                         ByVal SeparadorDecimal As String) As System.Text.StringBuilder
        If Linhas Is Nothing OrElse Linhas.Count = 0 Then Return Nothing
        Dim Todo As String = CriaFicheiroExportacaoSS(Ano, Mes, AnoMes, CodigoCaixaPrevidencia, NumeroSS, DescricaoSS, NIFEscola, FonteFinanc, New List(Of Double) From {Taxa}, Linhas).ToString()
        Dim Registos As List(Of String) = Todo.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) Not l.StartsWith("R0")).ToList()
        If Registos.Count = 0 Then Return Nothing
        Dim SB As New System.Text.StringBuilder
        For Each L As String In Registos
            SB.AppendLine(L)
        Next
        Return SB
    End Function

End Class
End Namespace
