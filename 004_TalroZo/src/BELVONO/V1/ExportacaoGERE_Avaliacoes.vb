Imports i9.Services.Export
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions
Imports System.Security.Cryptography
Imports System.Text
Imports InovarDal
Imports DW
Imports DW.Entities

Namespace BELVONO.V1
Public Class ExportacaoGERE_Avaliacoes

#Region "Metodos Públicos"

#Region "Conversão para Zip"

    ''' <summary>
    ''' Retorna um arquivo Zip em byte array encapsulando o arquivo CSV com os dados das avaliações numéricas.
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>Zip Byte Array</returns>
    Public Shared Function GetZipAvaliacoes(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String) As Byte()
        Return Zip.CompressString(String.Format("Exportacao{0}_{1}.csv", anoLetivo, codEscola), GetCSVAvaliacoes(anoLetivo, isAzores, nifEscola, codEscola))
    End Function

    ''' <summary>
    ''' Retorna um arquivo Zip em byte array encapsulando o arquivo CSV com os dados das 'Inscrições'.
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>Zip Byte Array</returns>
    Public Shared Function GetZipInscricoes(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String) As Byte()
        Return Zip.CompressString(String.Format("Exportacao{0}_{1}.csv", anoLetivo, codEscola), GetCSVInscricoes(anoLetivo, isAzores, nifEscola, codEscola))
    End Function

#End Region

#Region "Conversão para CSV"

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das 'Inscrições'.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVInscricoes(anoLetivo As Integer) As String
        Dim escola As New DALIDENT.Escola(1)
        Return GetCSVInscricoes(anoLetivo, False, escola.Nif, escola.CodigoEscola)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das 'Inscrições'.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVInscricoes(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String) As String
        Return GetCSV(anoLetivo, isAzores, nifEscola, codEscola, True)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das 'Inscrições'.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anosLetivos">Anos letivos que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVInscricoes(anosLetivos As List(Of Integer), isAzores As Boolean, nifEscola As String, codEscola As String) As String
        Return GetCSV(anosLetivos, isAzores, nifEscola, codEscola, True)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das avaliações numéricas.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVAvaliacoes(anoLetivo As Integer) As String
        Dim escola As New DALIDENT.Escola(1)
        Return GetCSVAvaliacoes(anoLetivo, False, escola.Nif, escola.CodigoEscola)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das avaliações numéricas.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVAvaliacoes(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String) As String
        Return GetCSV(anoLetivo, isAzores, nifEscola, codEscola, False)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados das avaliações numéricas.
    ''' <para>Com totais 'esquecidos'.</para>
    ''' </summary>
    ''' <param name="anosLetivos">Anos letivos que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSVAvaliacoes(anosLetivos As List(Of Integer), isAzores As Boolean, nifEscola As String, codEscola As String) As String
        Return GetCSV(anosLetivos, isAzores, nifEscola, codEscola, False)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados dos anos letivos indicados.
    ''' </summary>
    ''' <param name="anosLetivos">Anos letivos que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <param name="apenasInscricoes">Exporta apenas as inscrições, sem disciplinas</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSV(anosLetivos As List(Of Integer), isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean) As String
        If anosLetivos Is Nothing OrElse Not anosLetivos.Any Then Return String.Empty

        Dim todosAnos As New DataTable
        For Each anoLetivo In anosLetivos
            Dim dadosAno As DataTable = GetAsDataTable(anoLetivo, isAzores, nifEscola, codEscola, apenasInscricoes)
            If dadosAno IsNot Nothing Then
                todosAnos.Merge(dadosAno)
            End If
        Next

        Return todosAnos.ToCsv(True)
    End Function

    ''' <summary>
    ''' Retorna uma String em formato CSV com os dados do ano letivo indicado.
    ''' </summary>
    ''' <param name="anoLetivo">Ano letivo que se pretende exportar</param>
    ''' <param name="isAzores">Valor que identifica se a operação está a ser efetuada sobre um código de Escola do RAA</param>
    ''' <param name="nifEscola">Nif da escola que está a ser usada para efetuar as operações</param>
    ''' <param name="codEscola">Código da escola</param>
    ''' <param name="apenasInscricoes">Exporta apenas as inscrições, sem disciplinas</param>
    ''' <returns>String CSV</returns>
    Public Shared Function GetCSV(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean) As String
        Dim dados As DataTable = GetAsDataTable(anoLetivo, isAzores, nifEscola, codEscola, apenasInscricoes)
        If dados Is Nothing Then Return String.Empty
        Return dados.ToCsv(True)
    End Function

