Namespace DALDTOsSASE
''' <summary>
''' What an application of a pupil with special needs (NEE) benefits from: specific material (and its
''' description) and transport (its type code, 0 for none, and description).
''' </summary>
Public Class DTOCandidaturaBeneficioNEE

    Public Sub New(ByVal pkCandidaturaBeneficioNEE As Integer, ByVal beneficiaMaterial As Boolean, ByVal descricaoMaterial As String,
                   ByVal beneficiaTransporte As Boolean, ByVal tipoTransporte As Integer, ByVal descricaoTransporte As String)
        PK_CandidaturaBeneficioNEE = pkCandidaturaBeneficioNEE
        Beneficia_Material = beneficiaMaterial
        Descricao_Material = descricaoMaterial
        Beneficia_Transporte = beneficiaTransporte
        Tipo_Transporte = tipoTransporte
        Descricao_Transporte = descricaoTransporte
    End Sub

    Property PK_CandidaturaBeneficioNEE As Integer
    Property Beneficia_Material As Boolean
    Property Descricao_Material As String
    Property Beneficia_Transporte As Boolean
    Property Tipo_Transporte As Integer
    Property Descricao_Transporte As String

End Class
End Namespace
