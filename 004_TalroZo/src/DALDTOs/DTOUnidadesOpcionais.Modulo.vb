Namespace DALDTOs
    Partial Public Class DTOUnidadesOpcionais

        ''' <summary>An optional unit filled from its module (RecuperacaoDeModulos): code and load as the module holds them.</summary>
        Public Sub New()
        End Sub

        Public Property CodigoDesignativo As String

        Public Property CargaHoraria As Double

    End Class
End Namespace
