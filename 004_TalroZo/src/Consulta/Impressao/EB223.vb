' Builds a PDF for one consultation detail by copying its date, requested meeting, room and both
' observation fields into a report data object, adding a QR code built from the record's
' JSON-serialized key, then handing that object to CS18 and returning its ToPDF bytes.
Imports TalroZo.Consulta.Atendimento
Imports MilaLia.Reporting

Namespace Consulta.Impressao
Public Class EB223

    Public Shared Function Print(atendimentoDTDetalhe As AtendimentoDTDetalhe) As Byte()
        Dim cabecalho = New Relatorios.Alunos.EB223.Relatorio.Dados With {
                                                     .Data = atendimentoDTDetalhe.Data.GetValueOrDefault(),
                                                     .ReuniaoSolicitada = atendimentoDTDetalhe.ReuniaoSolicitada,
                                                     .Sala = atendimentoDTDetalhe.Sala,
                                                     .Observacao = atendimentoDTDetalhe.Observacao,
                                                     .ObservacaoDT = atendimentoDTDetalhe.ObservacaoDT,
                                                     .QRCode = QRCodeService.GetQRCodeConsulta(Newtonsoft.Json.JsonConvert.SerializeObject(atendimentoDTDetalhe.PkAtendimentoDT))
                                                 }

        Dim CS18 = New i9.relatorios.consulta.CS18(cabecalho)
        Return CS18.ToPDF()
    End Function

End Class
End Namespace
