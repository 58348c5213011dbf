Imports System.IO

''' <summary>
''' The receipt of a guardian's appointment with the class director (EB223's data): when and where,
''' the meeting asked for, the notes and the QR code that identifies it.
''' </summary>
Partial Public Class CS18
    Inherits Telerik.Reporting.Report

    Public Sub New(dados As Global.Relatorios.Alunos.EB223.Relatorio.Dados)
        InitializeComponent()
        txtIDRelatorio.Value = "CS18"
        txtData.Value = dados.Data.ToString("dd-MM-yyyy HH:mm")
        txtSala.Value = dados.Sala
        txtReuniaoSolicitada.Value = dados.ReuniaoSolicitada
        txtObservacao.Value = dados.Observacao
        txtObservacaoDT.Value = dados.ObservacaoDT
        If dados.QRCode IsNot Nothing Then
            picQRCode.Value = System.Drawing.Image.FromStream(New MemoryStream(dados.QRCode))
        End If
    End Sub
End Class
