' Declares plain data-carrier classes for staff records, absence records and print groups, with no
' behaviour beyond holding values. Each class exposes auto-properties and a constructor that
' copies its arguments one-to-one into those properties, so the order of the arguments is the only
' thing tying a value to its property. Three classes also offer a parameterless constructor for
' filling properties one at a time. No state is shared between instances or classes, and no call
' order is required beyond construction.
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsPESSOAL
    ''' <summary>
    ''' Every field, dates included, is held as String, so no parsing or validation happens here.
    ''' Formatting and checking values is up to the code that fills or reads the object.
    ''' </summary>
    Public Class DTOMunicipInfoPessoalBase
        Public Property PKPessoal As String
        Public Property Sexo As String
        Public Property Docente As String
        Public Property AnoLetivoCivil As String
        Public Property Habilitacao As String
        Public Property CategoriaProfissional As String
        Public Property Vinculo As String
        Public Property Provimento As String
        Public Property QZP2024 As String
        Public Property EscolaExerce As String
        Public Property Indice As String
        Public Property Nivel As String
        ''' <summary>
        ''' The four date properties and DataCessou start as "" while the other Strings start as
        ''' Nothing. Initializers run before either constructor body, so the full constructor still
        ''' overwrites them with whatever is passed, including Nothing.
        ''' </summary>
        Public Property DataEntradaFuncaoPublica As String = ""
        Public Property DataEntradaEscola As String = ""
        Public Property DataInicioContrato As String = ""
        Public Property DataTermoContrato As String = ""
        Public Property MotivoCessou As String
        Public Property DataCessou As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The eighteen parameters all have the same type and are matched only by position.
        ''' Swapping two arguments, such as the two contract dates, still compiles and silently
        ''' stores values in the wrong properties.
        ''' </summary>
        Public Sub New(pkpessoal As String, sexo As String, docente As String, anoletivocivil As String, habilitacao As String, categoriaprofissional As String,
                       vinculo As String, provimento As String, qzp2024 As String, escolaexerce As String, indice As String, nivel As String,
                       dataentradafuncaopublica As String, dataentradaescola As String, datainiciocontrato As String, datatermocontrato As String,
                       motivocessou As String, datacessou As String)
            Me.PKPessoal = pkpessoal
            Me.Sexo = sexo
            Me.Docente = docente
            Me.AnoLetivoCivil = anoletivocivil
            Me.Habilitacao = habilitacao
            Me.CategoriaProfissional = categoriaprofissional
            Me.Vinculo = vinculo
            Me.Provimento = provimento
            Me.QZP2024 = qzp2024
            Me.EscolaExerce = escolaexerce
            Me.Indice = indice
            Me.Nivel = nivel
            Me.DataEntradaFuncaoPublica = dataentradafuncaopublica
            Me.DataEntradaEscola = dataentradaescola
            Me.DataInicioContrato = datainiciocontrato
            Me.DataTermoContrato = datatermocontrato
            Me.MotivoCessou = motivocessou
            Me.DataCessou = datacessou
        End Sub
    End Class

    ''' <summary>
    ''' Repeats the PKPessoal, Docente and AnoLetivoCivil names and types from
    ''' DTOMunicipInfoPessoalBase without inheriting from it. A change to those properties in one
    ''' class is not carried into the other.
    ''' </summary>
    Public Class DTOMunicipInfoPessoalAusencias
        Public Property PKPessoal As String
        Public Property Docente As String
        Public Property AnoLetivoCivil As String
        Public Property TipoAusencia As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The four String parameters are positional, so callers must keep the order identifier,
        ''' Docente, year, absence type.
        ''' </summary>
        Public Sub New(pkpessoal As String, docente As String, anoletivocivil As String, tipoausencia As String)
            Me.PKPessoal = pkpessoal
            Me.Docente = docente
            Me.AnoLetivoCivil = anoletivocivil
            Me.TipoAusencia = tipoausencia
        End Sub
    End Class

    ''' <summary>
    ''' Unlike the Municip classes, Docente here is Boolean and NumeroDoProcesso is Integer. A
    ''' parameterless instance therefore starts with False and 0 for these rather than Nothing.
    ''' </summary>
    Public Class DTOGarredexInfoPessoal
        Public Property Nome() As String
        Public Property NIF() As String
        Public Property Morada() As String
        Public Property CP4() As String
        Public Property CP3() As String
        Public Property CPLocalidade() As String
        Public Property Telefone() As String
        Public Property Telemovel() As String
        Public Property Email() As String
        Public Property Docente() As Boolean
        Public Property EscolaLeciona_Nome() As String
        Public Property EscolaLeciona_CodMISI() As String
        Public Property Provimento() As String
        ''' <summary>
        ''' These three properties start as "" instead of Nothing. That holds only until the full
        ''' constructor assigns the passed arguments over them.
        ''' </summary>
        Public Property NumeroIdentificacao() As String = ""
        Public Property professionalCategory() As String = ""
        Public Property codProfessionalCategory() As String = ""
        Public Property NumeroDoProcesso() As Integer
        Public Property ExportarParaMunicipio() As Boolean
        Public Property NumeroFuncionarioDoMunicipio() As String
        Public Property DataNascimento() As String
        Public Property DataCessacaoFuncoes() As String
        Public Property MotivoCessacaoFuncoes() As String
        Public Property DataEntradaEscola() As String
        Public Property DataInicioContrato() As String
        Public Property Sexo() As String
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Twenty-five positional parameters mixing String, Boolean and Integer. Only the Boolean
        ''' and Integer slots are type-checked against misplacement; the String slots can be swapped
        ''' without a compile error.
        ''' </summary>
        Public Sub New(ByVal nome As String,
                       ByVal nif As String,
                       ByVal morada As String,
                       ByVal cp4 As String,
                       ByVal cp3 As String,
                       ByVal cpLocalidade As String,
                       ByVal telefone As String,
                       ByVal telemovel As String,
                       ByVal email As String,
                       ByVal docente As Boolean,
                       ByVal escolaLecionanome As String,
                       ByVal escolaLecionacodigoMISI As String,
                       ByVal provimento As String,
                       ByVal numIdentificacao As String,
                       ByVal professionalCategory As String,
                       ByVal codProfessionalCategory As String,
                       ByVal numerodoprocesso As Integer,
                       ByVal exportarparamunicipio As Boolean,
                       ByVal NumeroFuncionarioDoMunicipio As String,
                       ByVal DataNascimento As String,
                       ByVal DataCessacaoFuncoes As String,
                       ByVal MotivoCessacaoFuncoes As String,
                       ByVal DataEntradaEscola As String,
                       ByVal DataInicioContrato As String,
                       ByVal Sexo As String)
            Me.Nome = nome
            Me.NIF = nif
            Me.Morada = morada
            Me.CP4 = cp4
            Me.CP3 = cp3
            Me.CPLocalidade = cpLocalidade
            Me.Telefone = telefone
            Me.Telemovel = telemovel
            Me.Email = email
            Me.Docente = docente
            Me.EscolaLeciona_Nome = escolaLecionanome
            Me.EscolaLeciona_CodMISI = escolaLecionacodigoMISI
            Me.Provimento = provimento
            Me.NumeroIdentificacao = numIdentificacao
            Me.professionalCategory = professionalCategory
            Me.codProfessionalCategory = codProfessionalCategory
            Me.NumeroDoProcesso = numerodoprocesso
            Me.ExportarParaMunicipio = exportarparamunicipio
            ' Parameters such as NumeroFuncionarioDoMunicipio have the same name as their
            ' property. Inside the constructor the bare name refers to the parameter, so the Me.
            ' prefix is what makes this line store into the property. Without it, the line would
            ' assign the parameter to itself.
            Me.NumeroFuncionarioDoMunicipio = NumeroFuncionarioDoMunicipio
            Me.DataNascimento = DataNascimento
            Me.DataCessacaoFuncoes = DataCessacaoFuncoes
            Me.MotivoCessacaoFuncoes = MotivoCessacaoFuncoes
            Me.DataEntradaEscola = DataEntradaEscola
            Me.DataInicioContrato = DataInicioContrato
            Me.Sexo = Sexo
        End Sub
    End Class

    ''' <summary>
    ''' There is no parameterless constructor, so every instance must be created with all five
    ''' values supplied at once.
    ''' </summary>
    Public Class DTOGrupoImpressao
        Public Property _PKGrupoImpressao As Integer
        Public Property _CodigoReport As String
        Public Property _NomeGrupo As String
        Public Property _Registos As String
        Public Property _RegistosList As List(Of String)

        Public Sub New(ByVal PKGrupoImpressao As Integer,
                       ByVal CodigoReport As String,
                       ByVal NomeGrupo As String,
                       ByVal Registos As String,
                       ByVal RegistosList As List(Of String))
            Me._PKGrupoImpressao = PKGrupoImpressao
            Me._CodigoReport = CodigoReport
            Me._NomeGrupo = NomeGrupo
            ' Registos and RegistosList are stored side by side exactly as given, and neither is
            ' derived from the other. Keeping them consistent is left to the caller.
            Me._Registos = Registos
            ' Assigning a List stores a reference to the caller's list. Items added or removed
            ' through either reference later are seen by both.
            Me._RegistosList = RegistosList
        End Sub
    End Class
End Namespace
