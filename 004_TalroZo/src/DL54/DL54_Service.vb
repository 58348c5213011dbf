' Records and reads students' DL54 signallings (Sinalizacao) and the processes and measures
' attached to them. Creating a signalling saves the signalling row, then an active process row
' that points to it, optionally attaches one measure, and finally starts a background
' notification. Removal checks inspect the active process and stop at the first rule that fails.
' Read paths return lists of processes, a full process, signalling lists with student and class
' data, and report data whose measures come from hand-built SQL joining process-measure, measure
' and process rows. Public methods open their own connection, while the Friend overloads take an
' open IDbConnection so callers can reuse one.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Model
Imports MilaLia.Core.Utils
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.UtilService
Imports ServiceStack.OrmLite

Namespace DL54

    Partial Public Class DL54_Service


#Region "Remover Sinalizacao"

        ''' <summary>
        ''' Applies the rules in a fixed order and returns the message of the first that fails. If
        ''' the signalling has no active process, deletion is allowed after the revision check
        ''' alone. Every later rule reads fields of that active process.
        ''' </summary>
        Public Shared Function CanDeleteSinalizacao(ByVal id As Integer, isAdmin As Boolean) As ValidationResult
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()

                ' One process row per signalling is the normal case. Two or more rows with the
                ' same IdSinalizacao count as revisions and block removal.
                Dim processos = db.Count(Of IdentOrmModel.DL54_Processo)(Function(x) x.IdSinalizacao = id) > 1
                If processos Then
                    Return ValidationResult.NotValidResult("Este processo já tem revisões.")
                End If

                ' Only the active process matters from here on. Inactive revisions were already
                ' handled by the count above.
                Dim processo = db.FirstOrDefault(Of IdentOrmModel.DL54_Processo)(Function(x) x.IdSinalizacao = id AndAlso x.Ativo = True)
                If processo Is Nothing Then
                    Return ValidationResult.ValidResult
                End If
                ' Matched by student and school year rather than by process id. Any curricular
                ' accommodation for that student in that year blocks removal, even one tied to no
                ' process.
                Dim acomodacoesCurriculares = db.Count(Of IdentOrmModel.DL54_AcomodacaoAluno)(Function(x) x.IdAluno = processo.IdAluno AndAlso x.AnoLetivo = processo.AnoLetivo) > 0
                If acomodacoesCurriculares Then
                    Return ValidationResult.NotValidResult("Já existem acomodações curriculares associadas.")
                End If

                If processo.Homologacao.HasValue Then
                    Return ValidationResult.NotValidResult("O processo já está homologado.")
                End If

                If processo.RTPAprovadoPorEE.HasValue Then
                    Return ValidationResult.NotValidResult("O encarregado de educação já deu o seu parecer.")
                End If

                ' These flags are set to True by AssociarRTP, AssociarPEI and AssociarPIT, and
                ' nothing in this class clears them.
                If processo.RTP OrElse processo.PEI OrElse processo.PIT Then
                    Return ValidationResult.NotValidResult("Já foi associado um ou mais relatórios ao processo.")
                End If

                ' Administrators skip only the decided-measures rule. Every earlier rule still
                ' applies to them.
                If Not isAdmin Then
                    Dim medidasDecididas = db.Count(Of IdentOrmModel.DL54_ProcessoMedidas)(Function(x) x.IdProcesso = processo.Id AndAlso x.Decidida) > 0
                    If medidasDecididas Then
                        Return ValidationResult.NotValidResult("Já existem medidas validadas.")
                    End If
                End If

                Return ValidationResult.ValidResult

            End Using
        End Function

#End Region

#Region "Add Sinalizacao"
        ''' <summary>
        ''' Matches on student and year alone, so any signalling counts whatever the state of its
        ''' process.
        ''' </summary>
        Public Shared Function ExisteSinalizacao(idAluno As Integer, anoLetivo As Integer) As Boolean
            Return IdentDataConnection.Any(Of IdentOrmModel.DL54_Sinalizacao)(Function(x) x.IdAluno = idAluno AndAlso x.AnoLetivo = anoLetivo)
        End Function

        ''' <summary>
        ''' Public entry point. It opens a connection, stamps the signalling with the current time
        ''' and never adds the accommodation measure. The returned object has an empty student name
        ''' and a blank DL54_Turma, so callers needing display data should reload it through
        ''' GetSinalizacao.
        ''' </summary>
        Public Shared Function AddSinalizacaoEProcesso(anoLetivo As Integer, idAluno As Integer, idProfessor As Integer,
                                     idUserProposta As Integer, user As String, ip As String) As DL54_Sinalizacao

            Dim userAndIp = BuildUserAndIp(user, ip)

            Dim dbSinalizacao As IdentOrmModel.DL54_Sinalizacao

            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                dbSinalizacao = AddSinalizacaoEProcesso(db, idAluno, anoLetivo, Now, idProfessor, idUserProposta, False, userAndIp)
                Return New DL54_Sinalizacao(dbSinalizacao.Id, anoLetivo, idAluno, "", New DL54_Turma, Now, idProfessor, idUserProposta)
            End Using
        End Function

        ''' <summary>
        ''' The signalling must be saved first because the process is built from sinalizacaoDb.Id as
        ''' read after that save. Both rows get the same student and year, and the process starts
        ''' active. No transaction is opened here, so a failure between the saves leaves a
        ''' signalling without a process.
        ''' </summary>
        Friend Shared Function AddSinalizacaoEProcesso(db As IDbConnection, idAluno As Integer, anoLetivo As Integer,
                                     dataSinalizacao As Date, idProfessorProposta As Integer, idUser As Integer, addMedidaAcomodacoes As Boolean, user As String) As IdentOrmModel.DL54_Sinalizacao


            Dim sinalizacaoDb = New IdentOrmModel.DL54_Sinalizacao(0, idAluno, anoLetivo, dataSinalizacao, idProfessorProposta, idUser)
            db.Save(sinalizacaoDb, user)

            Dim processoDb = New IdentOrmModel.DL54_Processo(0, sinalizacaoDb.Id, idAluno, anoLetivo, True)
            db.Save(processoDb, user)

            ' Looks up the official measure whose CodigoInterno equals codInternoAcomodacoes. A
            ' result of zero or less means no such measure exists, and the process is then left
            ' without one rather than failing.
            If addMedidaAcomodacoes Then
                Dim codInternoAcomodacoes = 2
                Dim idMedidaAcomodacoes = db.GetScalar(Of IdentOrmModel.DL54_Medida, Integer)(Function(x) x.Id, Function(x) x.CodigoInterno = codInternoAcomodacoes AndAlso x.Oficial = True)
                If idMedidaAcomodacoes > 0 Then
                    ' Attached as proposed but not decided. A decided measure would later block
                    ' removal for non-administrators in CanDeleteSinalizacao.
                    AddMedidaProcesso(db, processoDb.Id, idMedidaAcomodacoes, True, False, user)
                End If

            End If


            ' Runs after both rows are saved because the notification reloads the signalling by id
            ' on another thread.
            NotifySinalizacao(sinalizacaoDb.Id)
            Return sinalizacaoDb
        End Function

#End Region

#Region "Medidas"

        ''' <summary>
        ''' Works as an upsert keyed on the pair (process, measure). An existing row keeps its Id
        ''' and Fundamentacao, and only Proposta and Decidida are overwritten. A new row is created
        ''' when none matches, so repeated calls never duplicate the pair.
        ''' </summary>
        Friend Shared Sub AddUpdateMedidaProcesso(db As IDbConnection, idProcesso As Integer, idMedida As Integer,
                                                  proposta As Boolean, decidida As Boolean, user As String)

            Dim medidaProcessoDb = db.FirstOrDefault(Of IdentOrmModel.DL54_ProcessoMedidas)(Function(x) x.IdProcesso = idProcesso AndAlso x.IdMedida = idMedida)

            If medidaProcessoDb Is Nothing Then
                medidaProcessoDb = New IdentOrmModel.DL54_ProcessoMedidas
                medidaProcessoDb.IdProcesso = idProcesso
                medidaProcessoDb.IdMedida = idMedida
            End If

            medidaProcessoDb.Proposta = proposta
            medidaProcessoDb.Decidida = decidida

            db.Save(medidaProcessoDb, user)

        End Sub

        ''' <summary>
        ''' Always builds a new row with no check for an existing pair. Here it is called right
        ''' after the process is created, when no measure row for that process can exist yet.
        ''' </summary>
        Private Shared Sub AddMedidaProcesso(db As IDbConnection, idProcesso As Integer, idMedida As Integer, proposta As Boolean, decidida As Boolean, user As String)

            Dim medidaProcesso = New IdentOrmModel.DL54_ProcessoMedidas
            medidaProcesso.IdProcesso = idProcesso
            medidaProcesso.IdMedida = idMedida
            medidaProcesso.Proposta = proposta
            medidaProcesso.Decidida = decidida
            db.Save(medidaProcesso, user)
        End Sub


