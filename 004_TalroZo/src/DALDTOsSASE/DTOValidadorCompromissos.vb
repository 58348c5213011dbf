' Holds one row reported by accounting validation of compromissos. It carries a record key, a
' document number, a payment date as text, the amounts DifVSIva, DifVIva and DifVTotalCIva, a
' sector and sheet notes. DTOValidadorContabilidade gathers these in Lista_Compromissos.
Namespace DALDTOsSASE
Public Class DTOValidadorCompromissos

    Property PK_Registo As Integer
    Property Numero_Doc As Integer
    Property Data_Pagamento As String
    Property DifVSIva As Double
    Property DifVIva As Double
    Property DifVTotalCIva As Double
    Property Sector As String
    Property Observacoes_Folha As String

    Public Sub New(ByVal PKRegisto As Integer, ByVal NumeroDoc As Integer, ByVal DataPagamento As String, ByVal difvsiva As Double, ByVal difviva As Double, ByVal difvtotalciva As Double, ByVal sector As String, ByVal ObservacoesFolha As String)

        Me.PK_Registo = PKRegisto
        Me.Numero_Doc = NumeroDoc
        Me.Data_Pagamento = DataPagamento
        Me.DifVSIva = difvsiva
        Me.DifVIva = difviva
        Me.DifVTotalCIva = difvtotalciva
        Me.Sector = sector
        Me.Observacoes_Folha = ObservacoesFolha
    End Sub

End Class
End Namespace
