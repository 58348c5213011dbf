Namespace DALDTOsSASE
''' <summary>
''' A dish of a SIGE meal as the SIGE canteen import stores it: the canteen day, the meal's external key
''' ("title#period"), its menu kind and meal kind (own keys beside SIGE's), the dish's number and kind
''' (1 soup, 2 main course, 3 dessert) and its description.
''' </summary>
Public Class DTORefeitorioPratoSige

    Public Sub New(ByVal pkRefeitorioPratoSige As Integer, ByVal fkRefeicaoDia As Integer, ByVal fkRegistoExterno As String, ByVal fkTipoEmenta As Integer,
                   ByVal fkTipoEmentaExterno As String, ByVal nomeTipoEmenta As String, ByVal fkTipoRefeicao As Integer, ByVal fkTipoRefeicaoExterno As String,
                   ByVal nomeTipoRefeicao As String, ByVal fkTipoPrato As Integer, ByVal tipoPrato As String, ByVal nomeTipoPrato As String, ByVal descricaoPrato As String)
        PK_RefeitorioPratoSige = pkRefeitorioPratoSige
        FK_RefeicaoDia = fkRefeicaoDia
        FK_RegistoExterno = fkRegistoExterno
        FK_TipoEmenta = fkTipoEmenta
        FK_TipoEmentaExterno = fkTipoEmentaExterno
        Nome_TipoEmenta = nomeTipoEmenta
        FK_TipoRefeicao = fkTipoRefeicao
        FK_TipoRefeicaoExterno = fkTipoRefeicaoExterno
        Nome_TipoRefeicao = nomeTipoRefeicao
        FK_TipoPrato = fkTipoPrato
        Tipo_Prato = tipoPrato
        Nome_TipoPrato = nomeTipoPrato
        Descricao_Prato = descricaoPrato
    End Sub

    Property PK_RefeitorioPratoSige As Integer
    Property FK_RefeicaoDia As Integer
    Property FK_RegistoExterno As String
    Property FK_TipoEmenta As Integer
    Property FK_TipoEmentaExterno As String
    Property Nome_TipoEmenta As String
    Property FK_TipoRefeicao As Integer
    Property FK_TipoRefeicaoExterno As String
    Property Nome_TipoRefeicao As String
    Property FK_TipoPrato As Integer
    Property Tipo_Prato As String
    Property Nome_TipoPrato As String
    Property Descricao_Prato As String

End Class
End Namespace
