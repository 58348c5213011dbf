' Carries one record, keyed by PKPessoalReactFSE03 and linked through FKPessoal, as 29 public
' auto-implemented properties whose names begin with an underscore. A single constructor assigns
' each argument to the property of the same name, in the same order. Amounts, rates and hours are
' Double, while counts and document numbers are Integer. All the dates are kept as String, so
' nothing here parses, formats or checks them.
Namespace DALDTOsPESSOAL
''' <summary>
''' Only the 29-argument constructor exists, so instances cannot be created empty; the properties
''' nevertheless stay publicly writable after construction.
''' </summary>
Public Class DTOReactFSE03

    Property _PKPessoalReactFSE03 As Integer
    Property _FKPessoal As Integer
    Property _NIF As String
    Property _Nome As String
    Property _Vencimento As Double
    Property _TaxaSSCGA As Double
    ''' <summary>
    ''' ValorSSCGA is stored alongside TaxaSSCGA and Vencimento, not derived from them. With
    ''' Vencimento 1000 and TaxaSSCGA 0.11 it holds whatever the caller passed, which is 110 only if
    ''' the caller did that multiplication.
    ''' </summary>
    Property _ValorSSCGA As Double
    Property _SubRefeicaoDia As Double
    Property _SubRefeicaoNumDias As Integer
    ''' <summary>
    ''' SubRefeicaoTotal is likewise independent of SubRefeicaoDia and SubRefeicaoNumDias; no
    ''' product is computed here.
    ''' </summary>
    Property _SubRefeicaoTotal As Double

    Property _HorasVencimento As Double
    Property _CHPOPH As Double
    Property _HorasMensais As Double


    Property _TotalImputado As Double
    Property _Tipo As String
    Property _ContaContabGeral As String
    Property _NumLancContabGeral As Integer
    Property _NDocComprovDespesa As Integer
    Property _DataDocComprovDespesa As String
    Property _TipoDocDespesa As String
    Property _NDocComprovPagamento As Integer
    Property _DataComprovPagamento As String
    Property _TipoDocPagamento As String
    Property _ErroLigacaoContabilidade As String
    Property _NumeroCC As String

    Property _NISS As String
    Property _Docente As Boolean

    Property _IndiceVencimento As Integer
    Property _TotalReceberVencimento As Double


    ''' <summary>
    ''' Runs of neighbouring parameters share a type, such as the Doubles from HorasVencimento to
    ''' TotalImputado, so a swapped pair compiles and lands in the wrong properties.
    ''' </summary>
    Sub New(PKPessoalReactFSE03 As Integer, FKPessoal As Integer, NIF As String, Nome As String, Vencimento As Double, TaxaSSCGA As Double, ValorSSCGA As Double, SubRefeicaoDia As Double,
            SubRefeicaoNumDias As Integer, SubRefeicaoTotal As Double, HorasVencimento As Double, CHPOPH As Double, HorasMensais As Double, TotalImputado As Double,
            Tipo As String, ContaContabGeral As String, NumLancContabGeral As Integer, NDocComprovDespesa As Integer, DataDocComprovDespesa As String, TipoDocDespesa As String,
            NDocComprovPagamento As Integer, DataComprovPagamento As String, TipoDocPagamento As String, ErroLigacaoContabilidade As String, NumeroCC As String, NISS As String,
            Docente As Boolean, IndiceVencimento As Integer, TotalReceberVencimento As Double)

        Me._PKPessoalReactFSE03 = PKPessoalReactFSE03
        Me._FKPessoal = FKPessoal
        Me._NIF = NIF
        Me._Nome = Nome
        Me._Vencimento = Vencimento
        Me._TaxaSSCGA = TaxaSSCGA
        Me._ValorSSCGA = ValorSSCGA
        Me._SubRefeicaoDia = SubRefeicaoDia
        Me._SubRefeicaoNumDias = SubRefeicaoNumDias
        Me._SubRefeicaoTotal = SubRefeicaoTotal
        Me._HorasVencimento = HorasVencimento
        Me._CHPOPH = CHPOPH
        Me._HorasMensais = HorasMensais
        Me._TotalImputado = TotalImputado
        Me._Tipo = Tipo
        Me._ContaContabGeral = ContaContabGeral
        Me._NumLancContabGeral = NumLancContabGeral
        Me._NDocComprovDespesa = NDocComprovDespesa
        Me._DataDocComprovDespesa = DataDocComprovDespesa
        Me._TipoDocDespesa = TipoDocDespesa
        Me._NDocComprovPagamento = NDocComprovPagamento
        Me._DataComprovPagamento = DataComprovPagamento
        Me._TipoDocPagamento = TipoDocPagamento
        Me._ErroLigacaoContabilidade = ErroLigacaoContabilidade
        Me._NumeroCC = NumeroCC
        Me._NISS = NISS
        Me._Docente = Docente
        Me._IndiceVencimento = IndiceVencimento
        Me._TotalReceberVencimento = TotalReceberVencimento


    End Sub
End Class
End Namespace
