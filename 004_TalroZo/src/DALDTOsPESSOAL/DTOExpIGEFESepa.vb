Imports TalroZo.DALDTOsPESSOAL
Namespace DALDTOsPESSOAL
''' <summary>
''' Header of one monthly export. Its log entries are carried in _LogExportacao.
''' </summary>
Public Class DTOExpIGEFESepa

    ''' <summary>
    ''' Chave Primária da Tabela: T_ExpFaturaSEPAIGEFE
    ''' </summary>
    Property _PKExpIGEFE As Integer

    ''' <summary>
    ''' Ano que vai ser exportado
    ''' </summary>
    Property _Ano As Integer

    ''' <summary>
    ''' Mes que vai ser exportado
    ''' </summary>
    Property _Mes As Integer

    ''' <summary>
    ''' Código do Agrupamento / Escola
    ''' </summary>
    Property _CodigoEscola As String


    ''' <summary>
    ''' Data de Referência de cobrança
    ''' </summary>
    Property _DataDR As Date

    ''' <summary>
    ''' Referência para o Jardim de Infância de Jardins de infancia que pertencem ao agrupamento
    ''' </summary>
    Property _ReferenciaEscola As String

    ''' <summary>
    ''' IBAN que vai ser usado nas fichas do ficheiro enviados
    ''' </summary>
    Property _Iban As String

    ''' <summary>
    ''' Bic IBAN que vai ser usado nas fichas do ficheiro enviados
    ''' </summary>
    Property _BicSwift As String

    ''' <summary>
    ''' Conjunto das exportações realizadas
    ''' </summary>
    Property _LogExportacao As List(Of DTOExpIGEFESepaLOG)


    ''' <summary>
    ''' No range check is made, so a month outside 1 to 12 or a null IBAN is accepted as given.
    ''' </summary>
    Public Sub New(ByVal PKExpIGEFE As Integer, ByVal Ano As Integer, ByVal Mes As Integer,
                   ByVal CodigoEscola As String, ByVal DataDR As Date, ByVal ReferenciaEscola As String,
                   ByVal Iban As String, ByVal BicSwift As String, ByVal LogExportacao As List(Of DTOExpIGEFESepaLOG))
        Me._PKExpIGEFE = PKExpIGEFE
        Me._Ano = Ano
        Me._Mes = Mes
        Me._CodigoEscola = CodigoEscola
        Me._DataDR = DataDR
        Me._ReferenciaEscola = ReferenciaEscola
        Me._Iban = Iban
        Me._BicSwift = BicSwift
        ' The list reference is kept, not copied, so the caller's later additions appear here.
        ' Nothing is allowed.
        Me._LogExportacao = LogExportacao
    End Sub
End Class

''' <summary>
''' One log record of an export.
''' </summary>
Public Class DTOExpIGEFESepaLOG
    Property _PKExpIGEFELog As Integer
    Property _VersaoSoftware As String
    Property _IBANEscola As String
    Property _SWIFTEscola As String
    Property _DescricaoBancoEscola As String
    ''' <summary>
    ''' This is named _DataRD here but _DataDR on the header. _DataEnvio beside it is a string, not
    ''' a Date.
    ''' </summary>
    Property _DataRD As Date
    Property _DataEnvio As String

    Property _RelatorioErros As Byte()
    ''' <summary>
    ''' _TemErrosPDF and _TemFicheiroExportado are passed in separately, not derived from whether
    ''' the matching arrays are Nothing, so the caller must keep them in step.
    ''' </summary>
    Property _TemErrosPDF As Boolean


    Property _FicheiroExportado As Byte()
    Property _NomeFicheiro As String
    Property _EnderecoIP As String
    Property _Utilizador As String

    Property _EnviouFicheiro As Boolean
    ''' <summary>
    ''' Independent of _EnviouFicheiro. The constructor does not enforce that success implies the
    ''' file was sent.
    ''' </summary>
    Property _EnviouFicheiroComSucesso As Boolean
    Property _RelatorioEnvioFicheiro As String

    Property _TemFicheiroExportado As Boolean

    Property _FFEnviada As String

    Public Sub New(ByVal PKExpIGEFELog As Integer, ByVal VersaoSoftware As String, ByVal IBANEscola As String,
                   ByVal SWIFTEscola As String, ByVal DescricaoBancoEscola As String, ByVal DataRD As Date,
                   ByVal DataEnvio As String, ByVal RelatorioErros As Byte(), ByVal TemErrosPDF As Boolean,
                   ByVal FicheiroExportado() As Byte, ByVal NomeFicheiro As String, ByVal EnderecoIP As String,
                   ByVal Utilizador As String, ByVal EnviouFicheiro As Boolean,
                   ByVal EnviouFicheiroComSucesso As Boolean, ByVal RelatorioEnvioFicheiro As String,
                   ByVal TemFicheiroExportado As Boolean, ByVal FFEnviada As String)
        Me._PKExpIGEFELog = PKExpIGEFELog
        Me._VersaoSoftware = VersaoSoftware
        Me._IBANEscola = IBANEscola
        Me._SWIFTEscola = SWIFTEscola
        Me._DescricaoBancoEscola = DescricaoBancoEscola
        Me._DataRD = DataRD
        Me._DataEnvio = DataEnvio
        Me._RelatorioErros = RelatorioErros
        Me._TemErrosPDF = TemErrosPDF
        Me._FicheiroExportado = FicheiroExportado
        Me._NomeFicheiro = NomeFicheiro
        Me._EnderecoIP = EnderecoIP
        Me._Utilizador = Utilizador
        Me._EnviouFicheiro = EnviouFicheiro
        Me._EnviouFicheiroComSucesso = EnviouFicheiroComSucesso
        Me._RelatorioEnvioFicheiro = RelatorioEnvioFicheiro
        Me._TemFicheiroExportado = TemFicheiroExportado
        Me._FFEnviada = FFEnviada
    End Sub

End Class

End Namespace