#End Region

    Public Class Result
        Public Property AnoLetivo As Integer
        Public Property HashNif As String
        Public Property HashDoc As String
        Public Property HashNomeNascimento As String
        Public Property Idade15Set As Integer
        Public Property Idade31Dez As Integer
        Public Property Sexo As String
        Public Property Naturalidade As String
        Public Property Nacionalidade As String
        Public Property Morada As String
        Public Property ConcelhoResidencia As String
        Public Property FreguesiaResidencia As String
        Public Property TamanhoAgregadoFamiliar As Integer
        Public Property Agrupamento As String
        Public Property Escola As String
        Public Property Curso As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property AnoNaTurma As String
        Public Property NivelNaTurma As String
        Public Property TemComputador As Boolean
        Public Property TemInternet As Boolean
        Public Property EscalaoASE As String
        Public Property EscalaoAbonoFamília As String
        Public Property UsaTransporteEscolar As Boolean
        Public Property EnsinoArticulado As Boolean
        Public Property NEE As Boolean
        Public Property AEC As Boolean
        Public Property ReduzTurma As Boolean
        Public Property PIEF As Boolean
        Public Property CEI As Boolean
        Public Property CurriculoAlternativo As String
        Public Property Situacao As String
        Public Property DataSituacao As String
        Public Property Averbamento As String
        Public Property Mae_Idade15Set As Integer
        Public Property Mae_Idade31Dez As Integer
        Public Property Mae_CP4CP3Localidade As String
        Public Property Mae_Nacionalidade As String
        Public Property Mae_Naturalidade As String
        Public Property Mae_AreaProfissional As String
        Public Property Mae_SituacaoEmprego As String
        Public Property Mae_FormacaoAcademica As String
        Public Property Pai_Idade15Set As Integer
        Public Property Pai_Idade31Dez As Integer
        Public Property Pai_CP4CP3Localidade As String
        Public Property Pai_Nacionalidade As String
        Public Property Pai_Naturalidade As String
        Public Property Pai_AreaProfissional As String
        Public Property Pai_SituacaoEmprego As String
        Public Property Pai_FormacaoAcademica As String
        Public Property EE_Idade15Set As Integer
        Public Property EE_Idade31Dez As Integer
        Public Property EE_Parentesco As String
        Public Property EE_CP4CP3Localidade As String
        Public Property EE_Nacionalidade As String
        Public Property EE_Naturalidade As String
        Public Property EE_AreaProfissional As String
        Public Property EE_SituacaoEmprego As String
        Public Property EE_FormacaoAcademica As String
        Public Property Disciplina As String
        Public Property Momento As String
        Public Property Avaliacao As String
        Public Property FaltasInjustificadas As Integer
        Public Property FaltasJustificadas As Integer
        Public Property FaltasDisciplinares As Integer
    End Class

#End Region

