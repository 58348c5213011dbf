Namespace DALDTOs
''' <summary>
''' A staff member's identification data as the staff record edits it: numbers, name, sex, birth,
''' identity document, marital status, address and contacts, the person in charge, the flags of the
''' exports (municipality, SIGA, IGeFE), and the parents' names.
''' </summary>
Public Class DTODadosFuncIdentificacao

    ''' <summary>
    ''' With the parameterless constructor every property starts at its type default: 0 for the
    ''' Integer keys and numbers, False for the flags, and Nothing for the strings. Callers then
    ''' fill the properties one by one.
    ''' </summary>
    Public Property PK_Pessoal As Integer
    Public Property NumProc As Integer
    Public Property NumArquivo As String
    Public Property Numero_Mecanografico As String
    Public Property Nome As String
    Public Property Sexo As String
    ''' <summary>
    ''' Docente is a String, not a Boolean, so whatever text the caller passes is stored as is.
    ''' </summary>
    Public Property Docente As String
    ''' <summary>
    ''' Dates are held as Strings here and nothing parses or checks them. Their format is whatever
    ''' the code filling the instance writes.
    ''' </summary>
    Public Property DataNascimento As String
    ''' <summary>
    ''' The FK_ properties hold bare Integer keys with no lookup. Because 0 is also the default, an
    ''' unset key and a key of 0 look the same in this class.
    ''' </summary>
    Public Property FK_EstadoCivil As Integer
    Public Property FK_TipoIdentificacao As Integer
    Public Property NumeroIdentificacao As String
    Public Property DataEmissaoIdentificacao As String
    Public Property DataValidadeIdentificacao As String
    ''' <summary>
    ''' The class does not clear DataValidadeIdentificacao when this flag is True, so both can hold
    ''' values at once.
    ''' </summary>
    Public Property ValidadeTipoIdentNaoAplica As Boolean
    Public Property FK_ArquivoIdentificacao As Integer
    Public Property FK_Nacionalidade As Integer
    Public Property FK_Distrito As Integer
    Public Property FK_Concelho As Integer
    Public Property FK_Freguesia As Integer
    Public Property Morada As String
    Public Property FK_CodigoPostal As Integer
    Public Property Telefone As String
    Public Property Telemovel As String
    Public Property E_Mail As String
    Public Property FK_Utilizador As Integer
    Public Property FK_FuncionarioResponsavel As Integer
    Public Property Observacoes As String
    ''' <summary>
    ''' A plain property named ExportarMunicipio would get the hidden backing field
    ''' _ExportarMunicipio. That clashes with this property, so names without the underscore cannot
    ''' be added alongside these.
    ''' </summary>
    Public Property _ExportarMunicipio As Boolean
    Public Property _NumFuncionarioMunicipio As String
    Public Property _CentroCustosPOC As String
    Public Property _TelemovelInstitucional As String
    Public Property _EmailInstitucional As String
    Public Property _NumUtenteSistemaSaude As String
    Public Property _ExportaDadosSIGA As Boolean
    Public Property _ExportarParaIGEFE As Boolean
    ''' <summary>
    ''' This key is set independently of FK_FuncionarioResponsavel, from its own constructor
    ''' argument, so the two can differ.
    ''' </summary>
    Public Property _FKFuncResponsavelVencimento As Integer
    Public Property _Filiacao1 As String
    Public Property _Filiacao2 As String

    ''' <summary>
    ''' Declaring the constructor with parameters stops VB from generating a parameterless one. This
    ''' empty constructor is what lets an instance be built blank and filled property by property.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The 38 arguments are positional. Runs of the same type can be swapped without a compile
    ''' error: the four Integer keys FKNacionalidade to FKFreguesia, the three contact Strings
    ''' Telefone, Telemovel and EMail, and the two Filiacao Strings.
    ''' </summary>
    Public Sub New(ByVal PKPessoal As Integer, ByVal NumProc As Integer, ByVal NumArquivo As String, ByVal NumeroMecanografico As String, ByVal Nome As String, ByVal Sexo As String, ByVal Docente As String, ByVal DataNascimento As String, ByVal FKEstadoCivil As Integer, ByVal FKTipoIdentificacao As Integer, ByVal NumeroIdentificacao As String, ByVal DataEmissaoIdentificacao As String, ByVal DataValidadeIdentificacao As String, ByVal ValidadeTipoIdentNaoAplica As Boolean, ByVal FKArquivoIdentificacao As Integer, ByVal FKNacionalidade As Integer, ByVal FKDistrito As Integer, ByVal FKConcelho As Integer, ByVal FKFreguesia As Integer, ByVal Morada As String, ByVal FKCodigoPostal As Integer, ByVal Telefone As String, ByVal Telemovel As String, ByVal EMail As String, ByVal FKUtilizador As Integer, ByVal FKFuncionarioResponsavel As Integer, ByVal Observacoes As String, ByVal ExportarMunicipio As Boolean, ByVal NumFuncionarioMunicipio As String, ByVal CentroCustosPOC As String, ByVal TelemovelInstitucional As String, ByVal EmailInstitucional As String, ByVal NumUtenteSistemaSaude As String, ByVal ExportaDadosSIGA As Boolean, ByVal ExportarParaIGEFE As Boolean, ByVal FKFuncResponsavelVencimento As Integer, ByVal Filiacao1 As String, ByVal Filiacao2 As String)
        ' Me. keeps each assignment aimed at the property. Without it, the parameters that share a
        ' property's name (ignoring case) would be assigned to themselves.
        Me.PK_Pessoal = PKPessoal
        Me.NumProc = NumProc
        Me.NumArquivo = NumArquivo
        Me.Numero_Mecanografico = NumeroMecanografico
        Me.Nome = Nome
        Me.Sexo = Sexo
        Me.Docente = Docente
        Me.DataNascimento = DataNascimento
        Me.FK_EstadoCivil = FKEstadoCivil
        Me.FK_TipoIdentificacao = FKTipoIdentificacao
        Me.NumeroIdentificacao = NumeroIdentificacao
        Me.DataEmissaoIdentificacao = DataEmissaoIdentificacao
        Me.DataValidadeIdentificacao = DataValidadeIdentificacao
        Me.ValidadeTipoIdentNaoAplica = ValidadeTipoIdentNaoAplica
        Me.FK_ArquivoIdentificacao = FKArquivoIdentificacao
        Me.FK_Nacionalidade = FKNacionalidade
        Me.FK_Distrito = FKDistrito
        Me.FK_Concelho = FKConcelho
        Me.FK_Freguesia = FKFreguesia
        Me.Morada = Morada
        Me.FK_CodigoPostal = FKCodigoPostal
        Me.Telefone = Telefone
        Me.Telemovel = Telemovel
        Me.E_Mail = EMail
        Me.FK_Utilizador = FKUtilizador
        Me.FK_FuncionarioResponsavel = FKFuncionarioResponsavel
        Me.Observacoes = Observacoes
        Me._ExportarMunicipio = ExportarMunicipio
        Me._NumFuncionarioMunicipio = NumFuncionarioMunicipio
        Me._CentroCustosPOC = CentroCustosPOC
        Me._TelemovelInstitucional = TelemovelInstitucional
        Me._EmailInstitucional = EmailInstitucional
        Me._NumUtenteSistemaSaude = NumUtenteSistemaSaude
        Me._ExportaDadosSIGA = ExportaDadosSIGA
        Me._ExportarParaIGEFE = ExportarParaIGEFE
        Me._FKFuncResponsavelVencimento = FKFuncResponsavelVencimento
        Me._Filiacao1 = Filiacao1
        Me._Filiacao2 = Filiacao2
    End Sub

End Class

End Namespace
