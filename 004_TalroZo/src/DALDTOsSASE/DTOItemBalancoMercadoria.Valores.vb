Namespace DALDTOsSASE
    Partial Public Class DTOItemBalancoMercadoria
        ''' <summary>Stock value at the start of the quarter (purchases less outputs of the economic year before it).</summary>
        Public Property ExistenciaInicial As Double
        ''' <summary>Purchases of the quarter (the sector group's charges by RDF date).</summary>
        Public Property Compras As Double
        ''' <summary>Outputs of the quarter (the value of the group's warehouses' outputs).</summary>
        Public Property Saidas As Double
        ''' <summary>ExistenciaInicial + Compras - Saidas.</summary>
        Public ReadOnly Property ExistenciaFinal As Double
            Get
                Return Math.Round(ExistenciaInicial + Compras - Saidas, 2)
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal existenciaInicial As Double, ByVal compras As Double, ByVal saidas As Double)
            Me.ExistenciaInicial = existenciaInicial
            Me.Compras = compras
            Me.Saidas = saidas
        End Sub
    End Class
End Namespace
