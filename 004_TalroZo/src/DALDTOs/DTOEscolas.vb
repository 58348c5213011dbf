' Carries one school row with its key, code, Agrup_ID, name, Sede and Freguesia, set through a
' seven-argument constructor.
Namespace DALDTOs
    Public Class DTOEscolas

        Public Property PK_Escola() As Integer

        Public Property CodEscola() As String

        Public Property Agrup_ID() As Integer

        Public Property Nome() As String

        Public Property Sede() As String

        Public Property Freguesia() As String

        Public Property _AgrupIDParaFiltros() As Integer

        ''' <summary>
        ''' Declared without an access modifier, this constructor is Public by VB rules. Freguesia
        ''' takes the CodigoFreguesia argument. Agrup_ID and _AgrupIDParaFiltros are separate
        ''' inputs, so nothing keeps them equal.
        ''' </summary>
        Sub New(ByVal PKEscola As Integer, ByVal CodigoEscola As String, ByVal AgrupID As Integer, ByVal NomeEscola As String, _
                ByVal EscolaSede As String, ByVal CodigoFreguesia As String, ByVal AgrupIDParaFiltros As Integer)

            PK_Escola = PKEscola
            CodEscola = CodigoEscola
            Agrup_ID = AgrupID
            Nome = NomeEscola
            Sede = EscolaSede
            Freguesia = CodigoFreguesia
            _AgrupIDParaFiltros = AgrupIDParaFiltros

        End Sub

    End Class

End Namespace
