' Builds student records for billing screens and API calls, and passes document printing,
' Multibanco references and pre-registration invoices on to the external billing service.
' GetDcAlunos is the bulk path. It loads every lookup once (postal codes, nationalities, health
' systems, document types, class per student through GetTurmasAlunos, and the last school year per
' student), then makes one pass over the student rows. GetDadosAlunoParaMenuFaturacao is the
' single-student path and reads each related record one by one. GetDcAlunosNIF rekeys the bulk
' result by tax number.
Imports Faturacao.ExternalServices.Domain
Imports Faturacao.ExternalServices.Multibanco
Imports Responsavel = Faturacao.Responsavel
Imports Faturacao.Services
Imports i9.Services.Responses

Imports InovarDal
Imports BriteRix

Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Enums

Imports TalroZo.API.SIGEWeb.Models
Imports TalroZo.DALDTOs


Namespace GLOBAL_
Public Class FaturacaoService

    ''' <summary>
    ''' Result returned to the billing menu. Filiacao holds father, mother and EE in that order.
    ''' TaxaEuroMetical stays 0 when the Pessoal subsystem is absent.
    ''' </summary>
    Public Class DadosAlunoMenuFaturacao
        Public Property ListaAnos As New List(Of Integer)
        Public Property Filiacao As New List(Of Responsavel)
        Public Property Aluno As DadosAluno
        Public Property TaxaEuroMetical As Double
    End Class

    ''' <summary>
    ''' Class and year summary taken from a student's most recent enrolment in the requested school
    ''' year. DataSituacao is Nothing when the database gave no situation date.
    ''' </summary>
    Private Class DadosAnoTurma
        Public Property Turma As String
        Public Property Ano As String
        Public Property AnoAbreviadoParaTurma As String
        Public Property DataSituacao As Nullable(Of DateTime)
        Public Property SituacaoAbr As String
    End Class

    ''' <summary>
    ''' Gathers one student's data by querying each source separately: identification, parents,
    ''' postal code, current enrolment and its EE, class and year names, document type, health
    ''' system and nationality. The class name, year id and last school year are read only for
    ''' EnsinoBasico or Profissional; any other aplicacao leaves the class empty, the year id 0 and
    ''' the last school year Nothing.
    ''' </summary>
    Public Shared Function GetDadosAlunoParaMenuFaturacao(anoLetivo As Integer, listaAnos As List(Of Integer), pkAluno As Integer, pkTurma As Integer, aplicacao As MilaLia.Core.Shared.AppItem) As DadosAlunoMenuFaturacao

        'Anos letivos
        If listaAnos Is Nothing Then
            ' With no list supplied, builds the school years from 1990 up to the smaller of
            ' anoLetivo and the current year. For example, anoLetivo 2023 in calendar year 2025
            ' gives 1990 to 2023. If anoLetivo is below 1990 the list stays empty.
            listaAnos = New List(Of Integer)

            For i As Integer = 1990 To Date.Now.Year
                If i > anoLetivo Then
                    Exit For
                Else
                    listaAnos.Add(i)
                End If
            Next

            ' Descending order puts the most recent year first, so 2023 comes before 2022.
            listaAnos = listaAnos.OrderByDescending(Function(x) x).ToList
        End If

        Dim _AlunoService As New AlunoService()

        'Aluno
        Dim identAluno As InovarDal.DALIDENT.IdentAluno = _AlunoService.DaDadosAlunoPeloPK(pkAluno)

        'Filiacao
        Dim filiacao As New List(Of Responsavel)
        ' Father and mother data are looked up by the student key and dereferenced directly below,
        ' so both calls must return an object.
        Dim pai As DTODadosPaiOuMae = _AlunoService.DaDadosPaiAluno(pkAluno)
        Dim mae As DTODadosPaiOuMae = _AlunoService.DaDadosMaeAluno(pkAluno)


        'Codido Postal
        Dim _UtilSrv As New UtilService()
        ' This postal code belongs to the student record only; each guardian entry below builds
        ' its own code from its own CP4 and CP3.
        Dim dadosCodigoPostal As DTOCodigoPostal = _UtilSrv.DaDadosCodigoPostal(identAluno.Id_Codigo_Postal)

        ' The postal code is joined as CP4 & "-" & CP3, so "1000" and "001" give "1000-001". The
        ' NIF fills two argument positions with the same value.
        filiacao.Add(New Responsavel(0, identAluno.Pk_IdentAluno, pai.Nome, pai.NFiscal, 0, True, "Pai", pai.Residencia, pai.Email, pai.CP4 & "-" & pai.CP3, pai.CPLocalidade, pai.Telefone, "", False, pai.NFiscal, ""))
        filiacao.Add(New Responsavel(0, identAluno.Pk_IdentAluno, mae.Nome, mae.NFiscal, 0, True, "Mãe", mae.Residencia, mae.Email, mae.CP4 & "-" & mae.CP3, mae.CPLocalidade, mae.Telefone, "", False, mae.NFiscal, ""))

        'EE
        Dim _MatriculaSrv As New MatriculaService()

        ' Finds the enrolment for the requested year. The two boolean flags come from aplicacao,
        ' so only the matching programme is searched. Its FK_Matricula is then used to find the
        ' EE.
        Dim dadosMatriculaAtual As DTOAlunoTurmaMatricula = _AlunoService.DaDadosMatriculaAlunoNosProgramas(identAluno.Pk_IdentAluno, anoLetivo, aplicacao = MilaLia.Core.Shared.AppItem.EnsinoBasico, False, aplicacao = MilaLia.Core.Shared.AppItem.Profissional, New List(Of Integer))
        Dim EE As DTOEncEducacao = _MatriculaSrv.DaDadosEncarregadoEducacaoPelaMatricula(dadosMatriculaAtual.FK_Matricula, aplicacao)
        ' The EE goes in third, after father and mother, using the same argument layout as the
        ' parent entries.
        filiacao.Add(New Responsavel(0, identAluno.Pk_IdentAluno, EE.Nome, EE.Nif, 0, True, "EE", EE.Residencia, EE.Email, EE.CP4 & "-" & EE.CP3, EE.Localidade, EE.Telefone, "", False, EE.Nif, ""))

        'Ano
        Dim _FkAno As Integer = 0
        ' These defaults survive when aplicacao is neither EnsinoBasico nor Profissional.
        Dim _NomeAno As String = ""
        Dim _NomeAnoAbrev As String = ""
        Dim _NomeTurma As String = ""
        Dim _ultimoAnoLetivoMatricula As Integer?

        ' The class and year come from different DAL layers depending on the application, because
        ' each keeps its own Turma table.
        If aplicacao = MilaLia.Core.Shared.AppItem.EnsinoBasico Then
            Dim turmaReg As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            _NomeTurma = turmaReg.Designacao
            _FkAno = turmaReg.Fk_Ano
            ' GetUltimoAnoLetivoMatriculaREG returns 0 rather than Nothing when nothing matches,
            ' so this path can store 0 where the bulk path stores Nothing.
            _ultimoAnoLetivoMatricula = GetUltimoAnoLetivoMatriculaREG(pkAluno)
        ElseIf aplicacao = MilaLia.Core.Shared.AppItem.Profissional Then
            Dim turmaProf As New BriteRix.DAL.Turma(pkTurma)
            _NomeTurma = (New BriteRix.DAL.Turma(pkTurma)).Designacao
            _FkAno = turmaProf.Fk_Ano
            _ultimoAnoLetivoMatricula = GetUltimoAnoLetivoMatriculaPROF(pkAluno)
        End If

        ' The year name is loaded even when _FkAno stayed 0.
        Dim _novoAno As New InovarDal.DALIDENT.NomeAnoEscolar(_FkAno)
        _NomeAno = _novoAno.Designacao
        _NomeAnoAbrev = _novoAno.NomeAbreviadoParaTurma

        'Tipo de Identificação
        Dim _tipoIdent As String = _UtilSrv.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, True)

        'Serviço Social
        Dim _ServicoSaude As String = (New InovarDal.DALMISI.SistemaSaude(identAluno.Id_Servico_Social)).Nome

        'Nacionalidade
        Dim _nacionalidade As String = (New InovarDal.DALMISI.Nacionalidade_Misi(identAluno.Id_Nacionalidade)).Nacionalidade

        ' The NIF is passed twice and the email argument is an empty string. The postal code uses
        ' the same "CP4-CP3" format as the guardians.
        Dim aluno As New DadosAluno(pkAluno, identAluno.Nome, identAluno.Residencia, dadosCodigoPostal.Localidade, dadosCodigoPostal.CP4 & "-" & dadosCodigoPostal.CP3, "", identAluno.NFiscal,
                                    identAluno.NumeroProcesso, _NomeTurma, _NomeAno, _NomeAnoAbrev, identAluno.Observ, _tipoIdent, identAluno.Sexo, identAluno.SubsidioNumero, identAluno.Nascimento,
                                    identAluno.OutroDocIdent, _ServicoSaude, _nacionalidade, anoLetivo, identAluno.NFiscal)

        ' Set after construction, because the constructor call above does not include it.
        aluno.UltimoAnoLetivoMatricula = _ultimoAnoLetivoMatricula

        'RETORNO
        '---------------------------------------------------------------
        Dim _response As New DadosAlunoMenuFaturacao
        _response.ListaAnos = listaAnos
        _response.Aluno = aluno
        _response.Filiacao = filiacao

        ' Stays 0.0 unless the Pessoal subsystem is present.
        Dim _taxaEurMt As Double = 0.0
        'Taxa de Câmbio Metical <-> Euro
        If SubSistema.TemPessoal Then
            Dim _srvVencimento As New Pessoal.VencimentoMultiMoedaService()
            ' Reads the exchange rate for the current calendar month and year, taken from Now at
            ' call time, with 1 as the first argument.
            _taxaEurMt = _srvVencimento.GetTaxaCambioMultiMoeda(1, Now.Year, Now.Month)
        End If

        _response.TaxaEuroMetical = _taxaEurMt

        Return _response

    End Function

    ''' <summary>
    ''' Returns a dictionary keyed by Pk_IdentAluno with one DadosAluno for every row in the
    ''' identification table, not only students enrolled in AnoLetivo. Students with no enrolment
    ''' that year keep empty class, year and situation fields. Every lookup is loaded into a
    ''' dictionary before the loop, so the per-row work needs no further queries.
    ''' </summary>
    Public Function GetDcAlunos(AnoLetivo As Int32, temProfissional As Boolean) As Dictionary(Of Int32, DadosAluno)

        Dim dcAnos As Dictionary(Of Int32, InovarDal.DALIDENT.NomeAnoEscolar) = _
            InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.NomeAnoEscolar.Schema).ExecuteAsCollection(Of InovarDal.DALIDENT.NomeAnoEscolarCollection)().ToDictionary(Function(k) k.Pk_NomeAnoEscolar)

        'Dicionário das matrículas do ano letivo por aplicação
        Dim dcPkAppAlunos As Dictionary(Of AppItem, List(Of Integer)) = AlunoService.GetPKAlunosByApp(temProfissional, AnoLetivo)

        ' The map is keyed by student id and built from the application-to-ids map above.
        Dim dcTurmasAlunos As Dictionary(Of Integer, DadosAnoTurma) = GetTurmasAlunos(dcPkAppAlunos, AnoLetivo)

        'Dicionário de dados dos alunos 
        Dim qAlunos As String = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.IdentAluno.Schema).BuildSqlStatement()

        ' Reads the whole IdentAluno table from the REG database with no filter.
        Dim dtAlunos As DataTable = SQL.Q(BdItem.REG, qAlunos, SQL.EmptyParam)

        ' Starts with a single -1 so the list passed to DevDcCodigosPostais is never empty and its
        ' IN clause always has at least one value.
        Dim ListaIdsCodigosPostal As New List(Of Integer)({-1})
        If dtAlunos.Rows.Count > 0 Then
            ' Collects the distinct postal code ids so each code is fetched once, however many
            ' students share it.
            ListaIdsCodigosPostal =
                dtAlunos.Select.Distinct("ID_Codigo_Postal").ToList()
        End If

        ' The postal code lookups are keyed by the ids collected above.
        Dim dcCps As Dictionary(Of Integer, DTOCodigoPostal) = DevDcCodigosPostais(ListaIdsCodigosPostal)
        Dim util As New UtilService

        ' Nationality and health system names are keyed by id. An id missing from these
        ' dictionaries becomes an empty string in the loop.
        Dim dcNacionalidades As Dictionary(Of Integer, String) = util.Get_Nacionalidade
        Dim dcServicoSaude As Dictionary(Of Int32, String) = util.Get_SistemaSaude
        Dim dcTipoDocumentos As New Dictionary(Of Int32, String)
        ' Document type names come from the enum rather than a table: each value becomes an Int32
        ' key with its GetDescription text.
        For Each valor As TipoIdentificacaoAbreviadoEnum In System.Enum.GetValues(GetType(TipoIdentificacaoAbreviadoEnum))
            dcTipoDocumentos.Add(valor, valor.GetDescription)
        Next

        ' The REG map is always loaded. The PROF map stays empty unless temProfissional, so its
        ' ElseIf below can then never match.
        Dim dcIdAlunoUltimoAnoLetivoREG As Dictionary(Of Integer, Integer) = GetDictIdAlunoUltimoAnoLetivoMatriculaREG()
        Dim dcIdAlunoUltimoAnoLetivoPROF As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        If temProfissional Then
            dcIdAlunoUltimoAnoLetivoPROF = GetDictIdAlunoUltimoAnoLetivoMatriculaPROF()
        End If

        Dim retorno As New Dictionary(Of Integer, DadosAluno)
        For Each Linha As DataRow In dtAlunos.Rows
            Dim idAluno As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)
            ' Rows whose key is missing or 0 are skipped, so 0 never appears as a key.
            If idAluno = 0 Then Continue For

            Dim nome As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Nome, "")
            Dim residencia As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Residencia, "")
            Dim idCP As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.Id_Codigo_Postal, 0)
            Dim pai As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Pai, "")
            Dim mae As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Mae, "")
            ' A student whose postal code id is not in dcCps keeps empty localidade and cp.
            Dim dadosCP As DTOCodigoPostal = dcCps.Try(idCP, Nothing)
            Dim localidade As String = ""
            Dim cp As String = ""
            If dadosCP IsNot Nothing Then
                localidade = dadosCP.Localidade
                cp = dadosCP.CP4 & "-" & dadosCP.CP3
            End If

            Dim nFiscal As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.NFiscal, "")
            Dim numeroProcesso As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)

            Dim turma As String = ""
            Dim ano As String = ""
            Dim anoAbrev As String = ""
            Dim situacaoAbrv As String = ""
            ' Students without an enrolment in AnoLetivo are absent from dcTurmasAlunos and keep
            ' the empty defaults.
            Dim dadosTurma As DadosAnoTurma = dcTurmasAlunos.Try(idAluno, Nothing)
            Dim dataSituacao As DateTime? = Nothing
            If dadosTurma IsNot Nothing Then
                turma = dadosTurma.Turma
                ano = dadosTurma.Ano
                anoAbrev = dadosTurma.AnoAbreviadoParaTurma
                situacaoAbrv = dadosTurma.SituacaoAbr
                dataSituacao = dadosTurma.DataSituacao
            End If

            Dim ultimoAnoLetivoMatricula As Integer? = Nothing
            ' The REG year takes precedence. A student with REG 2021 and PROF 2023 gets 2021, and
            ' PROF is used only when REG has no entry. With neither, the value stays Nothing.
            If dcIdAlunoUltimoAnoLetivoREG.ContainsKey(idAluno) Then
                ultimoAnoLetivoMatricula = dcIdAlunoUltimoAnoLetivoREG(idAluno)
            ElseIf dcIdAlunoUltimoAnoLetivoPROF.ContainsKey(idAluno) Then
                ultimoAnoLetivoMatricula = dcIdAlunoUltimoAnoLetivoPROF(idAluno)
            End If

            Dim idNacionalidade As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade, 0)
            Dim idTipoDocIdent As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, 0)
            Dim observ As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Observ, "")
            Dim outroDocIdent As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.OutroDocIdent, "")
            Dim idServicoSocial As Integer = Linha.Try(InovarDal.DALIDENT.IdentAluno.Columns.Id_Servico_Social, 0)
            Dim sexo As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.Sexo, "")
            Dim subsidioNumero As String = Linha.Try(Of String)(InovarDal.DALIDENT.IdentAluno.Columns.SubsidioNumero, "")
            ' A missing birth date becomes DateTime.MinValue rather than Nothing.
            Dim nascimento As DateTime = Linha.Try(Of Date)(InovarDal.DALIDENT.IdentAluno.Columns.Nascimento, DateTime.MinValue)

            ' Unknown or 0 ids resolve to empty strings instead of throwing on the dictionary
            ' lookup.
            Dim nacionalidade As String = If(dcNacionalidades.ContainsKey(idNacionalidade),
                                             dcNacionalidades(idNacionalidade), "")

            Dim tipoDocIdent As String = If(dcTipoDocumentos.ContainsKey(idTipoDocIdent),
                                            dcTipoDocumentos(idTipoDocIdent), "")

            Dim servicoSocial As String = If(dcServicoSaude.ContainsKey(idServicoSocial),
                                             dcServicoSaude(idServicoSocial), "")

            'CRIAMS O ALUNO
            Dim aluno As New DadosAluno(idAluno, nome, residencia, localidade, cp, "",
                                        nFiscal, numeroProcesso, turma, ano,
                                        anoAbrev, observ, tipoDocIdent, sexo, subsidioNumero,
                                        nascimento, outroDocIdent, servicoSocial,
                                        nacionalidade, AnoLetivo, nFiscal)
            ' Pai and Mae here are the name columns of the student row, not the full guardian
            ' records used by the single-student path.
            aluno.Mae = mae
            aluno.Pai = pai
            aluno.DataSituacao = dataSituacao
            aluno.SituacaoAbr = situacaoAbrv
            aluno.UltimoAnoLetivoMatricula = ultimoAnoLetivoMatricula

            'ADCIONAMOS AO RESULTADO
            retorno.Add(idAluno, aluno)

        Next

        Return retorno

    End Function

    ''' <summary>
    ''' Rekeys the GetDcAlunos result by Nif.ToString. Students sharing a NIF, including several
    ''' with an empty NIF, collapse into one key, and the one enumerated last is kept.
    ''' </summary>
    Public Function GetDcAlunosNIF(AnoLetivo As Int32, temProfissional As Boolean) As Dictionary(Of String, DadosAluno)

        Dim retorno As New Dictionary(Of String, DadosAluno)
        Dim dcAlunosPkStr As Dictionary(Of Int32, DadosAluno) = GetDcAlunos(AnoLetivo, temProfissional)
        For Each KVPAluno As KeyValuePair(Of Int32, DadosAluno) In dcAlunosPkStr
            ' The indexer assignment overwrites an existing key instead of throwing, as Add would,
            ' on duplicate NIFs.
            retorno(KVPAluno.Value.Nif.ToString) = KVPAluno.Value
        Next

        Return retorno

    End Function

    ''' <summary>
    ''' Loads the postal codes whose Id is in the given list from the MISI database, keyed by Id.
    ''' The list is formatted by UtilService.BuildIN, and callers keep it non-empty. Rows with Id 0
    ''' are skipped.
    ''' </summary>
    Public Function DevDcCodigosPostais(ListaIdsCodigosPostal As List(Of Integer)) As Dictionary(Of Integer, DTOCodigoPostal)

        Dim query As String = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.T_Codigos_Postai.Schema).BuildSqlStatement

        query &= " WHERE " & InovarDal.DALMISI.T_Codigos_Postai.Columns.Id & " IN " & UtilService.BuildIN(ListaIdsCodigosPostal, "")


        Dim dt As DataTable = SQL.Q(BdItem.MISI, query, SQL.EmptyParam)

        Dim retorno As New Dictionary(Of Integer, DTOCodigoPostal)
        For Each linha As DataRow In dt.Rows
            Dim CP_pk As Integer = linha.Try(InovarDal.DALMISI.T_Codigos_Postai.Columns.Id, 0)
            Dim CP3 As String = linha.Try(Of String)(InovarDal.DALMISI.T_Codigos_Postai.Columns.CP3, "")
            ' The four-digit part is read from the Codigo column. The DTO takes its arguments as
            ' CP3, CP4, Localidade.
            Dim CP4 As String = linha.Try(Of String)(InovarDal.DALMISI.T_Codigos_Postai.Columns.Codigo, "")
            Dim Localidade As String = linha.Try(Of String)(InovarDal.DALMISI.T_Codigos_Postai.Columns.Localidade, "")
            ' The check comes after reading the columns, so rows with a missing Id are simply
            ' dropped.
            If CP_pk = 0 Then Continue For
            Dim CodigoPostal As New DTOCodigoPostal(CP3, CP4, Localidade)
            retorno.Add(CP_pk, CodigoPostal)
        Next

        Return retorno

    End Function

    ''' <summary>
    ''' Merges the enrolments of anoLetivo from both applications into one table, then keeps for
    ''' each student only the row with the latest DataMatricula. That row supplies class, year
    ''' names, situation abbreviation and situation date.
    ''' </summary>
    Private Shared Function GetTurmasAlunos(idsAlunos As Dictionary(Of AppItem, List(Of Integer)), anoLetivo As Integer) As Dictionary(Of Integer, DadosAnoTurma)
        Dim retorno As New Dictionary(Of Integer, DadosAnoTurma)

        Dim tbMatriculas As New DataTable
        Dim UtilService As New UtilService
        Dim dictSituacaoAbreviatura As Dictionary(Of Integer, String)
        Dim dictAnos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)

        ' Runs only when the map has EnsinoBasico ids and the list is not empty.
        If idsAlunos.ContainsKey(AppItem.EnsinoBasico) AndAlso idsAlunos(AppItem.EnsinoBasico).Any Then
            Dim lista As List(Of Integer) = idsAlunos(AppItem.EnsinoBasico)

            ' The ids are split by GetSplittedList with 2000 as its size argument, and each
            ' sublist becomes the IN list of its own query.
            Dim listaListas As List(Of List(Of Integer)) = UtilService.GetSplittedList(lista, 2000)
            For Each item As List(Of Integer) In listaListas
                ' Every column is aliased to the same names used by the Profissional query
                ' (FK_Aluno, FK_Ano, DataMatricula, Designacao, Aplicacao, FkSit, DataSit), so
                ' Merge stacks both result sets into shared columns. Aplicacao is a constant tag
                ' for the source.
                Dim tbMatReg As DataTable =
                    DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " FK_Aluno",
                           DALENSINOBASICO.Turma.Columns.Fk_Ano & " FK_Ano",
                           DALENSINOBASICO.Matricula.Columns.DataMatricula & " DataMatricula",
                           DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                           " 2 as Aplicacao",
                           DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " FkSit",
                           DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSit"
                           ).From(DALENSINOBASICO.Matricula.Schema
                           ).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn
                           ).Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(item
                           ).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo
                           ).ExecuteDataSet.Tables(0)
                ' Merging into the empty table adopts the incoming schema on the first pass, and
                ' later chunks append rows.
                tbMatriculas.Merge(tbMatReg)
            Next
        End If

        ' The Profissional query also requires SubSistema.TemProfissional(False), in addition to
        ' ids being present.
        If SubSistema.TemProfissional(False) AndAlso idsAlunos.ContainsKey(AppItem.Profissional) AndAlso idsAlunos(AppItem.Profissional).Any Then
            Dim lista As List(Of Integer) = idsAlunos(AppItem.Profissional)

            Dim listaListas As List(Of List(Of Integer)) = UtilService.GetSplittedList(lista, 2000)
            For Each item As List(Of Integer) In listaListas
                ' A grouped query: every column except DataMatricula is grouped, and DataMatricula
                ' takes its Max, so each group yields its latest date. The constant Aplicacao goes
                ' through a Max aggregate so it fits the grouped select. Only lines with situation
                ' 1 are included, joined through OfertaTurno, OfertaCurricular, LinhaMatricula and
                ' Matricula to Turma.
                Dim tbMatProf As DataTable =
                    DAL.DB.Select(DAL.Matricula.Fk_AlunoColumn.Group("FK_Aluno"),
                           DAL.Turma.Fk_AnoColumn.Group("FK_Ano"),
                           DAL.Matricula.DataMatriculaColumn.Max("DataMatricula"),
                           DAL.Turma.DesignacaoColumn.Group("Designacao"),
                           New SubSonic.Aggregate("1", "Aplicacao", SubSonic.AggregateFunction.Max),
                           DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.Group("FkSit"),
                           DAL.LinhaMatricula.DataSituacaoColumn.Group("DataSit")
                           ).From(DAL.OfertaTurno.Schema
                           ).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn
                           ).InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn
                           ).InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn
                           ).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn
                           ).Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo
                           ).And(DAL.Matricula.Columns.Fk_Aluno).In(item
                           ).And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1
                           ).ExecuteDataSet.Tables(0)

                tbMatriculas.Merge(tbMatProf)
            Next
        End If

        ' Returns early with an empty map so no lookup tables are loaded when there are no
        ' enrolments.
        If tbMatriculas.Rows.Count = 0 Then Return retorno

        dictSituacaoAbreviatura = DaDicSituacaoAbreviatura()
        ' Year names are fetched only for the distinct FK_Ano values present in the merged rows.
        dictAnos = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(tbMatriculas.Distinct("FK_Ano"))

        ' Grouping by student id spans both applications. A student enrolled in both gets one
        ' entry, from whichever row has the later DataMatricula.
        For Each grupo In tbMatriculas.AsEnumerable().GroupBy(Function(r) r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0))

            ' Null enrolment dates become MinValue and sort last. OrderByDescending keeps equal
            ' dates in table order, so on a tie the row merged first wins.
            Dim matriculaMaisRecente As DataRow = grupo.OrderByDescending(Function(r) r.Try(Of DateTime)(DALENSINOBASICO.Matricula.Columns.DataMatricula, DateTime.MinValue)).First()
            Dim idAno As Integer = matriculaMaisRecente.Try("FK_Ano", 0)
            Dim idAluno As Integer = matriculaMaisRecente.Try("FK_Aluno", 0)
            Dim aplicacao As AppItem = matriculaMaisRecente.Try(Of AppItem)("Aplicacao", AppItem.EnsinoBasico)

            Dim anoDesignacao As String = ""
            Dim turma As String = ""
            Dim anoAB As String = ""
            If dictAnos.ContainsKey(idAno) Then
                anoDesignacao = dictAnos(idAno).Designacao
                anoAB = dictAnos(idAno).NomeAbreviadoParaTurma
            End If

            ' A situation id without an abbreviation resolves to an empty string.
            Dim idSituacaoMatricula As Integer = matriculaMaisRecente.Try("FkSit", 0)
            Dim dataSituacao As DateTime = matriculaMaisRecente.Try(Of DateTime)("DataSit", DateTime.MinValue)
            Dim abrSituacao As String = If(dictSituacaoAbreviatura.ContainsKey(idSituacaoMatricula),
                                        DaDicSituacaoAbreviatura()(idSituacaoMatricula), "")

            ' A MinValue situation date, meaning none was stored, is turned back into Nothing, so
            ' callers can test with HasValue.
            retorno(idAluno) = New DadosAnoTurma() With {
                .Turma = matriculaMaisRecente.Try("Designacao"),
                .Ano = anoDesignacao,
                .AnoAbreviadoParaTurma = anoAB,
                .SituacaoAbr = abrSituacao,
                .DataSituacao = If(DateTime.Compare(dataSituacao, DateTime.MinValue) = 0, CType(Nothing, DateTime?), dataSituacao)
            }
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Maps each matriculation situation id to its abbreviation from the MISI table. The indexer
    ''' assignment means a repeated id keeps the last abbreviation read.
    ''' </summary>
    Public Shared Function DaDicSituacaoAbreviatura() As Dictionary(Of Integer, String)
        'Dicionário  id - abreviatura
        Dim retorno As New Dictionary(Of Integer, String)

        Dim dtSits As DataTable = DALMISI.DB.Select(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula, DALMISI.SituacaoMatricula.Columns.Abreviatura
                                            ).From(DALMISI.SituacaoMatricula.Schema
                                            ).ExecuteDataSet.Tables(0)

        For Each Linha As DataRow In dtSits.Rows
            Dim idSit As Integer = Linha.Try(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula, 0)
            Dim abrSit As String = Linha.Try(Of String)(DALMISI.SituacaoMatricula.Columns.Abreviatura, "")
            retorno(idSit) = abrSit
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Returns the highest AnoLectivo among the classes of this student's EnsinoBasico enrolments
    ''' in situation 1 or 6. If nothing matches, the result is 0, whether there is no row or the
    ''' aggregate is null, through the Try default.
    ''' </summary>
    Public Shared Function GetUltimoAnoLetivoMatriculaREG(idAluno As Integer) As Integer
        Dim retorno As New Dictionary(Of Integer, Integer)

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName, "AnoLetivo", SubSonic.AggregateFunction.Max)
                        ).From(DALENSINOBASICO.Matricula.Schema
                        ).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn
                        ).Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno
                        ).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6
                        ).ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return dt.Rows(0).Try("AnoLetivo", 0)
        End If

    End Function

    ''' <summary>
    ''' The Profissional version of the lookup above, reaching Turma through OfertaTurno,
    ''' OfertaCurricular, LinhaMatricula and Matricula. The situation filter applies to the
    ''' matriculation line, and 0 is returned when nothing matches.
    ''' </summary>
    Public Shared Function GetUltimoAnoLetivoMatriculaPROF(idAluno As Integer) As Integer
        Dim retorno As New Dictionary(Of Integer, Integer)

        Dim dt As DataTable = DAL.DB.Select(New SubSonic.Aggregate(DAL.Turma.AnoLectivoColumn.QualifiedName, "AnoLetivo", SubSonic.AggregateFunction.Max)
                        ).From(DAL.OfertaTurno.Schema
                        ).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn
                        ).InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn
                        ).InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn
                        ).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn
                        ).Where(DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno
                        ).And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 6
                        ).ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return dt.Rows(0).Try("AnoLetivo", 0)
        End If

    End Function

    ''' <summary>
    ''' Builds a map of student id to highest AnoLectivo in one grouped query over EnsinoBasico
    ''' enrolments in situation 1 or 6, so GetDcAlunos avoids a query per student.
    ''' </summary>
    Public Shared Function GetDictIdAlunoUltimoAnoLetivoMatriculaREG() As Dictionary(Of Integer, Integer)
        Dim dcRetorno As New Dictionary(Of Integer, Integer)

        Dim dtAlunoAnoLetivo As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Fk_AlunoColumn.Group("Fk_Aluno"),
                                                      New SubSonic.Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName, "AnoLetivo", SubSonic.AggregateFunction.Max)
                                                      ).From(DALENSINOBASICO.Matricula.Schema
                                                      ).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn
                                                      ).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6
                                                      ).ExecuteDataSet.Tables(0)

        For Each Linha As DataRow In dtAlunoAnoLetivo.Rows
            Dim idAluno As Integer = Linha.Try("Fk_Aluno", 0)
            Dim ultimoAnoLetivoMatricula As Integer = Linha.Try("AnoLetivo", 0)
            ' The indexer assignment means that if a student id appears more than once, the last
            ' row read wins.
            dcRetorno(idAluno) = ultimoAnoLetivoMatricula
        Next
        Return dcRetorno

    End Function

    ''' <summary>
    ''' The Profissional version of the map above, grouped by FK_Aluno over the same join chain used
    ''' by GetUltimoAnoLetivoMatriculaPROF.
    ''' </summary>
    Public Shared Function GetDictIdAlunoUltimoAnoLetivoMatriculaPROF() As Dictionary(Of Integer, Integer)
        Dim dcRetorno As New Dictionary(Of Integer, Integer)

        Dim dtAlunoAnoLetivo As DataTable = DAL.DB.Select(DAL.Matricula.Fk_AlunoColumn.Group("FK_Aluno"),
                                                          New SubSonic.Aggregate(DAL.Turma.AnoLectivoColumn.QualifiedName, "AnoLetivo", SubSonic.AggregateFunction.Max)
                                                          ).From(DAL.OfertaTurno.Schema
                                                          ).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn
                                                          ).InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn
                                                          ).InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn
                                                          ).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn
                                                          ).And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 6
                                                          ).ExecuteDataSet.Tables(0)

        ' The column read here is "Fk_Aluno" while the query names it "FK_Aluno"; DataRow column
        ' lookup by name ignores case when no exact match exists.
        For Each Linha As DataRow In dtAlunoAnoLetivo.Rows
            Dim idAluno As Integer = Linha.Try("Fk_Aluno", 0)
            Dim ultimoAnoLetivoMatricula As Integer = Linha.Try("AnoLetivo", 0)
            dcRetorno(idAluno) = ultimoAnoLetivoMatricula
        Next
        Return dcRetorno

    End Function

    ''' <summary>
    ''' Returns the bytes produced by the external billing service for document id, printed from the
    ''' REG database.
    ''' </summary>
    Public Function GetDocumento(id As String) As Byte()
        Dim _FaturacaoService As New Faturacao.Services.FaturacaoService()
        Return _FaturacaoService.ImprimirDocumento(SQL.GetBdName(BdItem.REG), id)
    End Function

    ''' <summary>
    ''' Devolve os dados de uma referência multibanco para pagamentos de candidaturas
    ''' </summary>
    ''' <param name="id">ID da pretensao</param>
    ''' <param name="valor">Valor da referência</param>
    Public Function GetPedidoReferencia(id As Integer, valor As Decimal) As Result(Of ApiRefMBResposta)

        ' Starts as a failure with an empty message. Only a reply that carries data turns it into
        ' success.
        Dim result As New Result(Of ApiRefMBResposta) With {
                    .Message = "",
                    .Ok = False,
                    .Value = Nothing
                }

        'Devolver resultados
        Dim servicoFatura As New Faturacao.Services.FaturacaoService()
        ' The reference is requested for the current calendar year, with the candidature id, the
        ' amount and an empty final argument.
        Dim pedido As APIResponse(Of GenericMBConfig) = _
            servicoFatura.GeraRefenciaMB_PreInscricao(DateTime.Today.Year, valor, id, "")

        ' An unsuccessful reply returns its message with Ok still False.
        If Not pedido.Success Then
            result.Message = pedido.Message
            Return result
        End If

        ' A successful reply with no Dados still returns Ok False, with an empty message.
        If pedido.Dados IsNot Nothing Then
            ' Entidade, Referencia and the value of the nullable Valor are copied into the API
            ' response shape.
            Dim resposta As New ApiRefMBResposta With {
                .Entidade = pedido.Dados.Entidade,
                .Referencia = pedido.Dados.Referencia,
                .Valor = pedido.Dados.Valor.Value
            }
            result.Ok = True
            result.Value = resposta
        End If

        Return result

    End Function

    ''' <summary>
    ''' Builds a candidate from the request fields and asks the external service for a
    ''' pre-registration invoice in the REG database. On success it returns the new document id.
    ''' </summary>
    Public Function PreInscricaoFaturar(dados As ApiFaturarDados) As Result(Of TalroZo.API.SIGEWeb.Models.ApiFaturarResposta)

        'Criar pré-inscrição e fatura dos mesmos dados
        Dim result As Result(Of TalroZo.API.SIGEWeb.Models.ApiFaturarResposta) = _
            New Result(Of TalroZo.API.SIGEWeb.Models.ApiFaturarResposta) With {
                .Ok = False,
                .Message = ""
            }

        ' The Faturacao.Services class is used here under its full name, because this class shares
        ' the name FaturacaoService.
        Dim svcFatura As New Faturacao.Services.FaturacaoService()
        'Criamos o candidato
        Dim candidato As New CandidaturasDadosFaturar(dados.Id, dados.Nome, dados.Nif,
                                                      dados.Morada, dados.CodigoPostal,
                                                      dados.Localidade, dados.Email)

        'Criamos o documento de pagamento
        Dim docResp As APIResponse(Of Documento) =
                    svcFatura.FaturarPreInscricao(SQL.GetBdName(BdItem.REG),
                                                  dados.Valor,
                                                  candidato)

        ' Success is decided by whether Dados is present, not by a status flag. A reply without a
        ' document returns its message with Ok False.
        If docResp.Dados Is Nothing Then
            result.Message = docResp.Message
            Return result
        End If

        'criamos o objeto que queremos devolver
        Dim fatura As New TalroZo.API.SIGEWeb.Models.ApiFaturarResposta With {
            .IdDocumento = docResp.Dados.IDdoc
        }

        ' Only the document id is returned. The fixed message replaces whatever message the
        ' service sent.
        result.Message = "Documento criado com sucesso"
        result.Ok = True
        result.Value = fatura

        Return result
    End Function

End Class
End Namespace
