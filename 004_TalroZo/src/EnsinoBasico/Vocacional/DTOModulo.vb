Namespace EnsinoBasico.Vocacional

    ''' <summary>
    ''' A module of a vocational course plan row (C_MatrizModuloVocacional): its code, number, description and
    ''' order, whether it is a unit of credit (and its points), and its hours in each year (Distribuicao).
    ''' </summary>
    Public Class DTOModulo
        Public Property Pk_MatrizModuloVocacional As Integer
        Public Property Fk_MatrizCurricular As Integer
        Public Property Cod As String
        Public Property Numero As Integer
        Public Property Descricao As String
        Public Property OrdemModulo As Integer
        Public Property DoTipoUC As Boolean
        Public Property PontosUC As Double
        Public Property Distribuicao As New List(Of DTODistribuicaoModulo)

        ''' <summary>The module's code as the prints show it, or its number when it has no code.</summary>
        Public ReadOnly Property NumeroParaMostrar As String
            Get
                Return If(String.IsNullOrWhiteSpace(Cod), CStr(Numero), Cod)
            End Get
        End Property

        ''' <summary>The latest year in which the module has hours; an empty year (Ano "") when it has none.</summary>
        Public ReadOnly Property UltimoAnoDaDistribuicao As DTODistribuicaoModulo
            Get
                Return If(If(Distribuicao, New List(Of DTODistribuicaoModulo)).Where(Function(d) d.CargaHoraria > 0).OrderBy(Function(d) d.Fk_Ano).LastOrDefault(),
                          New DTODistribuicaoModulo With {.Ano = ""})
            End Get
        End Property
    End Class

    ''' <summary>A module's hours in one school year (a row of C_DistribuicaoModuloVocacional) and the year's name.</summary>
    Public Class DTODistribuicaoModulo
        Public Property Pk_DistribuicaoModuloVocacional As Integer
        Public Property Fk_Ano As Integer
        Public Property Ano As String
        Public Property CargaHoraria As Double
    End Class

End Namespace