#Region "Auxiliar"

    Public Shared Function GetAsDataTable(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean) As DataTable
        Dim warehouse As WareHouse = New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing).GetWareHouse(True, False, False, False, False, False)
        If warehouse Is Nothing Then Return Nothing

        'obter a estrutura de saída
        Dim todas_as_colunas = GetDatatableStructure(apenasInscricoes)

        'nome agrupamento
        Dim nomeAgrupamento = StringToCSVCell(GetNomeAgrupamento(codEscola), " -")

        ' Disciplinas oficiais
        Dim disciplinasOficiais = New HashSet(Of String)(GetDisciplinasOficiais())

        'Descrição das enums
        Dim descricao_hab_enum = GetDescricaoAllHabEnums()
        Dim descricao_situacao_enum = GetDescricaoAllSituacaoEnum()
        Dim descricao_tiposFaltas_enum = GetDescricaoTiposFaltasEnum()
        Dim descricao_situacao_emprego = New GLOBAL_.UtilService().Get_SituacaoEmprego
        Dim descricao_profissao = GetClasseProfissaoByCodigoProfissao()

        'para controlar as datas de inicio e fim de período, no caso das virtuais ter de verificar em que escola está, assim como em que modalidades está matriculado
        Dim datasInicioFimPeriodoRegular = New Dictionary(Of PeriodsEnum, System.Tuple(Of Date, Date))
        datasInicioFimPeriodoRegular.Add(PeriodsEnum.P1, System.Tuple.Create(warehouse.DataPeriodoInicio(PeriodsEnum.P1, TipoOrganizacao.Periodos), warehouse.DataPeriodoFim(PeriodsEnum.P1, TipoOrganizacao.Periodos)))
        datasInicioFimPeriodoRegular.Add(PeriodsEnum.P2, System.Tuple.Create(warehouse.DataPeriodoInicio(PeriodsEnum.P2, TipoOrganizacao.Periodos), warehouse.DataPeriodoFim(PeriodsEnum.P2, TipoOrganizacao.Periodos)))
        datasInicioFimPeriodoRegular.Add(PeriodsEnum.P3, System.Tuple.Create(warehouse.DataPeriodoInicio(PeriodsEnum.P3, TipoOrganizacao.Periodos), warehouse.DataPeriodoFim(PeriodsEnum.P3, TipoOrganizacao.Periodos)))

        Dim utils = New GLOBAL_.UtilService()
        Dim refIdade15Set = New Date(anoLetivo, 9, 15)
        Dim refIdade31Dez = New Date(anoLetivo, 12, 31)

        'array com as nacionalidades
        Dim hashNacios = HashNacionalidades()


        'PERCORRER AS TURMAS
        With warehouse
            For Each t In .Turmas.Where(Function(x) Lists.IsIn(x.TipoEnsino, TipoEnsino.Regular, TipoEnsino.CVT)).OrderBy(Function(x) x.TipoEnsino).ThenBy(Function(x) x.AnoID)

                Dim idTurma = t.ID
                Dim tipoTurma = t.TipoEnsino

                'PERCORRER OS ALUNOS
                For Each a In .Students.Where(Function(x) x.Matricula.IDClasse = idTurma AndAlso x.Matricula.Tipo = tipoTurma)

                    'LINHA DO ALUNO DATAROW
                    Dim linha_aluno As DataRow = todas_as_colunas.NewRow

                    linha_aluno("Ano Letivo") = anoLetivo

                    'IDENT
                    '@HashNif
                    linha_aluno("HashNif") = GetHashNif(CStr(a.Nif))
                    '@HashDoc
                    linha_aluno("HashDoc") = GetHashDocAluno(a)
                    '@HashNomeNascimento
                    linha_aluno("HashNomeNascimento") = GetHashNomeNascimento(a)
                    '@Idade15Set - Na data de 15 de Set do ano 'sessão'
                    linha_aluno("Idade 15 Set") = utils.CalculaIdade(a.Nascimento, refIdade15Set)
                    '@Idade31Dez - Na data de 31 de Dec do ano 'sessão'
                    linha_aluno("Idade 31 Dez") = utils.CalculaIdade(a.Nascimento, refIdade31Dez)
                    '@Sexo (Não anonimizar)
                    linha_aluno("Sexo") = CStr(a.Sexo.ToString.FirstOrDefault)
                    '@Naturalidade (Não anonimizar)
                    linha_aluno("Naturalidade") = GetNacionalidade(a.Naturalidade, hashNacios)
                    '@Nacionalidade (Não anonimizar)
                    linha_aluno("Nacionalidade") = GetNacionalidade(a.Nacionalidade, hashNacios)
                    '@Morada (Não anonimizar)
                    linha_aluno("Morada") = FormataMorada(a.CP4, a.CP3, a.LocalidadeCP)
                    '@Concelho de Residência (Não anonimizar)
                    linha_aluno("Concelho de Residência") = StringToCSVCell(a.ConcelhoResi, " -")
                    '@Freguesia de Residência (Não anonimizar)
                    linha_aluno("Freguesia de Residência") = StringToCSVCell(a.FreguesiaResi, " -")
                    '@Tam. Agr. Fam. (Não anonimizar)
                    linha_aluno("Tamanho Agregado Familiar") = If(a.NElementosAgregado > 0, a.NElementosAgregado, "")

                    'ESCOLA DE ORIGEM
                    '@AgrupamentoPai
                    linha_aluno("Agrupamento") = nomeAgrupamento
                    '@Escola de Origem (Não anonimizar)
                    linha_aluno("Escola") = StringToCSVCell(t.Escola, " -")
                    '@Ciclo/Curso de Origem (Não anonimizar)
                    linha_aluno("Curso") = StringToCSVCell(TrataCurso(t.Curriculo), " -")
                    '@Ano de Origem (Não anonimizar)
                    linha_aluno("Ano") = StringToCSVCell(t.Level.NomeReduzido, " -")
                    '@Turma de Origem (Não anonimizar)
                    linha_aluno("Turma") = StringToCSVCell(t.Nome, " -")

                    'SITUAÇÃO MATRICULA
                    '@Ano_Turma (Não anonimizar)
                    linha_aluno("Ano na turma") = StringToCSVCell(a.Matricula.Level.NomeReduzido, " -")
                    '@Nivel (Não anonimizar)
                    linha_aluno("Nível na turma") = StringToCSVCell(a.Matricula.Level.NivelDeEnsino.Nome, " -")
                    '@Tem Computador (Não anonimizar)
                    linha_aluno("Tem Computador") = BoolToString(a.Matricula.HasComputer)
                    '@Tem Internet (Não anonimizar)
                    linha_aluno("Tem Internet") = BoolToString(a.Matricula.HasInternet)
                    '@Escalao_ASE (Não anonimizar)
                    linha_aluno("Escalão ASE") = FormataEscalaoASE(a.Matricula.EscalaoAse)
                    '@Escalao_AbonoFamilia (Não anonimizar)
                    linha_aluno("Escalão Abono Família") = StringToCSVCell(If(a.Matricula.EscalaoAbonoFamilia > 0, CStr(a.Matricula.EscalaoAbonoFamilia), ""), " -")
                    '@Transporte (Não anonimizar)
                    linha_aluno("Usa Transporte Escolar") = BoolToString(a.Matricula.UsaTransporte)
                    '@E_Articulado (Não anonimizar)
                    linha_aluno("Ensino Articulado") = BoolToString(a.Matricula.EnsinoArticulado)
                    '@NEE (Não anonimizar)
                    linha_aluno("NEE") = BoolToString(a.Matricula.NEE)
                    '@AEC (Não anonimizar)
                    linha_aluno("AEC") = BoolToString(a.Matricula.AEC)
                    '@Red_Ensino .. OK (Não anonimizar)
                    linha_aluno("Reduz Turma") = BoolToString(a.Matricula.ReduzTurma)
                    '@PIEF (Não anonimizar)
                    linha_aluno("PIEF") = BoolToString(a.Matricula.PIEF)
                    '@CEI (Não anonimizar)
                    linha_aluno("CEI") = BoolToString(a.Matricula.CEI)
                    '@CRIP/CP (Não anonimizar) --> PCA Parece estar correto (Não anonimizar)
                    linha_aluno("Currículo Alternativo") = BoolToString(a.Matricula.PCA)
                    '@Situação da Matrícula (Não anonimizar)
                    linha_aluno("Situação") = descricao_situacao_enum(a.Matricula.Situation)
                    '@DataFim (Não anonimizar)
                    linha_aluno("Data Situação") = DateToString(a.Matricula.SituationDate)
                    '@AverbamentoInterno (Não anonimizar)
                    linha_aluno("Averbamento") = BoolToString(a.Matricula.Aproved)

                    'DADOS PARENTESCO
                    '=================
                    'MAE
                    '    @Idade15Set (Não anonimizar)
                    linha_aluno("Mãe Idade 15 Set") = utils.CalculaIdade(a.Mae.Nascimento, refIdade15Set)
                    '    @Idade31Dez (Não anonimizar)
                    linha_aluno("Mãe Idade 31 Dez") = utils.CalculaIdade(a.Mae.Nascimento, refIdade31Dez)
                    '    @CP4CP3Localidade (Não anonimizar)
                    linha_aluno("Mãe CP4-CP3 Localidade") = FormataMorada(a.Mae.CP4, a.Mae.CP3, a.Mae.LocalidadeCP)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("Mãe Nacionalidade") = GetNacionalidade(a.Mae.Nacionalidade, hashNacios)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("Mãe Naturalidade") = GetNacionalidade(a.Mae.Naturalidade, hashNacios)
                    '    @AreaProfissional (Não anonimizar)
                    linha_aluno("Mãe Área Profissional") = descricao_profissao.Try(a.Mae.CodigoProfissao, "") 'polula a área profissional a partir do código da área profissional
                    '    @IdSituaco_Emprego (Não anonimizar)
                    linha_aluno("Mãe Situação Emprego") = StringToCSVCell(descricao_situacao_emprego.Try(a.Mae.IdSituacaoEmprego, ""), " -")
                    '    @HabAcademica (Não anonimizar)
                    linha_aluno("Mãe Formação Académica") = descricao_hab_enum(a.Mae.Habilitacao)

                    'PAI
                    '    @Idade15Set (Não anonimizar)
                    linha_aluno("Pai Idade 15 Set") = utils.CalculaIdade(a.Pai.Nascimento, refIdade15Set)
                    '    @Idade31Dez (Não anonimizar)
                    linha_aluno("Pai Idade 31 Dez") = utils.CalculaIdade(a.Pai.Nascimento, refIdade31Dez)
                    '    @CP4CP3Localidade (Não anonimizar)
                    linha_aluno("Pai CP4-CP3 Localidade") = FormataMorada(a.Pai.CP4, a.Pai.CP3, a.Pai.LocalidadeCP)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("Pai Nacionalidade") = GetNacionalidade(a.Pai.Nacionalidade, hashNacios)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("Pai Naturalidade") = GetNacionalidade(a.Pai.Naturalidade, hashNacios)
                    '    @AreaProfissional (Não anonimizar)
                    linha_aluno("Pai Área Profissional") = descricao_profissao.Try(a.Pai.CodigoProfissao, "")  'polula a área profissional a partir do código da área profissional
                    '    @IdSituaco_Emprego (Não anonimizar)
                    linha_aluno("Pai Situação Emprego") = StringToCSVCell(descricao_situacao_emprego.Try(a.Pai.IdSituacaoEmprego, ""), " -")
                    '    @HabAcademica (Não anonimizar)
                    linha_aluno("Pai Formação Académica") = descricao_hab_enum(a.Pai.Habilitacao)

                    'ENCARREGADO EDUCAÇÃO
                    '    @Idade15Set (Não anonimizar)
                    linha_aluno("EE Idade 15 Set") = utils.CalculaIdade(a.EncEdu.Nascimento, refIdade15Set)
                    '    @Idade31Dez (Não anonimizar)
                    linha_aluno("EE Idade 31 Dez") = utils.CalculaIdade(a.EncEdu.Nascimento, refIdade31Dez)
                    '   @Parentesco (Não anonimizar)
                    linha_aluno("EE Parentesco") = a.EncEduParentesco
                    '    @CP4CP3Localidade (Não anonimizar)
                    linha_aluno("EE CP4-CP3 Localidade") = FormataMorada(a.EncEdu.CP4, a.EncEdu.CP3, a.EncEdu.LocalidadeCP)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("EE Nacionalidade") = GetNacionalidade(a.EncEdu.Nacionalidade, hashNacios)
                    '    @Nacionalidade (Não anonimizar)
                    linha_aluno("EE Naturalidade") = GetNacionalidade(a.EncEdu.Naturalidade, hashNacios)
                    '    @AreaProfissional (Não anonimizar)
                    linha_aluno("EE Área Profissional") = descricao_profissao.Try(a.EncEdu.CodigoProfissao, "") 'polula a área profissional a partir do código da área profissional
                    '    @IdSituaco_Emprego (Não anonimizar)
                    linha_aluno("EE Situação Emprego") = StringToCSVCell(descricao_situacao_emprego.Try(a.EncEdu.IdSituacaoEmprego, ""), " -")
                    '    @HabAcademica (Não anonimizar)
                    linha_aluno("EE Formação Académica") = descricao_hab_enum(a.EncEdu.Habilitacao)

                    If apenasInscricoes Then
                        todas_as_colunas.Rows.Add(linha_aluno)
                    Else
                        '=================================================
                        'DISCIPLINAS
                        For Each disciplinaTurma In t.Disciplinas.Where(Function(x) IsDisciplinaOficial(disciplinasOficiais, t.TipoEnsino, x)).OrderBy(Function(x) x.Ordem)

                            'encontrar a disciplina da turma nas disciplinas realizadas pelo aluno
                            ' Passa a validar, também, a Opcionalidade Disciplinar, caso esta exista
                            Dim disciplina As MatriculaDisciplina = a.Disciplinas.FirstOrDefault(Function(x) x.Nome = disciplinaTurma.Nome AndAlso x.Sigla = disciplinaTurma.Sigla AndAlso IfZeroReturnEmpty(x.OpcaoDisciplinar) = IfZeroReturnEmpty(disciplinaTurma.OpcaoDisciplinar))

                            'verificar se está matriculado na disciplina
                            If disciplina Is Nothing Then Continue For

                            'Serve para saber se já foi posto alguma informação na coluna da avaliação
                            Dim flgAlgumaInformacaoColocada As Boolean = False

                            'PERIODOS
                            For Each periodo In [Enum].GetValues(GetType(PeriodsEnum))

                                Dim novoPeriodo As PeriodsEnum = periodo
                                flgAlgumaInformacaoColocada = False
                                Dim linha_aluno_periodo As DataRow = todas_as_colunas.NewRow

                                linha_aluno_periodo.ItemArray = linha_aluno.ItemArray

                                'VERIFICAR SE SE TRATA DE UMA TURMA VIRTUAL
                                'A verificação é muito simples, tem notas neste período? Não têm significa que o aluno não está matriculado portanto é uma modaldiade diferente de Regular

                                '@Disciplina (Não anonimizar)
                                linha_aluno_periodo("Disciplina") = disciplinaTurma.Nome

                                '@Momento
                                '      Vai a partir do documento da DGE porque é era difícil de perceber \ ou de podermos a chamar estar a verificar, então fica para aqui o link com os conteúdos do documento.
                                '      Esta coluna será usada simplesmente na higienização dos dados. A criação de uma tabela com o combinatório dos momentos e o tipo de MAC é pesado ajudando assim
                                '      a identificar as linhas com dados em que as avaliações não foram inseridas de acordo com as regras impostas pela DGE a desrespeitar, por exemplo, o intervalo de datas 
                                '      definidos para o determinado tipo de classificação
                                '      (Dicionário de Dados DW, pág 195)
                                linha_aluno_periodo("Momento") = GetDescricaoPeriodo(periodo)

                                'AVALIAÇÃO
                                'encontrar nota para o periodo e disciplina
                                Dim nota As Nota = disciplina.Evaluations.FirstOrDefault(Function(x) x.Period = novoPeriodo AndAlso Not x.IsEmpty)
                                If nota IsNot Nothing Then
                                    '@Avaliação (Não anonimizar)
                                    linha_aluno_periodo("Avaliação") = nota.Classification
                                    flgAlgumaInformacaoColocada = True
                                End If

                                'FALTAS POR PERIODO
                                'verificar se o periodo tem data inicio e fim definido
                                If datasInicioFimPeriodoRegular.ContainsKey(novoPeriodo) Then

                                'obter as datas de inicio e fim do periodo
                                Dim periodoRange = datasInicioFimPeriodoRegular(novoPeriodo)

                                'ir buscar as faltas da disciplina, e agrupar pelo tipo de falta e calcular o total
                                For Each tf In disciplina.Faltas.Where(Function(x) Lists.IsIn(x.Type, AbsenceTypeEnum.Unknown, AbsenceTypeEnum.Justified, AbsenceTypeEnum.Disciplinary) AndAlso x.Day.Date.IsBetween(periodoRange.Item1.Date, periodoRange.Item2.Date)).GroupBy(Function(x) x.Type)
                                    'agrupamento pelo tipo de falta (DIMENSAO ENUPLA)
                                    Dim tipoFalta As AbsenceTypeEnum = tf.Key
                                    ' total de cada tipo de falta (FACTO)
                                    Dim totalNumeroFaltas As Integer = tf.Count
                                    If totalNumeroFaltas > 0 Then
                                        'guardar o valor da falta para o momento (não anonimizar)
                                        linha_aluno_periodo(descricao_tiposFaltas_enum(tipoFalta)) = totalNumeroFaltas
                                        flgAlgumaInformacaoColocada = True
                                    End If
                                Next
                                End If

                                'Adicionar a linha do Aluno só se tiver encontrada alguma informação para as colunas
                                If flgAlgumaInformacaoColocada Then
                                    'RETURN LINHA
                                    todas_as_colunas.Rows.Add(linha_aluno_periodo)
                                End If
                            Next
                        Next
                    End If
                Next
            Next
        End With
        
        'ADICIONAR À DATATABLE FINAL
        Return todas_as_colunas
    End Function

    Private Shared Function TrataCurso(curso As String) As String
        If Lists.IsIn(curso, "PRE", "PRE - DL Nº 21/2010/A") Then
            Return "Pré-Escolar"
        ElseIf Lists.IsIn(curso, "1º Ciclo", "1º Ciclo - DL Nº 21/2010/A") Then
            Return "1º Ciclo Ensino Básico"
        ElseIf Lists.IsIn(curso, "2º Ciclo", "2º Ciclo - DL Nº 21/2010/A") Then
            Return "2º Ciclo Ensino Básico"
        ElseIf Lists.IsIn(curso, "3º Ciclo", "3º Ciclo - DL Nº 21/2010/A") Then
            Return "3º Ciclo Ensino Básico"
        End If

        Return curso

    End Function

    Private Shared Function GetNacionalidade(sigla As String, nacios As Dictionary(Of String, String)) As String
        If String.IsNullOrWhiteSpace(sigla) Then Return ""

        Dim test = Trim(sigla)
        If nacios.ContainsKey(test) Then Return StringToCSVCell(nacios(test), " -")
        If nacios.ContainsKey(sigla) Then Return StringToCSVCell(nacios(sigla), " -")

        Return sigla
    End Function

    Private Shared Function GetNomeAgrupamento(codEscola As String) As String
        Dim codEstabelecimento As Integer = 0
        Integer.TryParse(codEscola, codEstabelecimento)
        Return GLOBAL_.EscolaService.GetNomeAgrupamentoOuEscola(codEstabelecimento)
    End Function

    Private Shared Function GetHashNif(nif As String) As String
        If String.IsNullOrWhiteSpace(nif) OrElse nif = "0" Then Return ""
        Return GetHash(nif)
    End Function

    Private Shared Function GetHashDocAluno(aluno As Student) As String
        If String.IsNullOrWhiteSpace(aluno.DocIdent) Then
            Return String.Empty
        ElseIf aluno.IdTipoDocIdent = 5 Then        ' Cartão de cidadão!
            Return GetHash(aluno.DocIdent.SafeSubstring(0, 8))
        End If

        Return GetHash(aluno.DocIdent)
    End Function

    Private Shared Function GetHashNomeNascimento(aluno As Student) As String
        If String.IsNullOrWhiteSpace(aluno.Nome) Then Return ""
        Dim s As String = String.Format("{0}_{1}", aluno.Nome.ToLower.Replace(" ", ""), DateToString(aluno.Nascimento))
        Return GetHash(s)
    End Function

    Private Shared Function FormataEscalaoASE(escalao As String) As String
        If String.IsNullOrWhiteSpace(escalao) OrElse
           escalao.ToLower.IsIn("sem escalão", "<s/d>") Then
            Return ""
        End If
        'considera-se que o último caracter define o valor escalão
        Dim temp As String = escalao.Last.ToString.ToUpper
        If temp.IsIn("A", "B", "C") Then Return temp
        Return escalao
    End Function

