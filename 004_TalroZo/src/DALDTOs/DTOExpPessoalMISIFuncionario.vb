Namespace DALDTOs
''' <summary>
''' One staff member in the MISI staff export: identification, address, degrees and trainings, bond,
''' category, step and teaching group, service time, placement and school, substitution, support and
''' teaching hours by cycle, posts held, leaving, index and activity, overtime, absences and pay rubrics.
''' </summary>
Public Class DTOExpPessoalMISIFuncionario

    ''' <summary>
    ''' In the identification block, PK_Pessoal and Numero_Processo are Integers. The identification
    ''' type arrives both as a number (Tipo_Identificacao) and as abbreviation text, taken as two
    ''' separate arguments with nothing tying them together.
    ''' </summary>
    Public Property PK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Funcionario As String
    Public Property Tipo_Identificacao As Integer
    Public Property Sigla_TipoIdentificacao As String
    Public Property Numero_Identificacao As String
    ''' <summary>
    ''' Data_Nascimento and every other date in this class are held as String. Their format is
    ''' whatever the caller built, and nothing here parses or checks them.
    ''' </summary>
    Public Property Data_Nascimento As String
    Public Property Sigla_Nacionalidade As String
    Public Property Sexo_Funcionario As String
    Public Property NIF_Funcionario As String
    Public Property Morada_Funcionario As String
    ''' <summary>
    ''' The postal code is kept as two text parts, CP4 and CP3, plus the locality. Parish,
    ''' municipality and district each come as a code-and-name pair.
    ''' </summary>
    Public Property CodigoPostal_CP4 As String
    Public Property CodigoPostal_CP3 As String
    Public Property CodigoPostal_Localidade As String
    Public Property Codigo_Freguesia As String
    Public Property Nome_Freguesia As String
    Public Property Codigo_Concelho As String
    Public Property Nome_Concelho As String
    Public Property Codigo_Distrito As String
    Public Property Nome_Distrito As String
    Public Property Telefone_Funcionario As String
    Public Property Email_Funcionario As String
    ''' <summary>
    ''' Degrees and trainings are lists of DTOExpPessoalMISIHabilitacao and
    ''' DTOExpPessoalMISIEstagio. A person with none holds an empty list or Nothing, whichever the
    ''' caller passes.
    ''' </summary>
    Public Property Habilitacoes_Academicas As List(Of DTOExpPessoalMISIHabilitacao)
    Public Property Qualificacoes_Profissionais As List(Of DTOExpPessoalMISIEstagio)
    ''' <summary>
    ''' Bond, career and category come as codes and names. The category has a current pair and a new
    ''' pair (Codigo_NovaCategoriaProf, Nome_NovaCategoriaProf), held side by side.
    ''' </summary>
    Public Property Codigo_Vinculo As String
    Public Property Nome_Vinculo As String
    Public Property Codigo_Carreira As String
    Public Property Codigo_CategoriaProf As String
    Public Property Nome_CategoriaProf As String
    Public Property Codigo_NovaCategoriaProf As String
    Public Property Nome_NovaCategoriaProf As String
    ''' <summary>
    ''' Posicao_Remuneratoria is an Integer, while the step (Codigo_Escalao) and its date are text.
    ''' </summary>
    Public Property Posicao_Remuneratoria As Integer
    Public Property Codigo_Escalao As String
    Public Property Data_Escalao As String
    Public Property Codigo_GrupoDocencia As String
    Public Property Nome_GrupoDocencia As String
    Public Property Codigo_GrupoMusica As String
    Public Property Codigo_GrupoDanca As String
    ''' <summary>
    ''' The five service-time counters are Integers whose unit this class does not fix. They are
    ''' adjacent same-typed arguments, so a swap between two of them compiles without warning.
    ''' </summary>
    Public Property TempoServico_Aposentacao As Integer
    Public Property TempoServico_Antiguidade As Integer
    Public Property TempoServico_Progressao As Integer
    Public Property TemposServico_ConcursoAntes As Integer
    Public Property TempoServico_ConcursoDepois As Integer
    ''' <summary>
    ''' The placement block holds the provimento, the school where the person works, and the entry,
    ''' contract start and contract end dates, all as text.
    ''' </summary>
    Public Property Codigo_Provimento As String
    Public Property Nome_Provimento As String
    Public Property CodigoEscola_Exerce As String
    Public Property NomeEscola_Exerce As String
    Public Property Data_Entrada As String
    Public Property Data_InicioContrato As String
    Public Property Data_FimContrato As String
    Public Property Codigo_Situacao As String
    Public Property Descricao_Situacao As String
    ''' <summary>
    ''' The substitution flag, the replaced teacher's NIF and the substitution's start and end are
    ''' stored as separate values, with no link enforced between them.
    ''' </summary>
    Public Property Substituicao_Temporaria As Boolean
    Public Property NIF_DocenteSubstituido As String
    Public Property Inicio_Substituicao As String
    Public Property Fim_Substituicao As String
    Public Property Descricao_Acumulacao As String
    ''' <summary>
    ''' Apoio_Educativo is a Boolean. The support counts per level (pre-school, 1st, 2nd and 3rd
    ''' cycles, secondary) are separate Integers beside it.
    ''' </summary>
    Public Property Apoio_Educativo As Boolean
    Public Property Apoio_PRE As Integer
    Public Property Apoio_1Ciclo As Integer
    Public Property Apoio_2Ciclo As Integer
    Public Property Apoio_3Ciclo As Integer
    Public Property Apoio_SEC As Integer
    ''' <summary>
    ''' Posts held are a list of DTOExpPessoalMISICargos, passed as the 64th argument.
    ''' </summary>
    Public Property Cargos_Exercidos As List(Of DTOExpPessoalMISICargos)
    ''' <summary>
    ''' Leaving is recorded as a text date plus an Integer code, Codigo_CessouFuncoes.
    ''' </summary>
    Public Property Data_CessouFuncoes As String
    Public Property Codigo_CessouFuncoes As Integer
    ''' <summary>
    ''' The schedule block holds the weekly schedule, _HorarioDoCiclo and the reduction total, then
    ''' the hours per level and per programme, all as Integers.
    ''' </summary>
    Public Property Horario_Semanal As Integer
    Public Property _HorarioDoCiclo As Integer
    Public Property Total_ReducaoCL As Integer
    Public Property Horas_PreEscolar As Integer
    Public Property Horas_1Ciclo As Integer
    Public Property Horas_2Ciclo As Integer
    Public Property Horas_3Ciclo As Integer
    Public Property Horas_Secundario As Integer
    Public Property _HorasAEC As Integer
    Public Property _HorasCoadjuvacao As Integer
    Public Property _HorasCEF As Integer
    Public Property _HorasEFA As Integer
    Public Property _HorasProfissional As Integer
    Public Property _HorasVocacional As Integer
    Public Property _HorasCQEP As Integer
    Public Property _HorasPIEF As Integer
    Public Property Horas_NaoLectivas As Integer
    ''' <summary>
    ''' Indice_Vencimento and Actividade_Vencimento are text, separate from _NomeIndice at the end
    ''' of the list. Horas_Extraordinarias is an Integer count.
    ''' </summary>
    Public Property Indice_Vencimento As String
    Public Property Actividade_Vencimento As String
    Public Property Horas_Extraordinarias As Integer
    ''' <summary>
    ''' Faltas_MesAnterior and Faltas_Acumuladas share the same list type and are the 87th and 88th
    ''' constructor arguments. Passing them swapped compiles and goes unnoticed.
    ''' </summary>
    Public Property Faltas_MesAnterior As List(Of DTOExpPessoalMISIFaltas)
    Public Property Faltas_Acumuladas As List(Of DTOExpPessoalMISIFaltas)
    Public Property Rubricas_Vencimento As List(Of DTOExpPessoalMISIVencimento)
    ''' <summary>
    ''' Exportar_Funcionario is a plain Boolean set from the 90th argument, and this class does not
    ''' act on it.
    ''' </summary>
    Public Property Exportar_Funcionario As Boolean
    Public Property _NumSNS As String
    Public Property _Observacoes As String
    Public Property _NomeIndice As String

    ''' <summary>
    ''' The constructor takes ninety-three positional arguments in the same order as the properties.
    ''' Long runs of same-typed neighbours, such as the String address fields and the Integer hour
    ''' counts, let a shifted argument compile and land in the wrong property. Add or move
    ''' parameters in step with the property list.
    ''' </summary>
    Public Sub New(ByVal PKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeFuncionario As String, ByVal TipoIdentificacao As Integer, ByVal SiglaTipoIdentificacao As String, ByVal NumeroIdentificacao As String, ByVal DataNascimento As String, ByVal SiglaNacionalidade As String, ByVal SexoFuncionario As String, ByVal NIFFuncionario As String, ByVal MoradaFuncionario As String, ByVal CodigoPostalCP4 As String, ByVal CodigoPostalCP3 As String, ByVal CodigoPostalLocalidade As String, ByVal CodigoFreguesia As String, ByVal NomeFreguesia As String, ByVal CodigoConcelho As String, ByVal NomeConcelho As String, ByVal CodigoDistrito As String, ByVal NomeDistrito As String, ByVal TelefoneFuncionario As String, ByVal EmailFuncionario As String, ByVal HabilitacoesAcademicas As List(Of DTOExpPessoalMISIHabilitacao), ByVal QualificacoesProfissionais As List(Of DTOExpPessoalMISIEstagio), ByVal CodigoVinculo As String, ByVal NomeVinculo As String, ByVal CodigoCarreira As String, ByVal CodigoCategoriaProf As String, ByVal NomeCategoriaProf As String, ByVal CodigoNovaCategoriaProf As String, ByVal NomeNovaCategoriaProf As String, ByVal PosicaoRemuneratoria As Integer, ByVal CodigoEscalao As String, ByVal DataEscalao As String, ByVal CodigoGrupoDocencia As String, ByVal NomeGrupoDocencia As String, ByVal CodigoGrupoMusica As String, ByVal CodigoGrupoDanca As String, ByVal TempoServicoAposentacao As Integer, ByVal TempoServicoAntiguidade As Integer, ByVal TempoServicoProgressao As Integer, ByVal TemposServicoConcursoAntes As Integer, ByVal TempoServicoConcursoDepois As Integer, ByVal CodigoProvimento As String, ByVal NomeProvimento As String, ByVal CodigoEscolaExerce As String, ByVal NomeEscolaExerce As String, ByVal DataEntrada As String, ByVal DataInicioContrato As String, ByVal DataTermoContrato As String, ByVal CodigoSituacao As String, ByVal DescricaoSituacao As String, ByVal SubstituicaoTemporaria As Boolean, ByVal NIFDocenteSubstituido As String, ByVal InicioSubstituicao As String, ByVal FimSubstituicao As String, ByVal DescricaoAcumulacao As String, ByVal ApoioEducativo As Boolean, ByVal ApoioPRE As Integer, ByVal Apoio1Ciclo As Integer, ByVal Apoio2Ciclo As Integer, ByVal Apoio3Ciclo As Integer, ByVal ApoioSEC As Integer, ByVal CargosExercidos As List(Of DTOExpPessoalMISICargos), ByVal DataCessouFuncoes As String, ByVal CodigoCessouFuncoes As Integer, ByVal HorarioSemanal As Integer, ByVal HorarioDoCiclo As Integer, ByVal TotalReducaoCL As Integer, ByVal HorasPreEscolar As Integer, ByVal Horas1Ciclo As Integer, ByVal Horas2Ciclo As Integer, ByVal Horas3Ciclo As Integer, ByVal HorasSecundario As Integer, ByVal HorasAEC As Integer, ByVal HorasCoadjuvacao As Integer, ByVal HorasCEF As Integer, ByVal HorasEFA As Integer, ByVal HorasProfissional As Integer, ByVal HorasVocacional As Integer, ByVal HorasCQEP As Integer, ByVal HorasPIEF As Integer, ByVal HorasNaoLectivas As Integer, ByVal IndiceVencimento As String, ByVal ActividadeVencimento As String, ByVal HorasExtraordinarias As Integer, ByVal FaltasMesAnterior As List(Of DTOExpPessoalMISIFaltas), ByVal FaltasAcumuladas As List(Of DTOExpPessoalMISIFaltas), ByVal RubricasVencimento As List(Of DTOExpPessoalMISIVencimento), ByVal ExportarFuncionario As Boolean, ByVal NumSNS As String, ByVal Observacoes As String, ByVal NomeIndice As String)
        ' Each argument is assigned unchanged to its property. String and List arguments are
        ' stored as the references passed, so a Nothing stays Nothing, and later changes to a
        ' passed list show through here.
        Me.PK_Pessoal = PKPessoal
        Me.Numero_Processo = NumeroProcesso
        Me.Nome_Funcionario = NomeFuncionario
        Me.Tipo_Identificacao = TipoIdentificacao
        Me.Sigla_TipoIdentificacao = SiglaTipoIdentificacao
        Me.Numero_Identificacao = NumeroIdentificacao
        Me.Data_Nascimento = DataNascimento
        Me.Sigla_Nacionalidade = SiglaNacionalidade
        Me.Sexo_Funcionario = SexoFuncionario
        Me.NIF_Funcionario = NIFFuncionario
        Me.Morada_Funcionario = MoradaFuncionario
        Me.CodigoPostal_CP4 = CodigoPostalCP4
        Me.CodigoPostal_CP3 = CodigoPostalCP3
        Me.CodigoPostal_Localidade = CodigoPostalLocalidade
        Me.Codigo_Freguesia = CodigoFreguesia
        Me.Nome_Freguesia = NomeFreguesia
        Me.Codigo_Concelho = CodigoConcelho
        Me.Nome_Concelho = NomeConcelho
        Me.Codigo_Distrito = CodigoDistrito
        Me.Nome_Distrito = NomeDistrito
        Me.Telefone_Funcionario = TelefoneFuncionario
        Me.Email_Funcionario = EmailFuncionario
        Me.Habilitacoes_Academicas = HabilitacoesAcademicas
        Me.Qualificacoes_Profissionais = QualificacoesProfissionais
        Me.Codigo_Vinculo = CodigoVinculo
        Me.Nome_Vinculo = NomeVinculo
        Me.Codigo_Carreira = CodigoCarreira
        Me.Codigo_CategoriaProf = CodigoCategoriaProf
        Me.Nome_CategoriaProf = NomeCategoriaProf
        Me.Codigo_NovaCategoriaProf = CodigoNovaCategoriaProf
        Me.Nome_NovaCategoriaProf = NomeNovaCategoriaProf
        Me.Posicao_Remuneratoria = PosicaoRemuneratoria
        Me.Codigo_Escalao = CodigoEscalao
        Me.Data_Escalao = DataEscalao
        Me.Codigo_GrupoDocencia = CodigoGrupoDocencia
        Me.Nome_GrupoDocencia = NomeGrupoDocencia
        Me.Codigo_GrupoMusica = CodigoGrupoMusica
        Me.Codigo_GrupoDanca = CodigoGrupoDanca
        Me.TempoServico_Aposentacao = TempoServicoAposentacao
        Me.TempoServico_Antiguidade = TempoServicoAntiguidade
        Me.TempoServico_Progressao = TempoServicoProgressao
        Me.TemposServico_ConcursoAntes = TemposServicoConcursoAntes
        Me.TempoServico_ConcursoDepois = TempoServicoConcursoDepois
        Me.Codigo_Provimento = CodigoProvimento
        Me.Nome_Provimento = NomeProvimento
        Me.CodigoEscola_Exerce = CodigoEscolaExerce
        Me.NomeEscola_Exerce = NomeEscolaExerce
        Me.Data_Entrada = DataEntrada
        Me.Data_InicioContrato = DataInicioContrato
        ' The fiftieth argument, DataTermoContrato, fills Data_FimContrato even though the names
        ' differ.
        Me.Data_FimContrato = DataTermoContrato
        Me.Codigo_Situacao = CodigoSituacao
        Me.Descricao_Situacao = DescricaoSituacao
        Me.Substituicao_Temporaria = SubstituicaoTemporaria
        Me.NIF_DocenteSubstituido = NIFDocenteSubstituido
        Me.Inicio_Substituicao = InicioSubstituicao
        Me.Fim_Substituicao = FimSubstituicao
        Me.Descricao_Acumulacao = DescricaoAcumulacao
        Me.Apoio_Educativo = ApoioEducativo
        Me.Apoio_PRE = ApoioPRE
        Me.Apoio_1Ciclo = Apoio1Ciclo
        Me.Apoio_2Ciclo = Apoio2Ciclo
        Me.Apoio_3Ciclo = Apoio3Ciclo
        Me.Apoio_SEC = ApoioSEC
        Me.Cargos_Exercidos = CargosExercidos
        Me.Data_CessouFuncoes = DataCessouFuncoes
        Me.Codigo_CessouFuncoes = CodigoCessouFuncoes
        Me.Horario_Semanal = HorarioSemanal
        ' _HorarioDoCiclo and the other underscore-prefixed properties are ordinary public
        ' properties, filled from arguments of the same name without the underscore.
        Me._HorarioDoCiclo = HorarioDoCiclo
        Me.Total_ReducaoCL = TotalReducaoCL
        Me.Horas_PreEscolar = HorasPreEscolar
        Me.Horas_1Ciclo = Horas1Ciclo
        Me.Horas_2Ciclo = Horas2Ciclo
        Me.Horas_3Ciclo = Horas3Ciclo
        Me.Horas_Secundario = HorasSecundario
        Me._HorasAEC = HorasAEC
        Me._HorasCoadjuvacao = HorasCoadjuvacao
        Me._HorasCEF = HorasCEF
        Me._HorasEFA = HorasEFA
        Me._HorasProfissional = HorasProfissional
        Me._HorasVocacional = HorasVocacional
        Me._HorasCQEP = HorasCQEP
        Me._HorasPIEF = HorasPIEF
        Me.Horas_NaoLectivas = HorasNaoLectivas
        Me.Indice_Vencimento = IndiceVencimento
        Me.Actividade_Vencimento = ActividadeVencimento
        Me.Horas_Extraordinarias = HorasExtraordinarias
        Me.Faltas_MesAnterior = FaltasMesAnterior
        Me.Faltas_Acumuladas = FaltasAcumuladas
        Me.Rubricas_Vencimento = RubricasVencimento
        Me.Exportar_Funcionario = ExportarFuncionario
        ' The last three arguments fill _NumSNS, _Observacoes and _NomeIndice, all as text.
        Me._NumSNS = NumSNS
        Me._Observacoes = Observacoes
        Me._NomeIndice = NomeIndice
    End Sub

End Class

End Namespace
