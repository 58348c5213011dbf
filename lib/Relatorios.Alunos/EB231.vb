''' <summary>
''' The enrolment form of a student: identification, guardian, parents and other data. Built with
''' an empty Dados it is the blank form filled by hand.
''' </summary>
Partial Public Class EB231
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The whole form in one object. The constructor binds it as the report's single data source,
    ''' not as a list, so the report reads the nested objects below by property path. Each group is
    ''' a separate object, so a caller can fill the student and leave a parent or the guardian
    ''' empty.
    ''' </summary>
    Public Class Dados
        Public Property AnoLetivo As String
        Public Property Aluno As IdentificacaoAluno
        Public Property EE As EncarregadoEducacao
        Public Property Filiacao1 As Filiacao
        Public Property Filiacao2 As Filiacao
        Public Property OutrosDados As OutrosDadosAluno

        ''' <summary>
        ''' The student's identification. Apart from Foto, which is an image, every value is a
        ''' String printed as given, so dates such as DataNascimento and
        ''' ValidadeDocumentoIdentificacao must already be formatted by the caller.
        ''' </summary>
        Public Class IdentificacaoAluno
            Public Property Foto As System.Drawing.Image
            Public Property Nome As String
            Public Property Numero As String
            Public Property NumeroProcesso As String
            Public Property AnoTurma As String
            Public Property Sexo As String
            Public Property DataNascimento As String
            Public Property Nacionalidade As String
            Public Property PaisNaturalidade As String
            Public Property NaturalFreguesia As String
            Public Property NaturalConcelho As String
            Public Property NaturalDistrito As String
            Public Property Residencia As String
            Public Property CodigoPostalLocalidade As String
            Public Property Freguesia As String
            Public Property Concelho As String
            Public Property Distrito As String
            Public Property Telefones As String
            Public Property Email As String
            Public Property NumeroDocumentoIdentificacao As String
            Public Property NumeroDocumentoIdentificacaoDe As String
            Public Property ValidadeDocumentoIdentificacao As String
            Public Property NIF As String
            Public Property NISS As String
            Public Property NumeroBeneficiario As String
            Public Property ViveComPais As String
        End Class

        ''' <summary>
        ''' The guardian has the same identification fields as a parent, plus GrauParentesco and a
        ''' full address split into residence, postal code, parish, municipality and district.
        ''' </summary>
        Public Class EncarregadoEducacao
            Public Property Nome As String
            Public Property GrauParentesco As String
            Public Property Nacionalidade As String
            Public Property PaisNaturalidade As String
            Public Property Residencia As String
            Public Property CodigoPostalLocalidade As String
            Public Property Freguesia As String
            Public Property Concelho As String
            Public Property Distrito As String
            Public Property Telefones As String
            Public Property Email As String
            Public Property NumeroDocumentoIdentificacao As String
            Public Property NumeroDocumentoIdentificacaoDe As String
            Public Property ValidadeDocumentoIdentificacao As String
            Public Property NIF As String
            Public Property FormacaoAcademica As String
            Public Property Profissao As String
            Public Property SituacaoEmprego As String
            Public Property Emprego As String
        End Class

        ''' <summary>
        ''' Filiacao1 and Filiacao2 share this class, so both parents use one set of fields. Unlike
        ''' the guardian it has no address, but it has a job, workplace and workplace phone.
        ''' </summary>
        Public Class Filiacao
            Public Property Nome As String
            Public Property Nacionalidade As String
            Public Property PaisNaturalidade As String
            Public Property TelefonesPessoais As String
            Public Property Email As String
            Public Property NumeroDocumentoIdentificacao As String
            Public Property NumeroDocumentoIdentificacaoDe As String
            Public Property ValidadeDocumentoIdentificacao As String
            Public Property NIF As String
            Public Property FormacaoAcademica As String
            Public Property Profissao As String
            Public Property SituacaoEmprego As String
            Public Property Funcao As String
            Public Property LocalTrabalho As String
            Public Property TelefoneLocalTrabalho As String
        End Class

        ''' <summary>
        ''' Apart from the four text fields, each choice of the form is a group of Booleans, one per
        ''' option, not a single value.
        ''' </summary>
        Public Class OutrosDadosAluno
            Public Property EscolaFrequentouAnoAnterior As String
            Public Property NivelAnterior As String
            Public Property InicioViagem As String
            Public Property Motorista As String
            Public Property TemIrmaosColegio_Numeros As String
            ''' <summary>
            ''' Nothing here keeps a group to one True value. The caller sets the member of the
            ''' option chosen, for example FilhoAntigoAluno_Sim True and FilhoAntigoAluno_Nao False.
            ''' </summary>
            Public Property FilhoAntigoAluno_Sim As Boolean
            Public Property FilhoAntigoAluno_Nao As Boolean
            Public Property ReligiaoMoral_Sim As Boolean
            Public Property ReligiaoMoral_Nao As Boolean
            ''' <summary>
            ''' Private transport has three options, _1, _2 and _Nao, so a caller choosing one of
            ''' them must leave the other two False.
            ''' </summary>
            Public Property TransportePrivado_1 As Boolean
            Public Property TransportePrivado_2 As Boolean
            Public Property TransportePrivado_Nao As Boolean
            ''' <summary>
            ''' Only two enrolment options exist here; both False means none was chosen.
            ''' </summary>
            Public Property InscritoComoAluno_SemiInterno As Boolean
            Public Property InscritoComoAluno_Externo As Boolean
            ''' <summary>
            ''' The payment option is a group of three: monthly, quarterly and yearly.
            ''' </summary>
            Public Property OpcaoPagamento_Mensal As Boolean
            Public Property OpcaoPagamento_Trimestral As Boolean
            Public Property OpcaoPagamento_Anual As Boolean
        End Class
    End Class

    ''' <summary>
    ''' The data are bound in the constructor, with no separate step to bind them as other reports
    ''' have. The report is ready once built, and InitializeComponent must run before the binding.
    ''' </summary>
    Public Sub New(dados As Dados)
        InitializeComponent()
        DataSource = dados
    End Sub
End Class