#Region "Enumerations"

    Private Shared Function GetDescricaoTiposFaltasEnum() As Dictionary(Of DW.AbsenceTypeEnum, String)
        Dim dic As New Dictionary(Of DW.AbsenceTypeEnum, String)

        For Each aTipo In [Enum].GetValues(GetType(DW.AbsenceTypeEnum))
            Select Case CType(aTipo, DW.AbsenceTypeEnum)
                Case DW.AbsenceTypeEnum.Justified : dic(aTipo) = "Justificadas"
                Case DW.AbsenceTypeEnum.Unknown : dic(aTipo) = "Injustificadas"
                Case DW.AbsenceTypeEnum.Disciplinary : dic(aTipo) = "Disciplinares"
                Case Else : dic(aTipo) = ""
            End Select
        Next

        Return dic
    End Function


    'Metodo que devolve o momento da avalaição da Disciplina presente no documento DGE (Dicionário de Dados DW)
    Private Shared Function GetDescricaoPeriodo(periodo As DW.PeriodsEnum) As String

        Select Case periodo
            Case DW.PeriodsEnum.P1
                Return "1ºP"
            Case DW.PeriodsEnum.P2
                Return "2ºP"
            Case DW.PeriodsEnum.P3
                Return "3ºP"
            Case DW.PeriodsEnum.Exame
                Return "Exame"
            Case DW.PeriodsEnum.ExameNr2
                Return "Exame 2"
            Case DW.PeriodsEnum.PF, DW.PeriodsEnum.Final
                Return periodo.ToString
            Case Else
                Return String.Empty
        End Select

    End Function



    Private Shared Function GetDescricaoAllHabEnums() As Dictionary(Of HabEnum, String)
        Dim dic As New Dictionary(Of HabEnum, String)

        For Each aHab In [Enum].GetValues(GetType(HabEnum))
            dic(aHab) = GetDescricaoHabEnum(CType(aHab, HabEnum))
        Next

        Return dic
    End Function

    Private Shared Function GetDescricaoHabEnum(hab As HabEnum) As String
        Select Case hab
            Case HabEnum.Sim, HabEnum.Não, HabEnum.NS, HabEnum.NA, HabEnum.NR : Return hab.ToString
            Case HabEnum.H9_10 : Return "1.º ciclo"
            Case HabEnum.H11_12 : Return "2.º ciclo"
            Case HabEnum.H13_15 : Return "3.º ciclo"
            Case HabEnum.DESCONHECIDO : Return "Desconhecida"
            Case HabEnum.Posgrad : Return "Pós graduação"
            Case HabEnum.Superior : Return "Ensino superior"
            Case HabEnum.SemHabilitação : Return "Sem habilitações"

            Case Else : Return String.Empty
        End Select
    End Function

    Private Shared Function GetDescricaoAllSituacaoEnum() As Dictionary(Of RegistrationSituationEnum, String)
        Dim dic As New Dictionary(Of RegistrationSituationEnum, String)

        For Each sit In [Enum].GetValues(GetType(RegistrationSituationEnum))
            dic(sit) = GetDescricaoSituacaoEnum(CType(sit, RegistrationSituationEnum))
        Next

        Return dic
    End Function

    Private Shared Function GetDescricaoSituacaoEnum(sit As RegistrationSituationEnum) As String
        Select Case sit
            Case RegistrationSituationEnum.AbandonouEscola : Return "AB"
            Case RegistrationSituationEnum.AnuladaPorErro : Return "AE"
            Case RegistrationSituationEnum.Matriculado : Return "AM"
            Case RegistrationSituationEnum.FalecidoAluno : Return "AS"
            Case RegistrationSituationEnum.PendenteDocumentacao : Return "MT"
            Case RegistrationSituationEnum.Finalizado : Return "F"
            Case RegistrationSituationEnum.ExcluidoPensionato : Return "EF"
            Case RegistrationSituationEnum.PreMatriculado : Return "M"
            Case RegistrationSituationEnum.Interrompido : Return "X"
            Case RegistrationSituationEnum.Transferido : Return "TR"

            Case RegistrationSituationEnum.FaturaEmitida,
                 RegistrationSituationEnum.PedidoImpresso,
                 RegistrationSituationEnum.PropostoAumento
                Return ""
            Case Else : Return String.Empty
        End Select
    End Function

