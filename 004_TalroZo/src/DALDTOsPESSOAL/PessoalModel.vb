' Declares data-only classes that carry personnel-related values between layers: per-user
' permission flags, school material records, users linked to absence handling, and salary
' recalculation results with their monthly rows. Each class keeps its values in public read-write
' auto-properties and has one constructor that copies every argument into the matching
' underscore-prefixed property, with no validation, defaults or derived values.
' DTORecalculoVencimento holds a list of DTORecalculoVencimento_Mes objects, which is the only
' link between the classes here.
Imports InovarDal.Entities
Imports InovarDal

Namespace DALDTOsPESSOAL

#Region "PermissoesExtraUtilizador"
    ''' <summary>
    ''' Because a parameterized constructor is declared, Visual Basic generates no parameterless
    ''' one, so callers must pass all fourteen values, and later changes go through the public
    ''' setters.
    ''' </summary>
    Public Class DTOPermissoesExtraUtilizador

        Public Property _PKPermissaoExtraUtilizador As Integer
        ''' <summary>
        ''' _FKPessoal and _FKUtilizador are both stored, but nothing in this class checks that they
        ''' refer to the same person.
        ''' </summary>
        Public Property _FKPessoal As Integer
        Public Property _FKUtilizador As Integer
        Public Property _PodeApagarVencimentos As Boolean
        Public Property _PodeValidarPedidoFaltas As Boolean
        Public Property _PodeValidarPedidoFerias As Boolean
        Public Property _PodeValidarJustifFaltas As Boolean
        Public Property _PodeValidarPedidoAtualizDados As Boolean
        Public Property _PodeValidarPedidoTransfProc As Boolean
        Public Property _PodeAutorizarFaltas As Boolean
        Public Property _PodeDespacharFaltas As Boolean
        Public Property _IgnoraGestaoProcessos As Boolean
        Public Property _AcessoAvaliacaoDesempenho As Boolean
        Public Property _PodeVerBotaoFNaListaPessoal As Boolean

        ''' <summary>
        ''' The eleven Boolean flags are positional and share one type, so passing two of them in
        ''' swapped order still compiles and silently grants the wrong permission.
        ''' </summary>
        Public Sub New(PKPermissaoExtraUtilizador As Integer,
                       FKPessoal As Integer,
                       FKUtilizador As Integer,
                       PodeApagarVencimentos As Boolean,
                       PodeValidarPedidoFaltas As Boolean,
                       PodeValidarPedidoFerias As Boolean,
                       PodeValidarJustifFaltas As Boolean,
                       PodeValidarPedidoAtualizDados As Boolean,
                       PodeValidarPedidoTransfProc As Boolean,
                       PodeAutorizarFaltas As Boolean,
                       PodeDespacharFaltas As Boolean,
                       IgnoraGestaoProcessos As Boolean,
                       AcessoAvaliacaoDesempenho As Boolean,
                       PodeVerBotaoFNaListaPessoal As Boolean)
            _PKPermissaoExtraUtilizador = PKPermissaoExtraUtilizador
            _FKPessoal = FKPessoal
            _FKUtilizador = FKUtilizador
            _PodeApagarVencimentos = PodeApagarVencimentos
            _PodeValidarPedidoFaltas = PodeValidarPedidoFaltas
            _PodeValidarPedidoFerias = PodeValidarPedidoFerias
            _PodeValidarJustifFaltas = PodeValidarJustifFaltas
            _PodeValidarPedidoAtualizDados = PodeValidarPedidoAtualizDados
            _PodeValidarPedidoTransfProc = PodeValidarPedidoTransfProc
            _PodeAutorizarFaltas = PodeAutorizarFaltas
            _PodeDespacharFaltas = PodeDespacharFaltas
            _IgnoraGestaoProcessos = IgnoraGestaoProcessos
            _AcessoAvaliacaoDesempenho = AcessoAvaliacaoDesempenho
            _PodeVerBotaoFNaListaPessoal = PodeVerBotaoFNaListaPessoal
        End Sub
    End Class
#End Region

#Region "MaterialEscolar"
    ''' <summary>
    ''' Instances can only be built by supplying all six values, since no parameterless constructor
    ''' exists.
    ''' </summary>
    Public Class DTOPessoalMaterialEscola

        Public Property _PKPessoalMaterialEscola As Integer
        Public Property _TipoRegisto As TipoRegistoMaterialEscola
        Public Property _AnoLetivoCivil As String
        Public Property _BeneficiaMaterial As BeneficioMaterialEscola
        ''' <summary>
        ''' Both dates are kept as text, so an empty string, a Nothing reference or any format
        ''' passes through unchanged; readers must parse and check it themselves.
        ''' </summary>
        Public Property _DataRecebeuMaterial As String
        Public Property _DataEntregouMaterial As String

        Public Sub New(PKPessoalMaterialEscola As Integer,
                       TipoRegisto As TipoRegistoMaterialEscola,
                       AnoLetivoCivil As String,
                       BeneficiaMaterial As BeneficioMaterialEscola,
                       DataRecebeuMaterial As String,
                       DataEntregouMaterial As String)
            _PKPessoalMaterialEscola = PKPessoalMaterialEscola
            _TipoRegisto = TipoRegisto
            _AnoLetivoCivil = AnoLetivoCivil
            _BeneficiaMaterial = BeneficiaMaterial
            _DataRecebeuMaterial = DataRecebeuMaterial
            _DataEntregouMaterial = DataEntregouMaterial
        End Sub
    End Class
#End Region

#Region "Utilizadores Validação de Faltas"
    ''' <summary>
    ''' Name, login and e-mail are stored exactly as given, so formatting or emptiness checks belong
    ''' to whatever fills or reads this object.
    ''' </summary>
    Public Class DTOUtilizadorDespachoFaltas

        Public Property _PKUtilizadorDespachoFalta As Integer
        Public Property _FKUtilizador As Integer
        Public Property _NomeUtilizador As String
        Public Property _LoginUtilizador As String
        Public Property _EmailEnvioComunicacoes As String

        Public Sub New(PKUtilizadorDespachoFalta As Integer,
                       FKUtilizador As Integer,
                       NomeUtilizador As String,
                       LoginUtilizador As String,
                       EmailEnvioComunicacoes As String)
            _PKUtilizadorDespachoFalta = PKUtilizadorDespachoFalta
            _FKUtilizador = FKUtilizador
            _NomeUtilizador = NomeUtilizador
            _LoginUtilizador = LoginUtilizador
            _EmailEnvioComunicacoes = EmailEnvioComunicacoes
        End Sub
    End Class
#End Region

    Public Class DTORecalculoVencimento
        Public Property _FKVencimentoParaCorrigir As Integer
        Public Property _FKPessoal As Integer
        Public Property _Processo As Integer
        Public Property _Nome As String
        Public Property _Docente As String
        ''' <summary>
        ''' Holds the per-month rows for the salary identified by _FKVencimentoParaCorrigir; each
        ''' row carries its own _FKVencimento.
        ''' </summary>
        Public Property _ListaMeses As List(Of DTORecalculoVencimento_Mes)

        Public Sub New(FKVencimentoParaCorrigir As Integer,
                       FKPessoal As Integer,
                       Processo As Integer,
                       Nome As String,
                       Docente As String,
                       ListaMeses As List(Of DTORecalculoVencimento_Mes))
            _FKVencimentoParaCorrigir = FKVencimentoParaCorrigir
            _FKPessoal = FKPessoal
            _Processo = Processo
            _Nome = Nome
            _Docente = Docente
            ' The list reference is stored as passed, not copied, so items the caller adds or
            ' removes later show up here too, and a Nothing argument leaves _ListaMeses as Nothing
            ' for any code that iterates it.
            _ListaMeses = ListaMeses
        End Sub
    End Class
    Public Class DTORecalculoVencimento_Mes
        Public Property _NumeroMes As Integer
        Public Property _NomeMes As String
        Public Property _FKVencimento As Integer
        Public Property _ValorAtual As Double
        Public Property _ValorRecalculado As Double
        ''' <summary>
        ''' This difference is supplied by the caller and not computed from the two values above;
        ''' for example, 100 current and 120 recalculated are stored alongside whatever difference
        ''' was passed, and no check ties it to 20.
        ''' </summary>
        Public Property _ValorDiferenca As Double
        Public Property _DiferencaSubRef As Double
        Public Property _DiferencaHorasExtras As Double

        ''' <summary>
        ''' Five Double parameters follow one another, so a caller that swaps current, recalculated
        ''' or any difference value still compiles; the argument order must match the property order
        ''' exactly.
        ''' </summary>
        Public Sub New(NumeroMes As Integer, NomeMes As String, FKVencimento As Integer, ValorAtual As Double, ValorRecalculado As Double, ValorDiferenca As Double, DiferencaSubRef As Double, DiferencaHorasExtras As Double)
            _NumeroMes = NumeroMes
            _NomeMes = NomeMes
            _FKVencimento = FKVencimento
            _ValorAtual = ValorAtual
            _ValorRecalculado = ValorRecalculado
            _ValorDiferenca = ValorDiferenca
            _DiferencaSubRef = DiferencaSubRef
            _DiferencaHorasExtras = DiferencaHorasExtras
        End Sub
    End Class
End Namespace
