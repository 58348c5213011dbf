Imports InovarDal

Public Class AverbamentoPorDefeitoSecundarioService

    ''' <summary>
    ''' Indica se uma determinada escola tem a funcionalidade de averbamento por defeito ativa
    ''' </summary>
    Public Shared Function EscolaComAverbamentoPorDefeitoAtivo(idEscola As Integer) As Boolean
        Return DALIDENT.DB.Select(DALIDENT.Escola.Columns.AverbamentoPorDefeitoES).
            From(DALIDENT.Escola.Schema).
            Where(DALIDENT.Escola.Columns.Pk_Escola).IsEqualTo(idEscola).
            ExecuteScalar(Of Boolean)()
    End Function

    ''' <summary>
    ''' A funcionalidade de averbamento por defeito apenas é válida para os 3 anos do secundário
    ''' </summary>
    Public Shared Function EscolaComAverbamentoPorDefeitoAtivoPorAnoCurricular(escolaComAverbamentoPorDefeito As Boolean, anoCurricular As String) As Boolean
        ' Years outside 10º to 12º always count as active, whatever the school flag. Only the
        ' three secondary years depend on it.
        If Not ({"10º", "11º", "12º"}.Contains(anoCurricular)) Then
            Return True
        End If
        Return escolaComAverbamentoPorDefeito
    End Function

    ''' <summary>
    ''' Indica se um aluno tem a funcionalidade de averbamento por defeito ativo
    ''' Se o averbamento por defeito está ativo, e a data do fim das avaliações da época ainda não passou
    ''' </summary>
    Public Shared Function AlunoComAverbamentoPorDefeito(idAno As Integer, anoLetivo As Integer, idEscola As Integer) As Boolean
        If Not EscolaComAverbamentoPorDefeitoAtivo(idEscola) Then
            Return False
        End If

        Dim dataFimAvaliacoesStr As String = GetDataFimAvaliacoesDaEpoca(idAno, anoLetivo)
        ' An empty or unparseable end date means inactive. Only the date parts are compared, so
        ' the end day itself still counts as active.
        If Not New GLOBAL_.UtilService().EData(dataFimAvaliacoesStr) OrElse Date.Compare(CDate(dataFimAvaliacoesStr).Date, Date.Now.Date) < 0 Then
            Return False
        End If

        Return True
    End Function

    Private Shared Function GetDataFimAvaliacoesDaEpoca(idAno As Integer, anoLetivo As Integer) As String

        Dim datasMatElec = New Consulta.ConfMatriculasElectronicasService().GetDatasParaMatElec(anoLetivo)
        If datasMatElec Is Nothing OrElse Not datasMatElec.Any() Then
            Return ""
        End If

        ' The label is idAno minus 4, so idAno 14 gives "10º". It must match AnoCurricular
        ' exactly.
        Dim anoCurricular = (idAno - 4) & "º"

        Dim matriculasElecEpoca = datasMatElec.FirstOrDefault(Function(x) x.AnoCurricular = anoCurricular)
        If matriculasElecEpoca Is Nothing Then
            Return ""
        End If
        ' An end date containing "1900" is treated as unset and blanked, so the date check in
        ' AlunoComAverbamentoPorDefeito fails.
        If matriculasElecEpoca.FimAvaliacoes.Contains("1900") Then
            matriculasElecEpoca.FimAvaliacoes = ""
        End If

        Return matriculasElecEpoca.FimAvaliacoes
    End Function

End Class