#End Region

#Region "Lista Sinalizacoes"

        ''' <summary>
        ''' Same query with no report filter, so processes are returned whether or not any report
        ''' flag is set.
        ''' </summary>
        Friend Shared Function GetProcessosSimples(db As IDbConnection, anoLetivo As Integer, idAluno As Integer?) As List(Of DL54_ProcessoSimples)

            Return GetProcessosSimples(db, anoLetivo, idAluno, False)

        End Function

        ''' <summary>
        ''' Builds an OrmLite expression over active processes of the given year. It selects only
        ''' the listed columns, and SqlList maps them by name onto DL54_ProcessoSimples.
        ''' </summary>
        Friend Shared Function GetProcessosSimples(db As IDbConnection, anoLetivo As Integer, idAluno As Integer?, apenasRegistosComRelatorios As Boolean) As List(Of DL54_ProcessoSimples)

            Dim q = db.CreateExpression(Of IdentOrmModel.DL54_Processo)()

            q.SelectDistinct(
                Function(x) New With {
                 x.Id, x.IdSinalizacao, x.IdAluno, x.RTP, x.NSE, x.PEI, x.PIT, x.RTPAprovadoPorEE,
                x.Homologacao, x.RTP_ReduzTurma})

            q.Where(Function(z) z.Ativo AndAlso z.AnoLetivo = anoLetivo)

            ' A null idAluno means every student in the year. A value narrows the result to that
            ' student's active processes.
            If idAluno IsNot Nothing Then
                q.And(Function(x) x.IdAluno = idAluno.Value)
            End If

            ' Keeps processes with at least one of the three report flags set.
            If apenasRegistosComRelatorios Then
                q.And(Function(x) x.RTP OrElse x.PEI OrElse x.PIT)
            End If

            Dim l = db.SqlList(Of DL54_ProcessoSimples)(q.ToSelectStatement)


            Return l

        End Function


        ''' <summary>
        ''' A null answer set does nothing. Otherwise the flag chooses between deleting the stored
        ''' answers by Id and saving them.
        ''' </summary>
        Private Shared Sub SaveOrDeleteQuestionario(respostas As IdentOrmModel.DL54_QuestionarioRespostas, toDelete As Boolean, tipo As IdentOrmModel.DL54_TipoQuestionario)

            If respostas Is Nothing Then
                Return
            End If
            If toDelete Then
                QuestionarioRespostas_Service.Eliminar(respostas.Id)
            Else
                QuestionarioRespostas_Service.Save(respostas)
            End If

        End Sub


        ''' <summary>
        ''' Loads the process by id without checking Ativo, so an inactive revision can be returned
        ''' too. Returns Nothing when either the process or its signalling is missing. The
        ''' signalling passed on has no student name or class data.
        ''' </summary>
        Public Shared Function GetProcessoCompletoById(idProcesso As Integer) As DL54_ProcessoCompleto
            Dim processoDb As IdentOrmModel.DL54_Processo = Nothing

            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                processoDb = db.GetByIdParam(Of IdentOrmModel.DL54_Processo)(idProcesso)

                If processoDb Is Nothing Then
                    Return Nothing
                End If

                Dim sinalizacaoDb = db.FirstOrDefault(Of IdentOrmModel.DL54_Sinalizacao)(Function(x) x.Id = processoDb.IdSinalizacao)
                If sinalizacaoDb Is Nothing Then
                    Return Nothing
                End If

                Dim sinalizacao = New DL54_Sinalizacao(sinalizacaoDb.Id, sinalizacaoDb.AnoLetivo, sinalizacaoDb.IdAluno, "", New DL54_Turma, sinalizacaoDb.Data, sinalizacaoDb.IdProfessor,
                                           sinalizacaoDb.IdUtilizador)

                Return BuildProcessoCompleto(db, sinalizacao, processoDb)

            End Using
        End Function


        ''' <summary>
        ''' Uses the caller's signalling object as given and pairs it with its active process.
        ''' Returns Nothing when no process for that signalling is active.
        ''' </summary>
        Public Shared Function GetProcessoCompletoAtivo(sinalizacao As DL54_Sinalizacao) As DL54_ProcessoCompleto
            Dim processoDb As IdentOrmModel.DL54_Processo
            Dim sinalizacaoDb As IdentOrmModel.DL54_Sinalizacao = Nothing
            processoDb = Nothing


            Using db = IdentDataConnection.DBFactory.OpenDbConnection()

                processoDb = db.FirstOrDefault(Of IdentOrmModel.DL54_Processo)(Function(x) x.IdSinalizacao = sinalizacao.Id AndAlso x.Ativo)

                If processoDb Is Nothing Then
                    Return Nothing
                End If

                Return BuildProcessoCompleto(db, sinalizacao, processoDb)
            End Using


        End Function


        ''' <summary>
        ''' Keeps only the responsibles of the requested type and maps each to a DTOElemento,
        ''' leaving its last field empty.
        ''' </summary>
        Private Shared Function ConvertResponsaveisToDTO(source As IEnumerable(Of IdentOrmModel.DL54_Responsavel), tipo As Integer) As List(Of DALDTOs.DTOElemento)

            Return source.Where(Function(r) r.IdTipo = tipo).Select(Function(r) New DALDTOs.DTOElemento(r.Id, r.Nome, r.Funcao, r.IdUtilizador, "")).ToList

        End Function

        ''' <summary>
        ''' Type and process id come from the parameters and not from the DTOs, so every row
        ''' returned belongs to the same process and type.
        ''' </summary>
        Private Shared Function ConvertResponsaveisFromDTO(source As IEnumerable(Of DALDTOs.DTOElemento), idProcesso As Integer, tipo As Integer) As List(Of IdentOrmModel.DL54_Responsavel)

            Return source.Select(Function(r) New IdentOrmModel.DL54_Responsavel(r.idElemento, tipo, idProcesso, r.NomeElemento, r.NomeDisciplina, r.FK_Utilizador)).ToList()

        End Function

        ''' <summary>
        ''' Copies the fields one to one. The process id is not carried into the DTO.
        ''' </summary>
        Private Shared Function ConvertEstagiosToDTO(source As IEnumerable(Of IdentOrmModel.DL54_Estagio)) As List(Of DL54_Estagio)

            Return source.Select(Function(r) New DL54_Estagio With {
                    .Atividades = r.Atividades,
                    .Calendarizacao = r.Calendarizacao,
                    .Competencias = r.Competencias,
                    .Id = r.Id,
                    .Local = r.Local,
                    .Responsavel = r.Responsavel
                    }).ToList()

        End Function

        ''' <summary>
        ''' Restores the process id from the parameter, because the DTO does not hold it.
        ''' </summary>
        Private Shared Function ConvertEstagiosFromDTO(source As IEnumerable(Of DL54_Estagio), idProcesso As Integer) As List(Of IdentOrmModel.DL54_Estagio)

            Return source.Select(Function(r) New IdentOrmModel.DL54_Estagio(r.Id, idProcesso, r.Local, r.Atividades, r.Competencias, r.Calendarizacao, r.Responsavel)).ToList()

        End Function

#End Region


        ''' <summary>
        ''' Verifica que medidas estão associadas ao aluno num determinado ano letivo
        ''' </summary>
        ''' <param name="anoLetivo"></param>
        ''' <param name="medidas">Lista com todas as medidas do aluno</param>
        ''' <returns>Flags com o estado do processo</returns>
        ''' <remarks>Não contempla a categoria de medidas universais</remarks>
        Friend Shared Function VerificaEstadoProcessoMedidas(anoLetivo As Integer, medidas As List(Of DL54_ProcessoMedidas)) As DL54_ProcessoCompletoEstadoMedidas

            ' Only decided measures outside the universal category are considered, so proposals
            ' never set any flag.
            Dim processo As New DL54_ProcessoCompletoEstadoMedidas

            Dim medidasDecididas = medidas.FindAll(Function(x) x.IdCategoria <> DL54_Medida_Categoria.Universais.Id AndAlso x.Decidida)

            processo.MedidasSeletivas = medidasDecididas.Any(Function(x) x.IdCategoria = DL54_Medida_Categoria.Seletivas.Id)
            processo.MedidasAdicionais = medidasDecididas.Any(Function(x) x.IdCategoria = DL54_Medida_Categoria.Adicionais.Id)

            ' When neither a selective nor an additional measure is decided, the detailed flags
            ' keep their defaults and the measure catalogue is not queried.
            If processo.MedidasSeletivas = False AndAlso processo.MedidasAdicionais = False Then
                Return processo
            Else

                ' Returns, for the year, the measure ids linked to each requested internal code. A
                ' code missing from the result leaves its flag untouched. Example: decided
                ' selective measure id 7, with 7 in the set for code 13, gives MedidasSeletivas
                ' and MedidaPIT both True.
                Dim cods = DL54_MedidasService.GetCodsInternosEMedidasAssociadas(anoLetivo, 12, 15, 14, 13)

                If cods.ContainsKey(12) Then processo.AdaptacoesSignificativas = medidasDecididas.Any(Function(x) cods(12).Contains(x.IdMedida))
                If cods.ContainsKey(13) Then processo.MedidaPIT = medidasDecididas.Any(Function(x) cods(13).Contains(x.IdMedida))
                If cods.ContainsKey(15) Then processo.DesenvolvimentoAutonomiaPessoalSocial = medidasDecididas.Any(Function(x) cods(15).Contains(x.IdMedida))
                If cods.ContainsKey(14) Then processo.EnsinoEstruturado = medidasDecididas.Any(Function(x) cods(14).Contains(x.IdMedida))

            End If
            Return processo

        End Function

        ''' <summary>
        ''' Produces one entry per catalogue measure, not per student measure. Measures the process
        ''' lacks keep default Id, Proposta, Decidida and Fundamentacao. Student measures whose id
        ''' is not in the catalogue list are dropped.
        ''' </summary>
        Private Shared Function BuildMedidasProcesso(idProcesso As Integer, medidas As List(Of IdentOrmModel.DL54_Medida), medidasDoAluno As List(Of IdentOrmModel.DL54_ProcessoMedidas)) As List(Of DL54_ProcessoMedidas)

            Dim l = New List(Of DL54_ProcessoMedidas)

            Dim medidasPorId = medidasDoAluno.ToLookup(Function(x) x.IdMedida)

            Dim mp As IdentOrmModel.DL54_ProcessoMedidas

            For Each medida In medidas
                Dim m As DL54_ProcessoMedidas = New DL54_ProcessoMedidas() With
                                                         {
                                                             .IdProcesso = idProcesso,
                                                             .IdMedida = medida.Id,
                                                             .IdCategoria = medida.IdCategoria,
                                                             .Descricao = medida.Descricao,
                                                             .Ordem = medida.Ordem
                                                          }

                ' A lookup returns an empty sequence for a missing key, so FirstOrDefault yields
                ' Nothing instead of throwing. With duplicate rows for one measure, only the first
                ' is used.
                mp = medidasPorId(medida.Id).FirstOrDefault()
                If mp IsNot Nothing Then
                    m.Id = mp.Id
                    m.Proposta = mp.Proposta
                    m.Decidida = mp.Decidida
                    m.Fundamentacao = mp.Fundamentacao
                End If

                l.Add(m)

            Next

            Return l

        End Function


        ''' <summary>
        ''' UpdateOnly writes just the three listed columns on the row with this id. Every other
        ''' field of the new object is ignored, so nothing else on the process is reset. The flag is
        ''' only ever set to True.
        ''' </summary>
        Public Shared Sub AssociarRTP(idProcesso As Integer, user As String, ip As String)
            Dim userAndIp = BuildUserAndIp(user, ip)
            IdentDataConnection.UpdateOnly(Of IdentOrmModel.DL54_Processo)(
                                     New IdentOrmModel.DL54_Processo With {.RTP = True, .ModifiedBy = userAndIp, .ModifiedOn = Now},
                                    Function(x) New With {x.RTP, x.ModifiedBy, x.ModifiedOn},
                                    Function(z) z.Id = idProcesso)
        End Sub

        ''' <summary>
        ''' Same partial update as AssociarRTP, but for the PEI flag.
        ''' </summary>
        Public Shared Sub AssociarPEI(idProcesso As Integer, user As String, ip As String)
            Dim userAndIp = BuildUserAndIp(user, ip)
            IdentDataConnection.UpdateOnly(Of IdentOrmModel.DL54_Processo)(
                                     New IdentOrmModel.DL54_Processo With {.PEI = True, .ModifiedBy = userAndIp, .ModifiedOn = Now},
                                    Function(x) New With {x.PEI, x.ModifiedBy, x.ModifiedOn},
                                    Function(z) z.Id = idProcesso)
        End Sub

        ''' <summary>
        ''' Same partial update as AssociarRTP, but for the PIT flag.
        ''' </summary>
        Public Shared Sub AssociarPIT(idProcesso As Integer, user As String, ip As String)
            Dim userAndIp = BuildUserAndIp(user, ip)
            IdentDataConnection.UpdateOnly(Of IdentOrmModel.DL54_Processo)(
                                     New IdentOrmModel.DL54_Processo With {.PIT = True, .ModifiedBy = userAndIp, .ModifiedOn = Now},
                                    Function(x) New With {x.PIT, x.ModifiedBy, x.ModifiedOn},
                                    Function(z) z.Id = idProcesso)
        End Sub


