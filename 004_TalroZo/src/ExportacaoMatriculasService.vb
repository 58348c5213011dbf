Imports InovarDal

''' <summary>
''' What the enrolment exports share: each class's assessment organisation and the term columns the sheets show.
''' </summary>
Public Class ExportacaoMatriculasService

    ''' <summary>
    ''' The assessment organisation (semesters/terms) of each class of the school year, as its extra data holds it.
    ''' </summary>
    Public Shared Function GetConfigsAvaliacao(anoLetivo As Integer, idsTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, DataStructRegular.ConfigTurmaAvaliacaoSemestres)
        Dim srv As New DadosExtraTurmaService()
        Dim res As New Dictionary(Of Integer, DataStructRegular.ConfigTurmaAvaliacaoSemestres)
        For Each idTurma In idsTurma.Distinct()
            res(idTurma) = srv.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
        Next
        Return res
    End Function

    ''' <summary>
    ''' The term columns (term number 1 to 3, label) of the classes: the classic terms of their organisations' main
    ''' periods, by the short name the first class gives them; the three terms (P1, P2, P3) for a class whose
    ''' organisation is not set, as the sheets' headers name them.
    ''' </summary>
    Public Shared Function GetColunasAvaliacao(configs As Dictionary(Of Integer, DataStructRegular.ConfigTurmaAvaliacaoSemestres), idsTurma As IEnumerable(Of Integer)) As List(Of KeyValuePair(Of Integer, String))
        Dim colunas As New SortedDictionary(Of Integer, String)
        For Each idTurma In idsTurma.Distinct()
            Dim cfg As DataStructRegular.ConfigTurmaAvaliacaoSemestres = Nothing
            If configs IsNot Nothing AndAlso configs.TryGetValue(idTurma, cfg) AndAlso cfg IsNot Nothing AndAlso cfg.IsOrganizacaoValida() Then
                For Each p In cfg.Periodos.Where(Function(x) Not x.Intercalar AndAlso x.PeriodoClassico >= 1 AndAlso x.PeriodoClassico <= 3)
                    If Not colunas.ContainsKey(p.PeriodoClassico) Then
                        colunas(p.PeriodoClassico) = If(String.IsNullOrWhiteSpace(p.DesignacaoCurta), "P" & p.PeriodoClassico, p.DesignacaoCurta)
                    End If
                Next
            Else
                For t = 1 To 3
                    If Not colunas.ContainsKey(t) Then colunas(t) = "P" & t
                Next
            End If
        Next
        Return colunas.ToList()
    End Function

End Class
