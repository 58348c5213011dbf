Namespace DALDTOs

    ''' <summary>A clause of a CEF course's training contract (C_CursoContratoFormacao, filled by column name).</summary>
    Public Class DTOContratoCursoCEF
        Public Property Pk_CursoContratoFormacao As Integer
        Public Property Fk_Curso As Integer
        Public Property TituloClausula As String
        Public Property Clausula As String
        Public Property Contrato As String
    End Class

End Namespace