#Region "Lista de Sinalizacoes"

        ''' <summary>
        ''' Wraps the single row in a list so the bulk builder can fill in student name and class
        ''' data. Returns Nothing when the builder skips that student for lacking either.
        ''' </summary>
        Public Shared Function GetSinalizacao(idSinalizacao As Integer) As DL54_Sinalizacao
            Dim sinalizacao = IdentDataConnection.GetByID(Of IdentOrmModel.DL54_Sinalizacao)(idSinalizacao)
            Dim sinalizacoes = {sinalizacao}

            Return BuildSinalizacoes(sinalizacao.AnoLetivo, sinalizacoes.ToList).FirstOrDefault
        End Function

        ''' <summary>
        ''' With a professor id, the signallings are narrowed by the students returned for that
        ''' professor in that year. Without one, every signalling of the year is listed.
        ''' </summary>
        Public Shared Function GetAlunosPropostos_V2(anoLetivo As Integer, idProfessor As Integer?) As List(Of DL54_Sinalizacao)

            Dim dbModels As List(Of IdentOrmModel.DL54_Sinalizacao)
            If idProfessor IsNot Nothing Then
                Dim idsAlunos = DL54_Service_PorAplicacao.GetIdsAlunosProfessorOuDT(idProfessor.Value, anoLetivo)
                dbModels = GetSinalizacoesFromDB(anoLetivo, idProfessor.Value, idsAlunos)
            Else
                dbModels = GetSinalizacoesFromDB(anoLetivo)
            End If

            Return BuildSinalizacoes(anoLetivo, dbModels)


        End Function


        ''' <summary>
        ''' A null or empty input gives an empty list. Rows whose student has no class data or no
        ''' name entry are skipped silently, so the output can be shorter than the input.
        ''' </summary>
        Private Shared Function BuildSinalizacoes(anoLetivo As Integer, dbModels As List(Of IdentOrmModel.DL54_Sinalizacao)) As List(Of DL54_Sinalizacao)
            Dim l = New List(Of DL54_Sinalizacao)

            If dbModels Is Nothing OrElse Not dbModels.Any() Then
                Return l
            End If

            ' Names and class data are fetched in bulk once for all students, rather than per
            ' signalling.
            Dim idsAlunos = dbModels.Distinct(Function(x) x.IdAluno).ToList()
            Dim hashNomesAlunos = UtilService.HashNomesAlunos(idsAlunos)
            Dim hashDadosTurmas = DL54_Service_PorAplicacao.GetTurmasAlunos(idsAlunos, anoLetivo)

            For Each m In dbModels
                If Not hashDadosTurmas.ContainsKey(m.IdAluno) Then
                    Continue For
                End If
                Dim dadosTurma = hashDadosTurmas(m.IdAluno)

                If Not hashNomesAlunos.ContainsKey(m.IdAluno) Then
                    Continue For
                End If
                Dim nomeAluno = hashNomesAlunos(m.IdAluno)

                Dim dto = New DL54_Sinalizacao(m.Id, m.AnoLetivo, m.IdAluno, nomeAluno, dadosTurma.DadosTurma, m.Data, m.IdProfessor, m.IdUtilizador)

                l.Add(dto)

            Next

            Return l
        End Function


        ''' <summary>
        ''' Returns all signallings of the year, with no filter on professor or student.
        ''' </summary>
        Private Shared Function GetSinalizacoesFromDB(anoLetivo As Integer) As List(Of IdentOrmModel.DL54_Sinalizacao)
            Return IdentDataConnection.Select(Of IdentOrmModel.DL54_Sinalizacao)(Function(x) x.AnoLetivo = anoLetivo)

        End Function

#End Region

        ''' <summary>
        ''' Fire-and-forget. The caller does not wait, and exceptions raised inside the task never
        ''' reach the caller. Recipients are the coordinator valid today and the user of the
        ''' student's class director. Each is added only when the resolved id is above zero, and
        ''' nothing is sent when neither resolves.
        ''' </summary>
        Private Shared Sub NotifySinalizacao(idSinalizacao As Integer)
            Task.Factory.StartNew(
                Sub()

                    Dim sinalizacao = GetSinalizacao(idSinalizacao)
                    If sinalizacao Is Nothing Then
                        Return
                    End If

                    Dim idsDestinatarios = New List(Of Integer)

                    ' This local shadows Now. Only its date part is used, to pick the coordinator
                    ' valid on that day.
                    Dim now = DateTime.Now

                    Dim idCoordenadorEMAEI = DL54_EquipaEMAEIService.GetIdUtilizadorCoordenadorEMAEI(now.Date)
                    If idCoordenadorEMAEI > 0 Then
                        idsDestinatarios.Add(idCoordenadorEMAEI)
                    End If

                    ' The director is found from the class data GetSinalizacao loaded, then
                    ' converted to a user id. Zero or less means no director user.
                    Dim idDT = GLOBAL_.TurmaService.GetIdDirectorTurma(sinalizacao.DadosTurma.Aplicacao, sinalizacao.DadosTurma.IdTurma)
                    Dim idUtilizadorDT = EnsinoBasico.UtilizadoresService.GetIdUtilizador(idDT)

                    If idUtilizadorDT > 0 Then
                        idsDestinatarios.Add(idUtilizadorDT)
                    End If

                    If idsDestinatarios.Count = 0 Then
                        Return
                    End If

                    Dim utilizadorService = New GLOBAL_.UtilizadorService()
                    ' Names the user who made the proposal rather than the professor stored on the
                    ' signalling.
                    Dim nomeSinalizador = utilizadorService.GetRealUserName(sinalizacao.IdUtilizadorProposta)

                    Dim titulo = "DL54 - nova sinalização"
                    Dim msg = "{0} sinalizou o aluno {1} da turma {2}.".FormatWith(nomeSinalizador, sinalizacao.AlunoNome, sinalizacao.DadosTurma.NomeTurmaComAno)

                    Dim mm = New GLOBAL_.Mensagens.MensagensService()
                    mm.EnviaMensagemByGalmelio(idsDestinatarios, titulo, msg)

                End Sub)
        End Sub

        ''' <summary>
        ''' Filters on decided measures only and leaves the proposal flag unfiltered.
        ''' </summary>
        Public Shared Function GetMedidasAlunosDecididas(anoLetivo As Integer, idsAlunos As List(Of Integer)) As List(Of DL54_MedidaAlunoSimples)
            Return GetMedidasAlunos(anoLetivo, idsAlunos, True, Nothing)
        End Function

        ''' <summary>
        ''' An empty id list returns at once, because the IN clause would otherwise be empty. A null
        ''' filter flag adds no condition, while True or False is written as 1 or 0.
        ''' </summary>
        Private Shared Function GetMedidasAlunos(anoLetivo As Integer, idsAlunos As List(Of Integer), decididas As Boolean?, propostas As Boolean?) As List(Of DL54_MedidaAlunoSimples)
            If idsAlunos.Count = 0 Then
                Return New List(Of DL54_MedidaAlunoSimples)
            End If

            Using db = IdentDataConnection.DBFactory.OpenDbConnection()

                ' {0} receives the year and {1} the comma-separated student ids. The optional
                ' conditions are appended before String.Format fills them.
                Dim query = "select p.IdAluno,pm.IdProcesso,pm.IdMedida,m.Descricao,m.IdCategoria,m.Ordem,pm.Decidida,pm.Proposta  from dl54_ProcessoMedidas pm join dl54_medida m on pm.IdMedida= m.Id join DL54_Processo p on pm.IdProcesso = p.Id Where p.AnoLetivo={0} AND IdAluno in ({1}) "

                If decididas.HasValue Then
                    query &= " AND pm.Decidida= " & If(decididas.Value, 1, 0)
                End If
                If propostas.HasValue Then
                    query &= " AND pm.Proposta= " & If(propostas.Value, 1, 0)
                End If

                Dim q = String.Format(query, anoLetivo, idsAlunos.ToCsv())

                Dim lista = db.SqlList(Of DL54_MedidaAlunoSimples)(q)

                ' Grouping by category means FromID runs once per distinct category, not once per
                ' row.
                For Each g_cat In lista.GroupBy(Function(x) x.IdCategoria)
                    Dim categoria = DL54_Medida_Categoria.FromID(g_cat.First.IdCategoria)

                    For Each m In g_cat
                        m.Categoria = categoria.Descricao
                        m.CategoriaPlural = categoria.DescricaoPlural
                    Next

                Next

                Return lista
            End Using

        End Function

        ''' <summary>
        ''' Same select as GetMedidasAlunos, but filtered on process ids instead of year and
        ''' student. Execution and category labels are delegated to GetMedidasAlunosFromDB.
        ''' </summary>
        Private Shared Function GetMedidasAlunosPorIdProcesso(idsProcessos As List(Of Integer), decididas As Boolean?, propostas As Boolean?) As List(Of DL54_MedidaAlunoSimples)
            If idsProcessos.Count = 0 Then
                Return New List(Of DL54_MedidaAlunoSimples)
            End If

            Dim query = "select p.IdAluno,pm.IdProcesso, pm.IdMedida,m.Descricao,m.IdCategoria,m.Ordem,pm.Decidida,pm.Proposta  from dl54_ProcessoMedidas pm join dl54_medida m on pm.IdMedida= m.Id join DL54_Processo p on pm.IdProcesso = p.Id Where pm.IdProcesso in ({0}) "

            If decididas.HasValue Then
                query &= " AND pm.Decidida= " & If(decididas.Value, 1, 0)
            End If
            If propostas.HasValue Then
                query &= " AND pm.Proposta= " & If(propostas.Value, 1, 0)
            End If

            Dim q = String.Format(query, idsProcessos.ToCsv)

            Return GetMedidasAlunosFromDB(q)
        End Function

        ''' <summary>
        ''' An empty query gives an empty list without touching the database. Otherwise rows get
        ''' category labels, with FromID looked up once per category.
        ''' </summary>
        Private Shared Function GetMedidasAlunosFromDB(query As String) As List(Of DL54_MedidaAlunoSimples)
            If String.IsNullOrEmpty(query) Then
                Return New List(Of DL54_MedidaAlunoSimples)
            End If

            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                Dim lista = db.SqlList(Of DL54_MedidaAlunoSimples)(query)

                For Each g_cat In lista.GroupBy(Function(x) x.IdCategoria)
                    Dim categoria = DL54_Medida_Categoria.FromID(g_cat.First.IdCategoria)

                    For Each m In g_cat
                        m.Categoria = categoria.Descricao
                        m.CategoriaPlural = categoria.DescricaoPlural
                    Next

                Next

                Return lista
            End Using

        End Function

        ''' <summary>
        ''' Single-process wrapper. Returns Nothing when the process does not exist.
        ''' </summary>
        Public Shared Function GetDadosReportIdentificacaoNecessidades(idProcesso As Integer) As DL54_IdentificacaoNecessidades
            Return GetDadosReportIdentificacaoNecessidades(New Integer() {idProcesso}.ToList).FirstOrDefault
        End Function

        ''' <summary>
        ''' Builds one report row per existing process joined with its signalling. It loads the
        ''' measures of all processes in a single query and resolves signaller names in two bulk
        ''' lookups.
        ''' </summary>
        Public Shared Function GetDadosReportIdentificacaoNecessidades(idsProcessos As List(Of Integer)) As List(Of DL54_IdentificacaoNecessidades)

            Dim dataset As List(Of DL54_IdentificacaoNecessidades) = New List(Of DL54_IdentificacaoNecessidades)

            If idsProcessos.Count = 0 Then
                Return dataset
            End If

            Using dbTrans = IdentDataConnection.DBFactory.OpenDbConnection()
                Dim sql = String.Format("Select s.IdProfessor, s.IdUtilizador, s.Data DataSinalizacao, p.Id IdProcesso, p.IdAluno,p.Fundamentacao, p.EstrategiasDificuldades " &
                                        "From DL54_Processo p Join DL54_Sinalizacao s on s.Id= p.IdSinalizacao " &
                                        "Where p.Id in ({0}) ",
                                        idsProcessos.ToCsv)

                dataset = dbTrans.SqlList(Of DL54_IdentificacaoNecessidades)(sql)

                If dataset.Count = 0 Then
                    Return dataset
                End If

            End Using
            ' Medidas
            Dim medidaPorIdProcesso = GetMedidasAlunosPorIdProcesso(idsProcessos, Nothing, Nothing).ToLookup(Function(x) x.IdProcesso)

            ' Professor names are needed only for rows signalled by a professor, meaning
            ' IdProfessor above zero.
            Dim idsProfessores = dataset.Where(Function(x) x.IdProfessor > 0).Select(Function(z) z.IdProfessor).Distinct.ToList
            Dim hashNomesProfessores = New Dictionary(Of Integer, String)
            If idsProfessores.Count > 0 Then
                'Hash dos nomes dos professores
                hashNomesProfessores = TalroZo.EnsinoBasico.UtilService.HashNomesProfessores(idsProfessores)
            End If

            ' User names are fetched only for rows with no professor. A professor row whose name
            ' is missing therefore falls back to the user lookup, which finds a name only when the
            ' same user id also signalled a row without a professor.
            Dim idsUtilizador = dataset.Where(Function(x) x.IdProfessor = 0).Select(Function(z) z.IdUtilizador).Distinct.ToList
            Dim hashNomesUtilizadores = New Dictionary(Of Integer, String)
            If idsUtilizador.Count > 0 Then
                'Hash dos nomes dos utilizadores
                hashNomesUtilizadores = GLOBAL_.UtilizadorService.HashNomesUtilizadores(idsUtilizador)
            End If

            For Each m In dataset

                ' A process with no measure rows keeps NomeSinalizador and Medidas unset but still
                ' appears in the result.
                If medidaPorIdProcesso.Contains(m.IdProcesso) = False Then
                    Continue For
                End If

                If m.IdProfessor > 0 AndAlso hashNomesProfessores.ContainsKey(m.IdProfessor) Then
                    m.NomeSinalizador = hashNomesProfessores(m.IdProfessor)
                ElseIf hashNomesUtilizadores.ContainsKey(m.IdUtilizador) Then
                    m.NomeSinalizador = hashNomesUtilizadores(m.IdUtilizador)
                End If

                m.Medidas = New List(Of DL54_MedidaAlunoSimples)
                Dim medidasProcesso = medidaPorIdProcesso(m.IdProcesso).ToList

                If medidasProcesso.Count > 0 Then
                    ' Proposed measures take priority. Example: measures A proposed and B decided
                    ' give [A]; B decided alone gives [B]; a measure with neither flag gives an
                    ' empty list.
                    If medidasProcesso.Any(Function(x) x.Proposta) Then
                        m.Medidas = medidasProcesso.Where(Function(x) x.Proposta).ToList()
                    Else
                        m.Medidas = medidasProcesso.Where(Function(x) x.Decidida).ToList()
                    End If
                End If

            Next

            Return dataset
        End Function

#Region "Utils"

        ''' <summary>
        ''' The combined string is what Save and the Associar methods record as the modifying user.
        ''' </summary>
        Private Shared Function BuildUserAndIp(user As String, ip As String) As String
            Return UtilService.BuildBySubSonic(user, ip, 250)
        End Function

#End Region

    End Class
End Namespace
