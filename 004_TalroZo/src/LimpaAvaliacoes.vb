' Rewrites every stored evaluation by parsing its Actividade JSON, blanking six grade fields that
' hold "0", and saving the re-serialized record back.
Imports MilaLia.Core.Shared
Imports TalroZo.Angola
Imports ServiceStack.Text
Imports ServiceStack

Public Class LimpaAvaliacoes
    Public Sub Run()
        Dim api As New MilaLia.Avaliacoes.V3.API("", AppItem.Regular)

        Dim avs = api.ListarTodasAsAvaliacoes

        For Each av In avs

            Dim ad = av.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)()

            ' Only the exact string "0" is cleared. Values such as "0.0" or " 0" are kept.
            If ad.CAP = "0" Then ad.CAP = ""
            If ad.CF = "0" Then ad.CF = ""
            If ad.CPE = "0" Then ad.CPE = ""
            If ad.CPP = "0" Then ad.CPP = ""
            If ad.CR = "0" Then ad.CR = ""
            If ad.MAC = "0" Then ad.MAC = ""

            av.Actividade = ad.ToJson

            api.GravarAvaliacao(av)
        Next

    End Sub
End Class
