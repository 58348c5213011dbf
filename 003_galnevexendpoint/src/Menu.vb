' Shows a grid of endpoint addresses for the given app, loaded through the service, and lets the
' user edit URLs and toggle availability. Populate must run first because it stores the app and
' fills the grid. Each row's Tag holds its Endereco, so cell clicks and saves change those objects
' directly. On save, any invalid addresses the service returns are listed in a warning; otherwise
' the grid is reloaded.
Imports Gizmox.WebGUI.Forms
Imports MilaLia.Core.Extensions

Public Class Menu

    Private mainApp As MilaLia.Core.[Shared].AppItem
    Private appURL As String
    Public Sub Populate(ByVal mainApp As MilaLia.Core.[Shared].AppItem, ByVal requestAppPath As String)
        Me.mainApp = mainApp
        Me.appURL = requestAppPath

        PreencheEnderecos()
    End Sub

    Private Sub PreencheEnderecos()
        DGEnderecos.Rows.Clear()
        Dim lEnderecos As List(Of api.Endereco) = api.LigacoesAutoService.GetEnderecos(mainApp).lEnderecos

        For Each e As api.Endereco In lEnderecos
            Dim appDescription As String = CType(e.AppId, MilaLia.Core.[Shared].AppItem).GetDescription

            DGEnderecos.Rows.Add(appDescription, e.Disponivel(), e.URL)
            DGEnderecos.Rows(DGEnderecos.Rows.Count - 1).Tag = e
        Next
    End Sub

    Private Sub btGuardar_Click(sender As Object, e As EventArgs) Handles btGuardar.Click
        Dim lEnderecos As New List(Of api.Endereco)
        For Each row As DataGridViewRow In DGEnderecos.Rows
            ' The Tag holds the same Endereco instance loaded in PreencheEnderecos, so Chave
            ' changes made by cell clicks carry into the saved list.
            Dim endereco As api.Endereco = row.Tag
            endereco.URL = row.Cells(dgtURL.Name).Value
            lEnderecos.Add(endereco)
        Next

        Dim result As List(Of String) = api.LigacoesAutoService.SaveEnderecosWithValidation(mainApp, New api.LigacoesAutomaticas() With {.lEnderecos = lEnderecos})
        If result IsNot Nothing AndAlso result.Any Then
            Dim message As String = "Os seguintes endereços são inválidos e devem ser corrigidos ou eliminados:" & Environment.NewLine & String.Join(Environment.NewLine, result)
            MessageBox.Show(message, "AVISO")
        Else
            PreencheEnderecos()
        End If
    End Sub

    Private Sub DGEnderecos_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGEnderecos.CellClick
        If e.ColumnIndex = dgtDisponivel.Index AndAlso e.RowIndex >= 0 Then
            Dim available As Boolean = CBool(DGEnderecos.Rows(e.RowIndex).Cells(dgtDisponivel.Index).Value)
            Dim endereco As api.Endereco = DGEnderecos.Rows(e.RowIndex).Tag

            ' Availability is kept as the presence of a key. Marking a row available issues a
            ' fresh GUID each time, replacing any earlier key; otherwise the key is cleared.
            If available Then
                endereco.Chave = Guid.NewGuid.ToString
            Else
                endereco.Chave = ""
            End If
        End If
    End Sub
End Class
