Namespace DALDTOs

    ''' <summary>
    ''' One student's line of the MISI export: identification, parents and guardian, address codes, social
    ''' support, class and enrolment; built by ExportacaoMISIService for each teaching level (in this order).
    ''' </summary>
    Public Class DTODadosAlunoMISI

        ''' <summary>
        ''' IDAluno, IDMatricula and IDTurma are Integer keys. CodigoTurma, IDMatriculaMISI and
        ''' NumUnicoMISI are text identifiers held as Strings, so any leading zeros or letters in
        ''' them are kept as given.
        ''' </summary>
        Public Property IDAluno As Integer
        Public Property IDMatricula As Integer
        Public Property IDTurma As Integer
        Public Property CodigoTurma As String
        Public Property EscolaDeReferencia As String
        Public Property Nome As String
        Public Property NumeroProcesso As Integer
        ''' <summary>
        ''' The document number is a String, so leading zeros and letters are preserved.
        ''' TipoDocIdentificacao is a separate Integer code that travels with it.
        ''' </summary>
        Public Property NumeroDocIdentificacao As String
        Public Property TipoDocIdentificacao As Integer
        ''' <summary>
        ''' DataNascimento is a String here, unlike the Date in DTOAlunosTurma. Its format is
        ''' whatever the builder wrote, and nothing in this class parses or checks it.
        ''' </summary>
        Public Property DataNascimento As String
        Public Property Nacionalidade As String
        Public Property Naturalidade As String
        Public Property Sexo As String
        Public Property Residencia As String
        Public Property CodigoPostal As String
        Public Property Telefone As String
        Public Property Email As String
        ''' <summary>
        ''' The father's and mother's blocks match field by field: the deceased-or-absent flag,
        ''' birthplace, nationality, education code, profession and employment-situation code. The
        ''' flag is stored independently of the other five values, so a true flag does not clear or
        ''' blank them.
        ''' </summary>
        Public Property PaiFalecidoOuAusente As Boolean
        Public Property NaturalidadePai As String
        Public Property NacionalidadePai As String
        Public Property FormacaoAcademicaPai As Integer
        Public Property ProfissaoPai As String
        Public Property SituacaoEmpregoPai As Integer
        Public Property MaeFalecidaOuAusente As Boolean
        Public Property NaturalidadeMae As String
        Public Property NacionalidadeMae As String
        Public Property FormacaoAcademicaMae As Integer
        Public Property ProfissaoMae As String
        Public Property SituacaoEmpregoMae As Integer
        ''' <summary>
        ''' The guardian block holds codes (kinship, birthplace, nationality, education, profession
        ''' and job situation). ConcelhoEE and DistritoEE, at the end of the field list, are
        ''' separate Strings from the student's own CodDistrito and CodConcelho.
        ''' </summary>
        Public Property CodParentescoEE As Integer
        Public Property CodNaturalidadeEE As String
        Public Property CodNacionalidadeEE As String
        Public Property CodFormacaoEE As Integer
        Public Property CodProfissaoEE As String
        Public Property CodSituacaoProfissionalEE As Integer
        ''' <summary>
        ''' The district, municipality and parish codes are Strings, so any leading zeros in them
        ''' are stored unchanged.
        ''' </summary>
        Public Property CodDistrito As String
        Public Property CodConcelho As String
        Public Property CodFreguesia As String
        Public Property SubsidioEntidade As Integer
        Public Property SubsidioNumero As String
        Public Property EscalaoEIniciativas As Integer
        Public Property EscalaoAbonoFamilia As Integer
        ''' <summary>
        ''' TemComputador and TemInternet are plain Booleans here, but Boolean? in DTOAlunosTurma. A
        ''' builder copying from that class has to choose a value for Nothing, because an unknown
        ''' answer cannot be stored in this class.
        ''' </summary>
        Public Property TemComputador As Boolean
        Public Property TemInternet As Boolean
        Public Property TrabalhadorEstudante As Boolean
        Public Property CodigoEscalaoASE As Integer
        Public Property NEE As Boolean
        ''' <summary>
        ''' Despacho50_2005 is an Integer code, not a flag, unlike the NEE and CurriculoAlternativo
        ''' Booleans next to it.
        ''' </summary>
        Public Property Despacho50_2005 As Integer
        Public Property CurriculoAlternativo As Boolean
        Public Property AnoTurma As Integer
        Public Property NivelTurma As Integer
        Public Property IDCursoMISI As Integer
        Public Property AlunoPIEF As Boolean
        Public Property IDMatriculaMISI As String
        Public Property TipoContratoME As Integer
        Public Property Alterado As Boolean
        ''' <summary>
        ''' ReduzTurma is an Integer, while its confirmation ReduzTurmaConfirmada is a separate
        ''' Boolean. The two are set independently.
        ''' </summary>
        Public Property ReduzTurma As Integer
        Public Property ReduzTurmaConfirmada As Boolean
        ''' <summary>
        ''' NIF is an Integer while NISS is a String. Every nine-digit NIF, up to 999,999,999, fits
        ''' below Integer.MaxValue (2,147,483,647), but a NIF stored here keeps no leading zeros.
        ''' </summary>
        Public Property NIF As Integer
        Public Property NISS As String
        Public Property NumUnicoMISI As String
        Public Property ConcelhoEE As String
        Public Property DistritoEE As String

        ''' <summary>
        ''' The constructor takes all 63 fields positionally, in declaration order, with no optional
        ''' parameters and no checks, so the builder must supply every value. A new field needs a
        ''' parameter and an assignment in the same position. Many neighbouring parameters share a
        ''' type, so a swapped pair still compiles.
        ''' </summary>
        Public Sub New(iDAluno As Integer, iDMatricula As Integer, iDTurma As Integer, codigoTurma As String, escolaDeReferencia As String, nome As String,
                       numeroProcesso As Integer, numeroDocIdentificacao As String, tipoDocIdentificacao As Integer, dataNascimento As String, nacionalidade As String, naturalidade As String,
                       sexo As String, residencia As String, codigoPostal As String, telefone As String, email As String, paiFalecidoOuAusente As Boolean,
                       naturalidadePai As String, nacionalidadePai As String, formacaoAcademicaPai As Integer, profissaoPai As String, situacaoEmpregoPai As Integer, maeFalecidaOuAusente As Boolean,
                       naturalidadeMae As String, nacionalidadeMae As String, formacaoAcademicaMae As Integer, profissaoMae As String, situacaoEmpregoMae As Integer, codParentescoEE As Integer,
                       codNaturalidadeEE As String, codNacionalidadeEE As String, codFormacaoEE As Integer, codProfissaoEE As String, codSituacaoProfissionalEE As Integer, codDistrito As String,
                       codConcelho As String, codFreguesia As String, subsidioEntidade As Integer, subsidioNumero As String, escalaoEIniciativas As Integer, escalaoAbonoFamilia As Integer,
                       temComputador As Boolean, temInternet As Boolean, trabalhadorEstudante As Boolean, codigoEscalaoASE As Integer, nEE As Boolean, despacho50_2005 As Integer,
                       curriculoAlternativo As Boolean, anoTurma As Integer, nivelTurma As Integer, iDCursoMISI As Integer, alunoPIEF As Boolean, iDMatriculaMISI As String,
                       tipoContratoME As Integer, alterado As Boolean, reduzTurma As Integer, reduzTurmaConfirmada As Boolean, nIF As Integer, nISS As String,
                       numUnicoMISI As String, concelhoEE As String, distritoEE As String)
            ' Each parameter differs from its property only in the case of the first letter, for
            ' example iDAluno and IDAluno. Visual Basic names are case-insensitive, so the
            ' parameter hides the property, and Me. is what makes each assignment reach the
            ' property.
            Me.IDAluno = iDAluno
            Me.IDMatricula = iDMatricula
            Me.IDTurma = iDTurma
            Me.CodigoTurma = codigoTurma
            Me.EscolaDeReferencia = escolaDeReferencia
            Me.Nome = nome
            Me.NumeroProcesso = numeroProcesso
            Me.NumeroDocIdentificacao = numeroDocIdentificacao
            Me.TipoDocIdentificacao = tipoDocIdentificacao
            Me.DataNascimento = dataNascimento
            Me.Nacionalidade = nacionalidade
            Me.Naturalidade = naturalidade
            Me.Sexo = sexo
            Me.Residencia = residencia
            Me.CodigoPostal = codigoPostal
            Me.Telefone = telefone
            Me.Email = email
            Me.PaiFalecidoOuAusente = paiFalecidoOuAusente
            Me.NaturalidadePai = naturalidadePai
            Me.NacionalidadePai = nacionalidadePai
            Me.FormacaoAcademicaPai = formacaoAcademicaPai
            Me.ProfissaoPai = profissaoPai
            Me.SituacaoEmpregoPai = situacaoEmpregoPai
            Me.MaeFalecidaOuAusente = maeFalecidaOuAusente
            Me.NaturalidadeMae = naturalidadeMae
            Me.NacionalidadeMae = nacionalidadeMae
            Me.FormacaoAcademicaMae = formacaoAcademicaMae
            Me.ProfissaoMae = profissaoMae
            Me.SituacaoEmpregoMae = situacaoEmpregoMae
            Me.CodParentescoEE = codParentescoEE
            Me.CodNaturalidadeEE = codNaturalidadeEE
            Me.CodNacionalidadeEE = codNacionalidadeEE
            Me.CodFormacaoEE = codFormacaoEE
            Me.CodProfissaoEE = codProfissaoEE
            Me.CodSituacaoProfissionalEE = codSituacaoProfissionalEE
            Me.CodDistrito = codDistrito
            Me.CodConcelho = codConcelho
            Me.CodFreguesia = codFreguesia
            Me.SubsidioEntidade = subsidioEntidade
            Me.SubsidioNumero = subsidioNumero
            Me.EscalaoEIniciativas = escalaoEIniciativas
            Me.EscalaoAbonoFamilia = escalaoAbonoFamilia
            Me.TemComputador = temComputador
            Me.TemInternet = temInternet
            Me.TrabalhadorEstudante = trabalhadorEstudante
            Me.CodigoEscalaoASE = codigoEscalaoASE
            Me.NEE = nEE
            Me.Despacho50_2005 = despacho50_2005
            Me.CurriculoAlternativo = curriculoAlternativo
            Me.AnoTurma = anoTurma
            Me.NivelTurma = nivelTurma
            Me.IDCursoMISI = iDCursoMISI
            Me.AlunoPIEF = alunoPIEF
            Me.IDMatriculaMISI = iDMatriculaMISI
            Me.TipoContratoME = tipoContratoME
            Me.Alterado = alterado
            Me.ReduzTurma = reduzTurma
            Me.ReduzTurmaConfirmada = reduzTurmaConfirmada
            ' nIF, like every other argument, is copied as given, with no range or digit check
            ' here.
            Me.NIF = nIF
            Me.NISS = nISS
            Me.NumUnicoMISI = numUnicoMISI
            Me.ConcelhoEE = concelhoEE
            Me.DistritoEE = distritoEE
        End Sub

    End Class
End Namespace
