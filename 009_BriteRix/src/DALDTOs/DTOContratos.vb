' Holds one contract clause row: record key, clause text, its title and the contract text. The
' parameterless constructor gives key 0 and empty strings; the other sets all four values at once.
Namespace DALDTOs
    Public Class DTOContratos
        Property Pk_ContratoAlunoEmpresa As Integer
        Property Clausula As String
        Property TituloClausula As String
        Property Contrato As String

        Public Sub New()
            Pk_ContratoAlunoEmpresa = 0
            Clausula = ""
            TituloClausula = ""
            Contrato = ""
        End Sub
        Public Sub New(ByVal pkContratoAlunoEmpresa As Integer, ByVal clausula As String, tituloClausula As String, contrato As String)
            Me.Pk_ContratoAlunoEmpresa = pkContratoAlunoEmpresa
            Me.Clausula = clausula
            Me.TituloClausula = tituloClausula
            Me.Contrato = contrato
        End Sub
    End Class
End Namespace