#End Region

    Private Shared Function GetClasseProfissaoByCodigoProfissao() As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)

        Dim query As SubSonic.SqlQuery = DALMISI.DB.Select(DALMISI.Profissao_Misi.Columns.CodProf,
                                                            DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao).
                                                            From(DALMISI.Profissao_Misi.Schema).
                                                            InnerJoin(DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn, DALMISI.Profissao_Misi.Classe_IdColumn)

        For Each dr As DataRow In query.ExecuteDataSet.Tables(0).Rows
            'Cada codigo de profissão pode ter o mesmo nome de classe de profissão por isso é preciso colocar o código da profissão antes de ser códificado para não ser aceite 2 codigos distintos com o mesmo nome para classe de profissão
            dic(dr.Try(DALMISI.Profissao_Misi.Columns.CodProf, "")) = StringToCSVCell(dr.Try(DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao, ""), " -")
        Next

        Return dic
    End Function

    Private Shared Function DateToString(value As Date) As String
        If value = Date.MinValue OrElse value.Year = 1900 Then
            Return ""
        End If
        Return value.To_ddmmyyyy_ZeroPadded
    End Function

    Private Shared Function BoolToString(value As Boolean) As String
        Return If(value, "Sim", "Não")
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As MatriculaDisciplina) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As DisciplinaTurma) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, nome As String, sigla As String) As Boolean
        If tipoEnsino = TipoEnsino.CVT Then
            Return True
        Else
            Return disciplinasOficiais.Contains(String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla))
        End If
    End Function

    Private Shared Function GetDisciplinasOficiais() As List(Of String)
        Dim result As New List(Of String)

        If SubSistema.TemRegular Then
            Dim regularList As List(Of String) = (DALENSINOBASICO.DB.Select("'1#' +" & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & "+ '#' + " & DALENSINOBASICO.Disciplina.Columns.Sigla).
                From(DALENSINOBASICO.Disciplina.Schema).
                Where(DALENSINOBASICO.Disciplina.Columns.Oficial).IsEqualTo(1).ExecuteDataSet.Tables(0).ColumnAsList(Of String))

            If regularList.Any Then
                result.AddRange(regularList)
            End If

        End If

        Return result


    End Function


    Private Shared Function FormataMorada(cp4 As Integer, cp3 As Integer, morada As String) As String
        If cp4 = 0 Then Return StringToCSVCell(morada, " -")
        Return StringToCSVCell(String.Format("{0}-{1} {2}", cp4, cp3.ToString.PadLeft(3, "0"c), morada), " -")
    End Function


    'Hash Argument Functions
    '
    Private Shared Function GetHash(value As String) As String
        Using sMng = New SHA1Managed()
            ' converte a string num array de bytes
            Dim abSrc = Encoding.UTF8.GetBytes(value)
            ' faz o hash 
            Dim abDigest = sMng.ComputeHash(abSrc)
            ' transforma bytes em um string hexadecimal
            Dim sbDigest As New StringBuilder
            For n = 0 To abDigest.Length - 1
                sbDigest.Append(abDigest(n).ToString("x2"))
            Next
            Return sbDigest.ToString()
        End Using
    End Function

    Private Shared Function GetHash(value As Integer) As String
        Return GetHash(CStr(value))
    End Function

    Private Shared Function HashNacionalidades() As Dictionary(Of String, String)
        Dim valor As New Dictionary(Of String, String)

        Dim getDt = DALMISI.DB.Select(DALMISI.Nacionalidade_Misi.Columns.Sigla, DALMISI.Nacionalidade_Misi.Columns.Nacionalidade).
            From(DALMISI.Nacionalidade_Misi.Schema).ExecuteDataSet.Tables(0)

        For Each dr As DataRow In getDt.Rows
            valor(Trim(dr.Try("sigla"))) = dr.Try("Nacionalidade")
        Next

        Return valor
    End Function

    Private Shared Function GetDatatableStructure(apenasInscricoes As Boolean) As DataTable
        Dim valor As New DataTable

        'ANO LETIVO
        valor.Columns.Add("Ano Letivo")

        'IDENT
        valor.Columns.Add("HashNif")
        valor.Columns.Add("HashDoc")
        valor.Columns.Add("HashNomeNascimento")
        valor.Columns.Add("Idade 15 Set")
        valor.Columns.Add("Idade 31 Dez")
        valor.Columns.Add("Sexo")
        valor.Columns.Add("Naturalidade")
        valor.Columns.Add("Nacionalidade")
        valor.Columns.Add("Morada")
        valor.Columns.Add("Concelho de Residência")
        valor.Columns.Add("Freguesia de Residência")
        valor.Columns.Add("Tamanho Agregado Familiar")

        'ESCOLA DE ORIGEM
        valor.Columns.Add("Agrupamento")
        valor.Columns.Add("Escola")
        valor.Columns.Add("Curso")
        valor.Columns.Add("Ano")
        valor.Columns.Add("Turma")


        'SITUAÇÃO MATRICULA
        valor.Columns.Add("Ano na turma")
        valor.Columns.Add("Nível na turma")
        valor.Columns.Add("Tem Computador")
        valor.Columns.Add("Tem Internet")
        valor.Columns.Add("Escalão ASE")
        valor.Columns.Add("Escalão Abono Família")
        valor.Columns.Add("Usa Transporte Escolar")
        valor.Columns.Add("Ensino Articulado")
        valor.Columns.Add("NEE")
        valor.Columns.Add("AEC")
        valor.Columns.Add("Reduz Turma")
        valor.Columns.Add("PIEF")
        valor.Columns.Add("CEI")
        valor.Columns.Add("Currículo Alternativo")
        valor.Columns.Add("Situação")
        valor.Columns.Add("Data Situação")
        valor.Columns.Add("Averbamento")

        'DADOS PARENTESCO
        '=================
        'MAE
        valor.Columns.Add("Mãe Idade 15 Set")
        valor.Columns.Add("Mãe Idade 31 Dez")
        valor.Columns.Add("Mãe CP4-CP3 Localidade")
        valor.Columns.Add("Mãe Nacionalidade")
        valor.Columns.Add("Mãe Naturalidade")
        valor.Columns.Add("Mãe Área Profissional")
        valor.Columns.Add("Mãe Situação Emprego")
        valor.Columns.Add("Mãe Formação Académica")

        'PAI
        valor.Columns.Add("Pai Idade 15 Set")
        valor.Columns.Add("Pai Idade 31 Dez")
        valor.Columns.Add("Pai CP4-CP3 Localidade")
        valor.Columns.Add("Pai Nacionalidade")
        valor.Columns.Add("Pai Naturalidade")
        valor.Columns.Add("Pai Área Profissional")
        valor.Columns.Add("Pai Situação Emprego")
        valor.Columns.Add("Pai Formação Académica")

        'ENCARREGADO EDUCAÇÃO
        valor.Columns.Add("EE Idade 15 Set")
        valor.Columns.Add("EE Idade 31 Dez")
        valor.Columns.Add("EE Parentesco")
        valor.Columns.Add("EE CP4-CP3 Localidade")
        valor.Columns.Add("EE Nacionalidade")
        valor.Columns.Add("EE Naturalidade")
        valor.Columns.Add("EE Área Profissional")
        valor.Columns.Add("EE Situação Emprego")
        valor.Columns.Add("EE Formação Académica")

        'DISCIPLINAS
        '=================
        If Not apenasInscricoes Then
            valor.Columns.Add("Disciplina")
            valor.Columns.Add("Momento")
            valor.Columns.Add("Avaliação")

            valor.Columns.Add("Injustificadas")
            valor.Columns.Add("Justificadas")
            valor.Columns.Add("Disciplinares")
        End If

        Return valor
    End Function

#End Region

End Class
End Namespace
