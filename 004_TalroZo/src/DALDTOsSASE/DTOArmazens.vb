' Carries one record's ten values between layers as plain public properties, with a constructor
' that fills every property from the argument in the same position. Nothing is validated or
' derived, and every property stays writable after construction.
Namespace DALDTOsSASE
    Public Class DTOArmazens
        Public Property PK_Armazens As Integer
        Public Property PK_Escola As Integer
        Public Property PK_Setor As Integer
        Public Property Nome As String
        Public Property Ativo As Boolean
        Public Property PodeApagar As Boolean
        Public Property PK_ArmazemSige As Integer
        Public Property ID_EscolaAgrupamento As Integer
        Public Property _CodigoEscolaMISI As String    '2016.30.08
        Public Property _NumeroOrdem As Integer

        ''' <summary>
        ''' Each argument lands in the property at the same position, so callers passing positional
        ''' arguments must keep this order; swapping two Integer ids compiles without complaint and
        ''' stores them crossed.
        ''' </summary>
        Public Sub New(ByVal IDArmazens As Integer,
                       ByVal IDEscola As Integer,
                       ByVal IDSetor As Integer,
                       ByVal NomeArma As String,
                       ByVal EstadoAtivo As Boolean,
                       ByVal CanDelete As Boolean,
                       ByVal IDSige As Integer,
                       ByVal IdEscolaAgrupamento As Integer,
                       ByVal CodigoEscolaMISI As String,
                       ByVal NumeroOrdem As Integer)
            PK_Armazens = IDArmazens
            PK_Escola = IDEscola
            PK_Setor = IDSetor
            Nome = NomeArma
            Ativo = EstadoAtivo
            PodeApagar = CanDelete
            PK_ArmazemSige = IDSige
            ID_EscolaAgrupamento = IdEscolaAgrupamento
            _CodigoEscolaMISI = CodigoEscolaMISI
            _NumeroOrdem = NumeroOrdem
        End Sub
    End Class
End Namespace
