Option Strict On
Option Explicit On

Namespace Sige3ws36

    ''' <summary>
    ''' The WCF client of the SIGE3 3.6 service: each operation of SIGE3WebServiceSoap goes
    ''' through the channel to the endpoint. The parameterless constructor takes the endpoint
    ''' of the contract from the program's config; callers then set Endpoint.Address to the
    ''' school's url.
    ''' </summary>
    Partial Public Class SIGE3WebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of SIGE3WebServiceSoap)
        Implements SIGE3WebServiceSoap

        ''' <summary>
        ''' The parameterless constructor has ClientBase read the client endpoint for the
        ''' SIGE3WebServiceSoap contract from the application's configuration. If the config has no
        ''' endpoint for that contract, or more than one, construction throws
        ''' InvalidOperationException. Endpoint.Address must be changed before the first operation
        ''' is called. The first use of Channel opens the channel with whatever address is in place
        ''' at that moment, and later changes to the address do not reach a channel that is already
        ''' open.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub




        ''' <summary>
        ''' Each method below follows one pattern: it hands its arguments unchanged to
        ''' MyBase.Channel, the proxy ClientBase builds for the contract, and returns the service's
        ''' reply as it is. Serialization, transport and error replies are all handled inside WCF.
        ''' The class adds no checks, caching or retries, and an error from the service reaches the
        ''' caller as an exception.
        ''' </summary>
        Public Function GetAllDisciplinaWithExternalID() As WSDisciplina() Implements SIGE3WebServiceSoap.GetAllDisciplinaWithExternalID
            Return MyBase.Channel.GetAllDisciplinaWithExternalID()
        End Function
        ''' <summary>
        ''' Arrays come back exactly as the XmlSerializer builds them from the reply. This wrapper
        ''' does not turn a missing array into an empty one, so a caller that loops over the result
        ''' should allow for Nothing.
        ''' </summary>
        Public Function GetAllDisciplinaWithoutExternalID() As WSDisciplina() Implements SIGE3WebServiceSoap.GetAllDisciplinaWithoutExternalID
            Return MyBase.Channel.GetAllDisciplinaWithoutExternalID()
        End Function
        ''' <summary>
        ''' Takes no argument and returns only a Boolean. The caller learns success or failure but
        ''' not which records were affected, and a transport or service error arrives as an
        ''' exception, not as False.
        ''' </summary>
        Public Function PassarTodasParaSemTurma() As Boolean Implements SIGE3WebServiceSoap.PassarTodasParaSemTurma
            Return MyBase.Channel.PassarTodasParaSemTurma()
        End Function
        ''' <summary>
        ''' The whole WSUtilizador is serialized into the request, including Tipo and AnolectivoID
        ''' at element orders 45 and 46. Because AnolectivoID is marked IsNullable, a Nothing value
        ''' is sent as a nil element rather than left out. Unlike SalvarUtilzador further down,
        ''' there is no Novo flag.
        ''' </summary>
        Public Function SalvarUtilzador2(ByVal utilizador As WSUtilizador) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilzador2
            Return MyBase.Channel.SalvarUtilzador2(utilizador)
        End Function
        ''' <summary>
        ''' Same shape as SalvarUtilzador2: one WSUtilizador in, one ResultOfInt64 out. The reply is
        ''' returned unopened, so checking it is left entirely to the caller.
        ''' </summary>
        Public Function SalvarUtilzadorByExternID(ByVal utilizador As WSUtilizador) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilzadorByExternID
            Return MyBase.Channel.SalvarUtilzadorByExternID(utilizador)
        End Function
        ''' <summary>
        ''' The escalao listings come in a WithExternalID and a WithoutExternalID pair. Each member
        ''' of the pair is a separate service operation, so calling both costs two round trips.
        ''' </summary>
        Public Function GetAllEscalaoWithExternalID() As WSEscalao() Implements SIGE3WebServiceSoap.GetAllEscalaoWithExternalID
            Return MyBase.Channel.GetAllEscalaoWithExternalID()
        End Function
        Public Function GetAllEscalaoWithoutExternalID() As WSEscalao() Implements SIGE3WebServiceSoap.GetAllEscalaoWithoutExternalID
            Return MyBase.Channel.GetAllEscalaoWithoutExternalID()
        End Function
        ''' <summary>
        ''' Turma listings follow the same pair pattern. Any merging or comparison of the two arrays
        ''' must be done by the caller.
        ''' </summary>
        Public Function GetAllTurmaWithExternalID() As WSTurma() Implements SIGE3WebServiceSoap.GetAllTurmaWithExternalID
            Return MyBase.Channel.GetAllTurmaWithExternalID()
        End Function
        Public Function GetAllTurmaWithoutExternalID() As WSTurma() Implements SIGE3WebServiceSoap.GetAllTurmaWithoutExternalID
            Return MyBase.Channel.GetAllTurmaWithoutExternalID()
        End Function
        ''' <summary>
        ''' Returns full WSUtilizador objects in one reply, so a large list is bounded by the
        ''' binding's MaxReceivedMessageSize from config, which defaults to 65,536 bytes. A reply
        ''' over that limit ends in a CommunicationException instead of a partial array.
        ''' </summary>
        Public Function GetAllUtilizadorWithExternalID() As WSUtilizador() Implements SIGE3WebServiceSoap.GetAllUtilizadorWithExternalID
            Return MyBase.Channel.GetAllUtilizadorWithExternalID()
        End Function
        Public Function GetAllUtilizadorWithoutExternalID() As WSUtilizador() Implements SIGE3WebServiceSoap.GetAllUtilizadorWithoutExternalID
            Return MyBase.Channel.GetAllUtilizadorWithoutExternalID()
        End Function
        ''' <summary>
        ''' Group listings, again as a WithExternalID and WithoutExternalID pair of separate
        ''' operations.
        ''' </summary>
        Public Function GetAllUtilizadorGrupoWithExternalID() As WSUtilizadorGrupo() Implements SIGE3WebServiceSoap.GetAllUtilizadorGrupoWithExternalID
            Return MyBase.Channel.GetAllUtilizadorGrupoWithExternalID()
        End Function
        Public Function GetAllUtilizadorGrupoWithoutExternalID() As WSUtilizadorGrupo() Implements SIGE3WebServiceSoap.GetAllUtilizadorGrupoWithoutExternalID
            Return MyBase.Channel.GetAllUtilizadorGrupoWithoutExternalID()
        End Function
        ''' <summary>
        ''' Schedule listings in the same pair pattern; each returns a WSHorario array.
        ''' </summary>
        Public Function GetAllHorarioWithExternalID() As WSHorario() Implements SIGE3WebServiceSoap.GetAllHorarioWithExternalID
            Return MyBase.Channel.GetAllHorarioWithExternalID()
        End Function
        Public Function GetAllHorarioWithoutExternalID() As WSHorario() Implements SIGE3WebServiceSoap.GetAllHorarioWithoutExternalID
            Return MyBase.Channel.GetAllHorarioWithoutExternalID()
        End Function
        ''' <summary>
        ''' Looks up schedules by the service's numeric user id, while GetHorarioByExternalID below
        ''' takes the external string key. Both return WSHorario arrays, so a caller can use either
        ''' key it holds.
        ''' </summary>
        Public Function GetHorarioByUtilizadorID(ByVal utilizadorID As Long) As WSHorario() Implements SIGE3WebServiceSoap.GetHorarioByUtilizadorID
            Return MyBase.Channel.GetHorarioByUtilizadorID(utilizadorID)
        End Function
        Public Function GetHorarioByExternalID(ByVal externalID As String) As WSHorario() Implements SIGE3WebServiceSoap.GetHorarioByExternalID
            Return MyBase.Channel.GetHorarioByExternalID(externalID)
        End Function
        ''' <summary>
        ''' GetDatabaseVersion and GetCodeVersion return plain strings. The client compares them
        ''' with nothing, so any compatibility check against the server is the caller's job.
        ''' </summary>
        Public Function GetDatabaseVersion() As String Implements SIGE3WebServiceSoap.GetDatabaseVersion
            Return MyBase.Channel.GetDatabaseVersion()
        End Function
        Public Function GetCodeVersion() As String Implements SIGE3WebServiceSoap.GetCodeVersion
            Return MyBase.Channel.GetCodeVersion()
        End Function
        ''' <summary>
        ''' All four filters are passed through as given: the date pair, a user id and a third-party
        ''' id. The wrapper does not check that dataInicio is not later than dataFim, and it does
        ''' not adjust the time part of either Date.
        ''' </summary>
        Public Function GetAllDocumentosNotExported(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal UtilizadorID As Long, ByVal TerceiroID As Long) As WSDocumento() Implements SIGE3WebServiceSoap.GetAllDocumentosNotExported
            Return MyBase.Channel.GetAllDocumentosNotExported(dataInicio, dataFim, UtilizadorID, TerceiroID)
        End Function
        ''' <summary>
        ''' This operation is a Sub that sends the ids as a Long array and gets nothing back. If a
        ''' call fails, an exception is the only sign of it.
        ''' </summary>
        Public Sub MarkDocumentosAsExported(ByVal ExportedIDs() As Long) Implements SIGE3WebServiceSoap.MarkDocumentosAsExported
            MyBase.Channel.MarkDocumentosAsExported(ExportedIDs)
        End Sub
        ''' <summary>
        ''' Unlike most neighbours, this call takes and returns request and response wrapper
        ''' objects. The caller fills a GetImagemProdutoRequest and reads the result out of the
        ''' GetImagemProdutoResponse instead of passing plain values.
        ''' </summary>
        Public Function GetImagemProduto(ByVal request As GetImagemProdutoRequest) As GetImagemProdutoResponse Implements SIGE3WebServiceSoap.GetImagemProduto
            Return MyBase.Channel.GetImagemProduto(request)
        End Function
        ''' <summary>
        ''' The four GetProdutoIOBy…Datas calls each take a whole object (group, product, sector or
        ''' family) plus a date range. The entire object is serialized into the request, not only an
        ''' id.
        ''' </summary>
        Public Function GetProdutoIOByGrupoDatas(ByVal grupo As WSProdutoGrupo, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO() Implements SIGE3WebServiceSoap.GetProdutoIOByGrupoDatas
            Return MyBase.Channel.GetProdutoIOByGrupoDatas(grupo, dataInicio, dataFim)
        End Function
        Public Function GetProdutoIOByProdutoDatas(ByVal produto As WSProduto, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO() Implements SIGE3WebServiceSoap.GetProdutoIOByProdutoDatas
            Return MyBase.Channel.GetProdutoIOByProdutoDatas(produto, dataInicio, dataFim)
        End Function
        Public Function GetProdutoIOBySectorDatas(ByVal sector As WSSectorIRS, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO() Implements SIGE3WebServiceSoap.GetProdutoIOBySectorDatas
            Return MyBase.Channel.GetProdutoIOBySectorDatas(sector, dataInicio, dataFim)
        End Function
        Public Function GetProdutoIOByFamiliaDatas(ByVal familia As WSFamilia, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO() Implements SIGE3WebServiceSoap.GetProdutoIOByFamiliaDatas
            Return MyBase.Channel.GetProdutoIOByFamiliaDatas(familia, dataInicio, dataFim)
        End Function
        ''' <summary>
        ''' Returns Double, unlike the Decimal sales totals further down, so stock figures can carry
        ''' binary rounding. For example, 0.1 plus 0.2 as Double gives 0.30000000000000004, so
        ''' compare with a tolerance.
        ''' </summary>
        Public Function GetStockAData(ByVal produto As WSProduto, ByVal data As Date) As Double Implements SIGE3WebServiceSoap.GetStockAData
            Return MyBase.Channel.GetStockAData(produto, data)
        End Function
        ''' <summary>
        ''' GetTotaisAno, GetTotaisCiclo, GetTotaisGrupo, GetTotaisHorario, GetTotaisTurma and
        ''' GetTotaisUtilizador take no arguments and all return WSTotaisExternalID arrays. Only the
        ''' operation called tells the kinds of totals apart.
        ''' </summary>
        Public Function GetTotaisAno() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisAno
            Return MyBase.Channel.GetTotaisAno()
        End Function
        Public Function GetTotaisCiclo() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisCiclo
            Return MyBase.Channel.GetTotaisCiclo()
        End Function
        Public Function GetTotaisGrupo() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisGrupo
            Return MyBase.Channel.GetTotaisGrupo()
        End Function
        Public Function GetTotaisHorario() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisHorario
            Return MyBase.Channel.GetTotaisHorario()
        End Function
        Public Function GetTotaisTurma() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisTurma
            Return MyBase.Channel.GetTotaisTurma()
        End Function
        Public Function GetTotaisUtilizador() As WSTotaisExternalID() Implements SIGE3WebServiceSoap.GetTotaisUtilizador
            Return MyBase.Channel.GetTotaisUtilizador()
        End Function
        ''' <summary>
        ''' Processo is an Integer here but a Long in ActualizarChaveUtilizador. Under Option
        ''' Strict, a caller holding a Long must narrow it with CInt, which throws OverflowException
        ''' above 2,147,483,647.
        ''' </summary>
        Public Function GetUtilizadorByProcesso(ByVal Processo As Integer) As WSUtilizador Implements SIGE3WebServiceSoap.GetUtilizadorByProcesso
            Return MyBase.Channel.GetUtilizadorByProcesso(Processo)
        End Function
        ''' <summary>
        ''' Lookups by external id return a single object. What comes back when nothing matches is
        ''' decided by the service and passed on unchanged, so test the result for Nothing before
        ''' use.
        ''' </summary>
        Public Function GetUtilizadorByExternalID(ByVal ExternalID As String) As WSUtilizador Implements SIGE3WebServiceSoap.GetUtilizadorByExternalID
            Return MyBase.Channel.GetUtilizadorByExternalID(ExternalID)
        End Function
        Public Function GetTurmaByExternalID(ByVal ExternalID As String) As WSTurma Implements SIGE3WebServiceSoap.GetTurmaByExternalID
            Return MyBase.Channel.GetTurmaByExternalID(ExternalID)
        End Function
        Public Function GetCicloByExternalID(ByVal ExternalID As String) As WSCiclo Implements SIGE3WebServiceSoap.GetCicloByExternalID
            Return MyBase.Channel.GetCicloByExternalID(ExternalID)
        End Function
        Public Function GetDisciplinaByExternalID(ByVal ExternalID As String) As WSDisciplina Implements SIGE3WebServiceSoap.GetDisciplinaByExternalID
            Return MyBase.Channel.GetDisciplinaByExternalID(ExternalID)
        End Function
        Public Function GetEscalaoByExternalID(ByVal ExternalID As String) As WSEscalao Implements SIGE3WebServiceSoap.GetEscalaoByExternalID
            Return MyBase.Channel.GetEscalaoByExternalID(ExternalID)
        End Function
        Public Function GetAnoByExternalID(ByVal ExternalID As String) As WSAno Implements SIGE3WebServiceSoap.GetAnoByExternalID
            Return MyBase.Channel.GetAnoByExternalID(ExternalID)
        End Function
        ''' <summary>
        ''' The user and the class are both named by external string ids. Adding and removing are
        ''' separate operations, and each returns a ResultOfBoolean that is not inspected here.
        ''' </summary>
        Public Function UtilizadorAdicionarTurmaByExternalID(ByVal UtilizadorExternalID As String, ByVal TurmaExternalID As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.UtilizadorAdicionarTurmaByExternalID
            Return MyBase.Channel.UtilizadorAdicionarTurmaByExternalID(UtilizadorExternalID, TurmaExternalID)
        End Function
        Public Function UtilizadorRemoverTurmaByExternalID(ByVal UtilizadorExternalID As String, ByVal TurmaExternalID As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.UtilizadorRemoverTurmaByExternalID
            Return MyBase.Channel.UtilizadorRemoverTurmaByExternalID(UtilizadorExternalID, TurmaExternalID)
        End Function
        ''' <summary>
        ''' Sends one user's external id together with the whole WSNotasDisciplinas array in a
        ''' single request. A large array makes a correspondingly large message.
        ''' </summary>
        Public Function SalvarNotasFaltas(ByVal UtilizadorExternalID As String, ByVal notas() As WSNotasDisciplinas) As ResultOfBoolean Implements SIGE3WebServiceSoap.SalvarNotasFaltas
            Return MyBase.Channel.SalvarNotasFaltas(UtilizadorExternalID, notas)
        End Function
        ''' <summary>
        ''' Each SalvarXExternalID call takes only the object, with no Novo flag, unlike the Salvar
        ''' calls that take one further down. The ResultOfInt64 comes back unopened.
        ''' </summary>
        Public Function SalvarEscalaoExternalID(ByVal escalao As WSEscalao) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarEscalaoExternalID
            Return MyBase.Channel.SalvarEscalaoExternalID(escalao)
        End Function
        Public Function SalvarTurmaExternalID(ByVal turma As WSTurma) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarTurmaExternalID
            Return MyBase.Channel.SalvarTurmaExternalID(turma)
        End Function
        Public Function SalvarAnoExternalID(ByVal ano As WSAno) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarAnoExternalID
            Return MyBase.Channel.SalvarAnoExternalID(ano)
        End Function
        Public Function SalvarDisciplinaExternalID(ByVal disciplina As WSDisciplina) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarDisciplinaExternalID
            Return MyBase.Channel.SalvarDisciplinaExternalID(disciplina)
        End Function
        Public Function SalvarHorarioExternalID(ByVal horario As WSHorario) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarHorarioExternalID
            Return MyBase.Channel.SalvarHorarioExternalID(horario)
        End Function
        ''' <summary>
        ''' Product listings in the same WithExternalID and WithoutExternalID pair, each a separate
        ''' round trip.
        ''' </summary>
        Public Function GetAllProdutoWithExternalID() As WSProduto() Implements SIGE3WebServiceSoap.GetAllProdutoWithExternalID
            Return MyBase.Channel.GetAllProdutoWithExternalID()
        End Function
        Public Function GetAllProdutoWithoutExternalID() As WSProduto() Implements SIGE3WebServiceSoap.GetAllProdutoWithoutExternalID
            Return MyBase.Channel.GetAllProdutoWithoutExternalID()
        End Function
        Public Function GetUtilizadorGrupoByExternalID(ByVal externalID As String) As WSUtilizadorGrupo Implements SIGE3WebServiceSoap.GetUtilizadorGrupoByExternalID
            Return MyBase.Channel.GetUtilizadorGrupoByExternalID(externalID)
        End Function
        Public Function SalvarUtilizadorGrupoByExternalID(ByVal grupo As WSUtilizadorGrupo) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilizadorGrupoByExternalID
            Return MyBase.Channel.SalvarUtilizadorGrupoByExternalID(grupo)
        End Function
        ''' <summary>
        ''' Takes two external strings, while SetEscalao further down takes two Long ids. The two
        ''' are distinct service operations, not overloads.
        ''' </summary>
        Public Function SetEscalaoByExternalID(ByVal UtilizadorExternalID As String, ByVal EscalaoExternalID As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.SetEscalaoByExternalID
            Return MyBase.Channel.SetEscalaoByExternalID(UtilizadorExternalID, EscalaoExternalID)
        End Function
        ''' <summary>
        ''' Uses request and response wrapper objects, as GetImagemProduto does.
        ''' </summary>
        Public Function AlterarFotoUtilizadorByExternalID(ByVal request As AlterarFotoUtilizadorByExternalIDRequest) As AlterarFotoUtilizadorByExternalIDResponse Implements SIGE3WebServiceSoap.AlterarFotoUtilizadorByExternalID
            Return MyBase.Channel.AlterarFotoUtilizadorByExternalID(request)
        End Function
        ''' <summary>
        ''' Processo is a Long here, unlike GetUtilizadorByProcesso and Venda, which take an
        ''' Integer. The Boolean reply carries no detail beyond success.
        ''' </summary>
        Public Function ActualizarChaveUtilizador(ByVal processo As Long, ByVal ExternalID As String) As Boolean Implements SIGE3WebServiceSoap.ActualizarChaveUtilizador
            Return MyBase.Channel.ActualizarChaveUtilizador(processo, ExternalID)
        End Function
        ''' <summary>
        ''' corBack and corText are plain Integers that the wrapper does not convert. Whatever
        ''' colour encoding the caller packs into them is exactly what the service receives.
        ''' </summary>
        Public Function MudarCoresDaDisciplina(ByVal ID As Long, ByVal corBack As Integer, ByVal corText As Integer) As Result Implements SIGE3WebServiceSoap.MudarCoresDaDisciplina
            Return MyBase.Channel.MudarCoresDaDisciplina(ID, corBack, corText)
        End Function
        ''' <summary>
        ''' XmlSerializer sends tipo by member name, so ProdutoIOTipo.Saida goes out as "Saida", not
        ''' 1. A value cast from an integer outside 0 to 7 has no name and makes serialization
        ''' throw. quant is a Single, which keeps about seven significant digits: 1234567.89 is
        ''' stored as 1234567.875. precounitario, as a Decimal, stays exact.
        ''' </summary>
        Public Function MovimentarStock(ByVal produtoExternalID As String, ByVal tipo As ProdutoIOTipo, ByVal quant As Single, ByVal armazemExternalID As String, ByVal descricao As String, ByVal precounitario As Decimal) As Result Implements SIGE3WebServiceSoap.MovimentarStock
            Return MyBase.Channel.MovimentarStock(produtoExternalID, tipo, quant, armazemExternalID, descricao, precounitario)
        End Function
        ''' <summary>
        ''' Same as MovimentarStock, but the product and the warehouse are given by numeric ids
        ''' instead of external strings.
        ''' </summary>
        Public Function MovimentarStockByID(ByVal produtoID As Long, ByVal tipo As ProdutoIOTipo, ByVal quant As Single, ByVal idArmazem As Long, ByVal descricao As String, ByVal precounitario As Decimal) As Result Implements SIGE3WebServiceSoap.MovimentarStockByID
            Return MyBase.Channel.MovimentarStockByID(produtoID, tipo, quant, idArmazem, descricao, precounitario)
        End Function
        Public Function GetAllPeriodo() As WSPeriodo() Implements SIGE3WebServiceSoap.GetAllPeriodo
            Return MyBase.Channel.GetAllPeriodo()
        End Function
        ''' <summary>
        ''' Menus for a date range. Both Dates are sent as they are, time of day included.
        ''' </summary>
        Public Function GetEmentasByDatas(ByVal dataInicio As Date, ByVal dataFim As Date) As WSEmenta() Implements SIGE3WebServiceSoap.GetEmentasByDatas
            Return MyBase.Channel.GetEmentasByDatas(dataInicio, dataFim)
        End Function
        Public Function GetAllArmazem() As WSArmazem() Implements SIGE3WebServiceSoap.GetAllArmazem
            Return MyBase.Channel.GetAllArmazem()
        End Function
        ''' <summary>
        ''' Each Salvar(object, Novo) call forwards the Boolean Novo beside the object unchanged.
        ''' The caller chooses its value, and the wrapper never infers it.
        ''' </summary>
        Public Function SalvarAno(ByVal ano As WSAno, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarAno
            Return MyBase.Channel.SalvarAno(ano, Novo)
        End Function
        Public Function SalvarDisciplina(ByVal disciplina As WSDisciplina, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarDisciplina
            Return MyBase.Channel.SalvarDisciplina(disciplina, Novo)
        End Function
        Public Function AlterarFoto(ByVal request As AlterarFotoRequest) As AlterarFotoResponse Implements SIGE3WebServiceSoap.AlterarFoto
            Return MyBase.Channel.AlterarFoto(request)
        End Function
        Public Function SalvarEscalao(ByVal escalao As WSEscalao, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarEscalao
            Return MyBase.Channel.SalvarEscalao(escalao, Novo)
        End Function
        Public Function SalvarHorario(ByVal horario As WSHorario, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarHorario
            Return MyBase.Channel.SalvarHorario(horario, Novo)
        End Function
        ''' <summary>
        ''' Sends a schedule, a whole room object and a professor's external id together in one
        ''' request.
        ''' </summary>
        Public Function SalvarHorarioSalaProfessor(ByVal horario As WSHorario, ByVal sala As WSSala, ByVal ProfessorExternalID As String) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarHorarioSalaProfessor
            Return MyBase.Channel.SalvarHorarioSalaProfessor(horario, sala, ProfessorExternalID)
        End Function
        ''' <summary>
        ''' Sends one schedule with an array of numeric user ids in one request. It returns
        ''' ResultOfBoolean, where the single-object saves return ResultOfInt64.
        ''' </summary>
        Public Function SalvarHorarioMultiUtilizador(ByVal horario As WSHorario, ByVal utilizadores() As Long, ByVal Novo As Boolean) As ResultOfBoolean Implements SIGE3WebServiceSoap.SalvarHorarioMultiUtilizador
            Return MyBase.Channel.SalvarHorarioMultiUtilizador(horario, utilizadores, Novo)
        End Function
        Public Function SalvarTurma(ByVal turma As WSTurma, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarTurma
            Return MyBase.Channel.SalvarTurma(turma, Novo)
        End Function
        Public Function SalvarProduto(ByVal produto As WSProduto, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarProduto
            Return MyBase.Channel.SalvarProduto(produto, Novo)
        End Function
        ''' <summary>
        ''' Unlike SalvarUtilzador2 and SalvarUtilzadorByExternID, this save carries the Novo flag.
        ''' </summary>
        Public Function SalvarUtilzador(ByVal utilizador As WSUtilizador, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilzador
            Return MyBase.Channel.SalvarUtilzador(utilizador, Novo)
        End Function
        Public Function SalvarGrupo(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarGrupo
            Return MyBase.Channel.SalvarGrupo(grupo, Novo)
        End Function
        Public Function SalvarUtilizadorGrupo(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilizadorGrupo
            Return MyBase.Channel.SalvarUtilizadorGrupo(grupo, Novo)
        End Function
        ''' <summary>
        ''' Takes one Date and returns WSCartao items. Any time part of the Date is sent along with
        ''' it.
        ''' </summary>
        Public Function SelectCartoesActibuidosAfterDate(ByVal data As Date) As WSCartao() Implements SIGE3WebServiceSoap.SelectCartoesActibuidosAfterDate
            Return MyBase.Channel.SelectCartoesActibuidosAfterDate(data)
        End Function
        Public Function GetAllAno() As WSAno() Implements SIGE3WebServiceSoap.GetAllAno
            Return MyBase.Channel.GetAllAno()
        End Function
        Public Function GetAllProduto() As WSProduto() Implements SIGE3WebServiceSoap.GetAllProduto
            Return MyBase.Channel.GetAllProduto()
        End Function
        ''' <summary>
        ''' Looks up a user by a serial string. Trimming or changing the case of the serial is left
        ''' to the caller.
        ''' </summary>
        Public Function GetUtilizadorBySerial(ByVal serial As String) As WSUtilizador Implements SIGE3WebServiceSoap.GetUtilizadorBySerial
            Return MyBase.Channel.GetUtilizadorBySerial(serial)
        End Function
        ''' <summary>
        ''' Uses request and response wrapper objects, as GetImagemProduto and AlterarFoto do.
        ''' </summary>
        Public Function GetImagemUtilizador(ByVal request As GetImagemUtilizadorRequest) As GetImagemUtilizadorResponse Implements SIGE3WebServiceSoap.GetImagemUtilizador
            Return MyBase.Channel.GetImagemUtilizador(request)
        End Function
        Public Function GetAllCiclo() As WSCiclo() Implements SIGE3WebServiceSoap.GetAllCiclo
            Return MyBase.Channel.GetAllCiclo()
        End Function
        Public Function GetAllRegimeEnsino() As WSRegimeEnsino() Implements SIGE3WebServiceSoap.GetAllRegimeEnsino
            Return MyBase.Channel.GetAllRegimeEnsino()
        End Function
        Public Function GetAllDisciplina() As WSDisciplina() Implements SIGE3WebServiceSoap.GetAllDisciplina
            Return MyBase.Channel.GetAllDisciplina()
        End Function
        Public Function GetAllEscalao() As WSEscalao() Implements SIGE3WebServiceSoap.GetAllEscalao
            Return MyBase.Channel.GetAllEscalao()
        End Function
        Public Function GetAllFamilia() As WSFamilia() Implements SIGE3WebServiceSoap.GetAllFamilia
            Return MyBase.Channel.GetAllFamilia()
        End Function
        Public Function GetAllPosto() As WSPosto() Implements SIGE3WebServiceSoap.GetAllPosto
            Return MyBase.Channel.GetAllPosto()
        End Function
        Public Function GetAllHorario() As WSHorario() Implements SIGE3WebServiceSoap.GetAllHorario
            Return MyBase.Channel.GetAllHorario()
        End Function
        Public Function GetAllSala() As WSSala() Implements SIGE3WebServiceSoap.GetAllSala
            Return MyBase.Channel.GetAllSala()
        End Function
        Public Function GetAllTurma() As WSTurma() Implements SIGE3WebServiceSoap.GetAllTurma
            Return MyBase.Channel.GetAllTurma()
        End Function
        Public Function GetAllUtilizador() As WSUtilizador() Implements SIGE3WebServiceSoap.GetAllUtilizador
            Return MyBase.Channel.GetAllUtilizador()
        End Function
        ''' <summary>
        ''' Returns WSSimpleUser items, a different type from the WSUtilizador that GetAllUtilizador
        ''' returns.
        ''' </summary>
        Public Function GetAllUtilizadorInfo() As WSSimpleUser() Implements SIGE3WebServiceSoap.GetAllUtilizadorInfo
            Return MyBase.Channel.GetAllUtilizadorInfo()
        End Function
        Public Function GetAllGrupo() As WSUtilizadorGrupo() Implements SIGE3WebServiceSoap.GetAllGrupo
            Return MyBase.Channel.GetAllGrupo()
        End Function
        Public Function GetAllUtilizadorGrupo() As WSUtilizadorGrupo() Implements SIGE3WebServiceSoap.GetAllUtilizadorGrupo
            Return MyBase.Channel.GetAllUtilizadorGrupo()
        End Function
        Public Function GetAllRefeitorio() As WSRefeitorio() Implements SIGE3WebServiceSoap.GetAllRefeitorio
            Return MyBase.Channel.GetAllRefeitorio()
        End Function
        ''' <summary>
        ''' The Get(id) lookups take the service's numeric Long id, not an external string.
        ''' </summary>
        Public Function GetAno(ByVal id As Long) As WSAno Implements SIGE3WebServiceSoap.GetAno
            Return MyBase.Channel.GetAno(id)
        End Function
        Public Function GetCiclo(ByVal id As Long) As WSCiclo Implements SIGE3WebServiceSoap.GetCiclo
            Return MyBase.Channel.GetCiclo(id)
        End Function
        Public Function GetDisciplina(ByVal id As Long) As WSDisciplina Implements SIGE3WebServiceSoap.GetDisciplina
            Return MyBase.Channel.GetDisciplina(id)
        End Function
        Public Function GetEscalao(ByVal id As Long) As WSEscalao Implements SIGE3WebServiceSoap.GetEscalao
            Return MyBase.Channel.GetEscalao(id)
        End Function
        Public Function GetHorario(ByVal id As Long) As WSHorario Implements SIGE3WebServiceSoap.GetHorario
            Return MyBase.Channel.GetHorario(id)
        End Function
        Public Function GetSala(ByVal id As Long) As WSSala Implements SIGE3WebServiceSoap.GetSala
            Return MyBase.Channel.GetSala(id)
        End Function
        Public Function GetSalaByExternalID(ByVal externalid As String) As WSSala Implements SIGE3WebServiceSoap.GetSalaByExternalID
            Return MyBase.Channel.GetSalaByExternalID(externalid)
        End Function
        Public Function GetUtilizadorGrupo(ByVal id As Long) As WSUtilizadorGrupo Implements SIGE3WebServiceSoap.GetUtilizadorGrupo
            Return MyBase.Channel.GetUtilizadorGrupo(id)
        End Function
        Public Function GetTurma(ByVal id As Long) As WSTurma Implements SIGE3WebServiceSoap.GetTurma
            Return MyBase.Channel.GetTurma(id)
        End Function
        Public Function GetProduto(ByVal id As Long) As WSProduto Implements SIGE3WebServiceSoap.GetProduto
            Return MyBase.Channel.GetProduto(id)
        End Function
        ''' <summary>
        ''' GetByCodigo and GetProdutoByCodigo share a signature but forward to two different
        ''' contract operations. Swapping one for the other changes which service operation runs.
        ''' </summary>
        Public Function GetByCodigo(ByVal codigo As String) As WSProduto Implements SIGE3WebServiceSoap.GetByCodigo
            Return MyBase.Channel.GetByCodigo(codigo)
        End Function
        Public Function GetProdutoByCodigo(ByVal codigo As String) As WSProduto Implements SIGE3WebServiceSoap.GetProdutoByCodigo
            Return MyBase.Channel.GetProdutoByCodigo(codigo)
        End Function
        ''' <summary>
        ''' Likewise, GetByExternalID and GetProdutoByExternalID are two separate operations, even
        ''' though both take a string named codigo.
        ''' </summary>
        Public Function GetByExternalID(ByVal codigo As String) As WSProduto Implements SIGE3WebServiceSoap.GetByExternalID
            Return MyBase.Channel.GetByExternalID(codigo)
        End Function
        Public Function GetProdutoByExternalID(ByVal codigo As String) As WSProduto Implements SIGE3WebServiceSoap.GetProdutoByExternalID
            Return MyBase.Channel.GetProdutoByExternalID(codigo)
        End Function
        Public Function GetUtilizador(ByVal id As Long) As WSUtilizador Implements SIGE3WebServiceSoap.GetUtilizador
            Return MyBase.Channel.GetUtilizador(id)
        End Function
        ''' <summary>
        ''' The numeric-id twin of SetEscalaoByExternalID.
        ''' </summary>
        Public Function SetEscalao(ByVal UtilizadorID As Long, ByVal EscalaoID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.SetEscalao
            Return MyBase.Channel.SetEscalao(UtilizadorID, EscalaoID)
        End Function
        Public Function UtilizadorAdicionarTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.UtilizadorAdicionarTurma
            Return MyBase.Channel.UtilizadorAdicionarTurma(UtilizadorID, TurmaID)
        End Function
        Public Function UtilizadorRemoverTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.UtilizadorRemoverTurma
            Return MyBase.Channel.UtilizadorRemoverTurma(UtilizadorID, TurmaID)
        End Function
        Public Function GetListaEscaloes() As WSEscalao() Implements SIGE3WebServiceSoap.GetListaEscaloes
            Return MyBase.Channel.GetListaEscaloes()
        End Function
        ''' <summary>
        ''' A parameterless Sub that sends no filter and returns nothing.
        ''' </summary>
        Public Sub ApagarHorarios() Implements SIGE3WebServiceSoap.ApagarHorarios
            MyBase.Channel.ApagarHorarios()
        End Sub
        ''' <summary>
        ''' Takes the professor and the class as external strings, plus a date-time range.
        ''' GetAssiduidadeSalas below is the same call without the class.
        ''' </summary>
        Public Function GetAssiduidadeSalasFiltroTurma(ByVal externalprofessor As String, ByVal datahorai As Date, ByVal datahoraf As Date, ByVal externalturma As String) As WSAcessoSala() Implements SIGE3WebServiceSoap.GetAssiduidadeSalasFiltroTurma
            Return MyBase.Channel.GetAssiduidadeSalasFiltroTurma(externalprofessor, datahorai, datahoraf, externalturma)
        End Function
        Public Function GetAssiduidadeSalas(ByVal externalprofessor As String, ByVal datahorai As Date, ByVal datahoraf As Date) As WSAcessoSala() Implements SIGE3WebServiceSoap.GetAssiduidadeSalas
            Return MyBase.Channel.GetAssiduidadeSalas(externalprofessor, datahorai, datahoraf)
        End Function
        ''' <summary>
        ''' ApagarHorario and DesapagarHorario take the same numeric id and return ResultOfBoolean.
        ''' ApagarHorarioByUtilizador instead takes an external id string.
        ''' </summary>
        Public Function ApagarHorario(ByVal ID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.ApagarHorario
            Return MyBase.Channel.ApagarHorario(ID)
        End Function
        Public Function ApagarHorarioByUtilizador(ByVal externalid As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.ApagarHorarioByUtilizador
            Return MyBase.Channel.ApagarHorarioByUtilizador(externalid)
        End Function
        Public Function DesapagarHorario(ByVal ID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.DesapagarHorario
            Return MyBase.Channel.DesapagarHorario(ID)
        End Function
        Public Function GetDocumentosSubsidiadosByDatas(ByVal inicio As Date, ByVal fim As Date) As WSDocumento() Implements SIGE3WebServiceSoap.GetDocumentosSubsidiadosByDatas
            Return MyBase.Channel.GetDocumentosSubsidiadosByDatas(inicio, fim)
        End Function
        Public Function GetFechoCaixaByDatasPosto(ByVal inicio As Date, ByVal fim As Date, ByVal PostoID As Long) As WSFechoCaixa() Implements SIGE3WebServiceSoap.GetFechoCaixaByDatasPosto
            Return MyBase.Channel.GetFechoCaixaByDatasPosto(inicio, fim, PostoID)
        End Function
        ''' <summary>
        ''' XmlSerializer sends tipoConta by name, so ContaTipos.VisitasEstudo travels as
        ''' "VisitasEstudo", not 8. The explicit values 8, 9 and 10 matter only on the .NET side,
        ''' for example when an integer is cast to ContaTipos.
        ''' </summary>
        Public Function GetMovimentos(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date) As WSMovimento() Implements SIGE3WebServiceSoap.GetMovimentos
            Return MyBase.Channel.GetMovimentos(UtilizadorID, tipoConta, DataInicio, DataFim)
        End Function
        Public Function GetRefeicoes(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date) As WSRefeicao() Implements SIGE3WebServiceSoap.GetRefeicoes
            Return MyBase.Channel.GetRefeicoes(UtilizadorID, DataInicio, DataFim)
        End Function
        Public Function GetRefeicoes2(ByVal Data As Date) As WSRefeicao() Implements SIGE3WebServiceSoap.GetRefeicoes2
            Return MyBase.Channel.GetRefeicoes2(Data)
        End Function
        Public Function GetRefeicoesByDias(ByVal Data As Date) As WSRefeicao() Implements SIGE3WebServiceSoap.GetRefeicoesByDias
            Return MyBase.Channel.GetRefeicoesByDias(Data)
        End Function
        ''' <summary>
        ''' The difference Marcadas minus Consumidas is not in the reply, so callers must work it
        ''' out themselves; for example, 20 and 17 give 3.
        ''' </summary>
        Public Function GetTotaisRefeicoesByDia(ByVal Data As Date) As WSTotaisRefeicao() Implements SIGE3WebServiceSoap.GetTotaisRefeicoesByDia
            Return MyBase.Channel.GetTotaisRefeicoesByDia(Data)
        End Function
        Public Function GetByDatesEscalaoCiclo(ByVal Data As Date, ByVal idEscalao As Long, ByVal idCiclo As Long) As WSRefeicao() Implements SIGE3WebServiceSoap.GetByDatesEscalaoCiclo
            Return MyBase.Channel.GetByDatesEscalaoCiclo(Data, idEscalao, idCiclo)
        End Function
        ''' <summary>
        ''' SetSaldoSubsidio and SetSaldoManuais take a Decimal valor, so amounts such as 12.35
        ''' travel exactly. The matching RetornarSaldo calls take only the user id.
        ''' </summary>
        Public Function SetSaldoSubsidio(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean Implements SIGE3WebServiceSoap.SetSaldoSubsidio
            Return MyBase.Channel.SetSaldoSubsidio(UtilizadorID, valor)
        End Function
        Public Function RetornarSaldoSubsidio(ByVal UtilizadorID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.RetornarSaldoSubsidio
            Return MyBase.Channel.RetornarSaldoSubsidio(UtilizadorID)
        End Function
        Public Function SetSaldoManuais(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean Implements SIGE3WebServiceSoap.SetSaldoManuais
            Return MyBase.Channel.SetSaldoManuais(UtilizadorID, valor)
        End Function
        Public Function RetornarSaldoManuais(ByVal UtilizadorID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.RetornarSaldoManuais
            Return MyBase.Channel.RetornarSaldoManuais(UtilizadorID)
        End Function
        ''' <summary>
        ''' Returns a bare Long array of ids for one TurmaID. Turning the ids into records needs
        ''' further lookups such as GetUtilizador.
        ''' </summary>
        Public Function QuemEstaNaEscola(ByVal TurmaID As Long) As Long() Implements SIGE3WebServiceSoap.QuemEstaNaEscola
            Return MyBase.Channel.QuemEstaNaEscola(TurmaID)
        End Function
        ''' <summary>
        ''' The four Vendas and Multas totals each take one Posto id and one Date and return a
        ''' Decimal. Every figure is a separate round trip, so a daily report costs four calls.
        ''' </summary>
        Public Function GetVendasNormaisByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal Implements SIGE3WebServiceSoap.GetVendasNormaisByPostoData
            Return MyBase.Channel.GetVendasNormaisByPostoData(PostoID, data)
        End Function
        Public Function GetVendasSubsidiadasByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal Implements SIGE3WebServiceSoap.GetVendasSubsidiadasByPostoData
            Return MyBase.Channel.GetVendasSubsidiadasByPostoData(PostoID, data)
        End Function
        Public Function GetVendasRefeicoesByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal Implements SIGE3WebServiceSoap.GetVendasRefeicoesByPostoData
            Return MyBase.Channel.GetVendasRefeicoesByPostoData(PostoID, data)
        End Function
        Public Function GetMultasRefeicoesByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal Implements SIGE3WebServiceSoap.GetMultasRefeicoesByPostoData
            Return MyBase.Channel.GetMultasRefeicoesByPostoData(PostoID, data)
        End Function
        ''' <summary>
        ''' Identifies the user by numeric id, while Venda below identifies the user by an Integer
        ''' Processo.
        ''' </summary>
        Public Function Multa(ByVal UtilizadorID As Long, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.Multa
            Return MyBase.Channel.Multa(UtilizadorID, Valor, descricao)
        End Function
        Public Function Venda(ByVal Processo As Integer, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean Implements SIGE3WebServiceSoap.Venda
            Return MyBase.Channel.Venda(Processo, Valor, descricao)
        End Function
        ''' <summary>
        ''' Group membership by numeric ids. Adding and removing are separate operations.
        ''' </summary>
        Public Function AddGroupToUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.AddGroupToUser
            Return MyBase.Channel.AddGroupToUser(UtilizadorID, GrupoID)
        End Function
        Public Function RemoveGroupFromUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean Implements SIGE3WebServiceSoap.RemoveGroupFromUser
            Return MyBase.Channel.RemoveGroupFromUser(UtilizadorID, GrupoID)
        End Function
        ''' <summary>
        ''' Year and cycle listings in the same WithExternalID and WithoutExternalID pairs.
        ''' </summary>
        Public Function GetAllAnoWithExternalID() As WSAno() Implements SIGE3WebServiceSoap.GetAllAnoWithExternalID
            Return MyBase.Channel.GetAllAnoWithExternalID()
        End Function
        Public Function GetAllAnoWithoutExternalID() As WSAno() Implements SIGE3WebServiceSoap.GetAllAnoWithoutExternalID
            Return MyBase.Channel.GetAllAnoWithoutExternalID()
        End Function
        Public Function GetAllEstablecimento() As WSEstablecimento() Implements SIGE3WebServiceSoap.GetAllEstablecimento
            Return MyBase.Channel.GetAllEstablecimento()
        End Function
        Public Function GetAllCicloWithExternalID() As WSCiclo() Implements SIGE3WebServiceSoap.GetAllCicloWithExternalID
            Return MyBase.Channel.GetAllCicloWithExternalID()
        End Function
        Public Function GetAllCicloWithoutExternalID() As WSCiclo() Implements SIGE3WebServiceSoap.GetAllCicloWithoutExternalID
            Return MyBase.Channel.GetAllCicloWithoutExternalID()
        End Function
        ''' <summary>
        ''' All 18 arguments are positional, and several neighbours share a type: three Booleans for
        ''' the Saida flags and five Integers. Swapping two of them still compiles, so named
        ''' arguments are the safer choice. CodigoPostal and CodigoPostalExtensao are Integers, so
        ''' leading zeros are lost; for example, "0012" arrives as 12.
        ''' </summary>
        Public Function SalvarAluno(ByVal ExternalID As String, ByVal Nome As String, ByVal Processo As Integer, ByVal dataNascimento As Date, ByVal NIF As String, ByVal Sexo As String, ByVal Morada As String, ByVal CodigoPostal As Integer, ByVal CodigoPostalExtensao As Integer, ByVal localidade As String, ByVal SaidaLivre As Boolean, ByVal SaidaUltimoTempo As Boolean, ByVal SaidaAlmoco As Boolean, ByVal IDEscalao As Long, ByVal Ano As Integer, ByVal TipoEnsino As Integer, ByVal NomeTurma As String, ByVal IDMISIEscola As Integer) As Result Implements SIGE3WebServiceSoap.SalvarAluno
            ' The arguments must stay in the order of the contract's declaration. The compiler
            ' cannot catch a swap between two parameters of the same type.
            Return MyBase.Channel.SalvarAluno(ExternalID, Nome, Processo, dataNascimento, NIF, Sexo, Morada, CodigoPostal, CodigoPostalExtensao, localidade, SaidaLivre, SaidaUltimoTempo, SaidaAlmoco, IDEscalao, Ano, TipoEnsino, NomeTurma, IDMISIEscola)
        End Function

    End Class
End Namespace
