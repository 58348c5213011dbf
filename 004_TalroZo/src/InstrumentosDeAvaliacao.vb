' Reads and writes assessment instrument bookings stored as ProfessorTeste rows, pairing each row
' with an instrument model from ModelosDeInstrumentosDeAvaliacao by instrument code. Marcacoes and
' Marcacao turn rows into InstrumentoParaAvaliar objects and then attach their grades through
' PreencheAvaliacoesInstrumentos or AvaliacoesInstrumentoInstrumento. InstrumentosResultados
' flattens those bookings into one result per non-blank grade, scaled by 20 or 100 according to
' the class's teaching level. Marca logs the stored state of an existing row, overwrites and saves
' the row, and then saves each grade through the Avaliacoes V3 API; ApagaNota deletes a single
' grade through that same API.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports SubSonic
Imports SubSonic.Extensions
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports TalroZo.EnsinoBasico

Partial Public Class InstrumentosDeAvaliacao

    ''' <summary>
    ''' Copies a changed instrument description into every booking with the given instrument code
    ''' whose class belongs to the given school year. It runs up to two updates. The first covers
    ''' the DALENSINOBASICO classes and passes AplicacaoOrigem 2. The second covers the classes
    ''' listed by TurmaService and passes AplicacaoOrigem 1; it runs only when the profissional
    ''' subsystem exists.
    ''' </summary>
    Public Shared Sub AtualizaDescricaoInstrumentoNaMarcacao(codigoIntrumento As String, descricaoInstrumento As String, anoLetivo As Integer)
        ' FormatWith fills placeholders {0}-{5} with table and column names and fills {4} with the
        ' joined class ids. Caller-supplied text reaches the statement only through the @pDescr,
        ' @pCod and @pApp parameters.
        Dim sqlUpdateDescricao = " UPDATE {0} SET {1} = @pDescr WHERE {2} = @pCod AND {3} IN ({4}) AND {5} = @pApp "

        Dim idsTurmaEnsinoBasico = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                                    .From(DALENSINOBASICO.Turma.Schema) _
                                    .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                    .ExecuteDataSet().Tables(0).Distinct(DALENSINOBASICO.Turma.Columns.Pk_Turma)

        ' An empty id list would produce "IN ()", which is not valid SQL, so no update runs for a
        ' year that has no classes.
        If idsTurmaEnsinoBasico.Any()
            Dim idsTurmaAsCSV = idsTurmaEnsinoBasico.Select(Function(x) x.ToString).ToCsv()
            Dim sqlUpdate = sqlUpdateDescricao.FormatWith(DALENSINOBASICO.Tables.ProfessorTeste, DALENSINOBASICO.ProfessorTeste.Columns.DescricaoInstrumento, _
                                                      DALENSINOBASICO.ProfessorTeste.Columns.CodigoInstrumento, DALENSINOBASICO.ProfessorTeste.Columns.Fk_Turma, idsTurmaAsCSV, _
                                                      DALENSINOBASICO.ProfessorTeste.Columns.AplicacaoOrigem)
            SQL.x(BdItem.EnsinoBasico, sqlUpdate, SQL.Parameter(Of String)("pDescr", descricaoInstrumento), _
                  {SQL.Parameter(Of String)("pCod", codigoIntrumento), SQL.Parameter(Of Integer)("pApp", 2)})
        End If

        If SubSistema.TemProfissional

            Dim turmaServ As New BriteRix.DAL.TurmaService()
            Dim lstTurmas As List(Of BriteRix.DALDTOs.DTOTurmas)
            ' The class list comes from the profissional data layer, so its ids are matched
            ' against ProfessorTeste.Fk_Turma in the same table as the first update.
            lstTurmas = turmaServ.DaListaTurmasDisponiveis(1, anoLetivo, 2)
            If (Not IsNothing(lstTurmas)) Then
                If Not IsNothing(lstTurmas) AndAlso lstTurmas.Any Then
                    Dim idsTurmaAsCSV = lstTurmas.Distinct(Function(x) x.PK_Turma).ToCsv()
                    Dim sqlUpdate = sqlUpdateDescricao.FormatWith(DALENSINOBASICO.Tables.ProfessorTeste, DALENSINOBASICO.ProfessorTeste.Columns.DescricaoInstrumento, _
                                                          DALENSINOBASICO.ProfessorTeste.Columns.CodigoInstrumento, DALENSINOBASICO.ProfessorTeste.Columns.Fk_Turma, idsTurmaAsCSV, _
                                                          DALENSINOBASICO.ProfessorTeste.Columns.AplicacaoOrigem)
                    SQL.x(BdItem.EnsinoBasico, sqlUpdate, SQL.Parameter(Of String)("pDescr", descricaoInstrumento), _
                      {SQL.Parameter(Of String)("pCod", codigoIntrumento), SQL.Parameter(Of Integer)("pApp", 1)})
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the bookings for one class, subject, module, option group and application origin,
    ''' together with their grades. A row matches a requested subject type when its
    ''' Fk_TipoDisciplina equals that type or is null, so untyped rows appear under every type.
    ''' </summary>
    Public Shared Function Marcacoes(idTurma As Integer,
                                     idDisciplina As Integer,
                                     idModulo As Integer,
                                     idGrupoOpcaoDisciplinar As Integer,
                                     idTipoDisciplina As Integer,
                                     idsOfertaTurno As IEnumerable(Of Integer),
                                     anoLetivo As Integer,
                                     AplicacaoOrigem As AppItem) As IEnumerable(Of InstrumentoParaAvaliar)

        ' The bag is returned as the result, and a ConcurrentBag does not enumerate in insertion
        ' order, so callers must not rely on the order of the bookings.
        Dim _marcacoes = New Concurrent.ConcurrentBag(Of InstrumentoParaAvaliar)

        Dim modelos As New ModelosDeInstrumentosDeAvaliacao(anoLetivo)

        ' AndExpression and CloseExpression group the type test as (Fk_TipoDisciplina = id OR
        ' Fk_TipoDisciplina IS NULL), and that group is ANDed with the other filters; without the
        ' grouping the OR would widen the whole WHERE clause.
        Dim professorTestes = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ProfessorTeste.Schema) _
                                                         .Where(DALENSINOBASICO.ProfessorTeste.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                                                         .And(DALENSINOBASICO.ProfessorTeste.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                                         .And(DALENSINOBASICO.ProfessorTeste.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupoOpcaoDisciplinar) _
                                                         .And(DALENSINOBASICO.ProfessorTeste.Columns.Fk_Modulo).IsEqualTo(idModulo) _
                                                         .And(DALENSINOBASICO.ProfessorTeste.Columns.AplicacaoOrigem).IsEqualTo(CInt(AplicacaoOrigem)) _
                                                         .AndExpression(DALENSINOBASICO.ProfessorTeste.Columns.Fk_TipoDisciplina).IsEqualTo(idTipoDisciplina) _
                                                         .Or(DALENSINOBASICO.ProfessorTeste.Columns.Fk_TipoDisciplina).IsNull _
                                                         .CloseExpression().ExecuteAsCollection(Of DALENSINOBASICO.ProfessorTesteCollection)()

        Dim lstInstrumentos = modelos.GetInstrumentos()
        ' A lookup tolerates duplicate codes, and indexing it with a missing code gives an empty
        ' sequence rather than an exception. FirstOrDefault therefore yields the first model, or
        ' Nothing when no model has that code.
        Dim dictinstrumento = lstInstrumentos.ToLookup(Function(x) x.CodigoInstrumento)

        For Each pt In professorTestes
            ' The row is copied to a local before it is used in the initializer below.
            Dim x = pt
            Dim instrumento = dictinstrumento(x.CodigoInstrumento).FirstOrDefault
            ' When no model of the year has this code, a model is built from the row's own code
            ' and description, so Modelo is never Nothing in the result.
            If instrumento Is Nothing Then
                instrumento = New ModelosDeInstrumentosDeAvaliacao.Instrumento With {
                    .CodigoInstrumento = x.CodigoInstrumento,
                    .Nome = x.DescricaoInstrumento
                }
            End If

            Dim marcacao As InstrumentoParaAvaliar = New InstrumentoParaAvaliar With {
                .ID = x.Pk_ProfessorTeste,
                .Data = x.Data,
                .IDProfessor = x.Fk_Professor,
                .IDTipoAvaliacao = x.Fk_TipoAvaliacao,
                .IDTurma = x.Fk_Turma,
                .IDDisciplina = x.Fk_Disciplina,
                .IDGrupoOpcaoDisciplinar = x.Fk_GrupoOpcaoDisciplinar,
                .IDTipoDisciplina = x.Fk_TipoDisciplina,
                .Observacoes = x.Observacoes,
                .Peso = x.Peso,
                .Modelo = instrumento,
                .IDDominio = x.Fk_Dominio,
                .IDModulo = x.Fk_Modulo,
                .AplicacaoOrigem = CType(x.AplicacaoOrigem, AppItem),
                .PublicarObs = x.PublicarObservacao,
                .IDAno = x.Fk_Ano
            }

            _marcacoes.Add(marcacao)
        Next

        ' Grades are filled only after every booking has been added, because the helper receives
        ' the whole collection together with the shift offer ids.
        PreencheAvaliacoesInstrumentos(_marcacoes, idsOfertaTurno)
        Return _marcacoes
    End Function

    ''' <summary>
    ''' Builds one booking from its primary key, using the same field mapping and model fallback as
    ''' Marcacoes.
    ''' </summary>
    Public Shared Function Marcacao(idInstrumento As Integer, anoLetivo As Integer) As InstrumentoParaAvaliar
        Dim _marcacao As InstrumentoParaAvaliar
        Dim professorTeste As New DALENSINOBASICO.ProfessorTeste(idInstrumento)
        Dim modelos As New ModelosDeInstrumentosDeAvaliacao(anoLetivo)
        ' This is a linear search over the year's models. The If(instrumento, ...) below
        ' substitutes a model built from the row's code and description when no model matches.
        Dim instrumento = modelos.GetInstrumentos.FirstOrDefault(Function(x) x.CodigoInstrumento = professorTeste.CodigoInstrumento)

        _marcacao = New InstrumentoParaAvaliar With {
            .ID = professorTeste.Pk_ProfessorTeste,
            .Data = professorTeste.Data,
            .IDProfessor = professorTeste.Fk_Professor,
            .IDTipoAvaliacao = professorTeste.Fk_TipoAvaliacao,
            .IDTurma = professorTeste.Fk_Turma,
            .IDDisciplina = professorTeste.Fk_Disciplina,
            .IDGrupoOpcaoDisciplinar = professorTeste.Fk_GrupoOpcaoDisciplinar,
            .IDTipoDisciplina = professorTeste.Fk_TipoDisciplina,
            .Observacoes = professorTeste.Observacoes,
            .Peso = professorTeste.Peso,
            .Modelo = If(instrumento, New ModelosDeInstrumentosDeAvaliacao.Instrumento With {.CodigoInstrumento = professorTeste.CodigoInstrumento, .Nome = professorTeste.DescricaoInstrumento}),
            .IDDominio = professorTeste.Fk_Dominio,
            .IDModulo = professorTeste.Fk_Modulo,
            .AplicacaoOrigem = CType(professorTeste.AplicacaoOrigem, AppItem),
            .PublicarObs = professorTeste.PublicarObservacao,
            .IDAno = professorTeste.Fk_Ano
        }



        ' An empty list is passed where Marcacoes passes the caller's shift offer ids.
        _marcacao.Notas = AvaliacoesInstrumentoInstrumento(_marcacao, New List(Of Integer))

        Return _marcacao
    End Function

    ''' <summary>
    ''' Loads the bookings with Marcacoes and hands them to the overload below, which turns them
    ''' into flat results.
    ''' </summary>
    Public Shared Function InstrumentosResultados(idTurma As Integer, idDisciplina As Integer, idModulo As Integer,
                                                  idGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer,
                                                  idsOfertaTurno As IEnumerable(Of Integer), anoLetivo As Integer, AplicacaoOrigem As AppItem) As List(Of InstrumentoResultado)


        Dim marcacoes = InstrumentosDeAvaliacao.Marcacoes(idTurma, idDisciplina, idModulo, idGrupoOpcaoDisciplinar, idTipoDisciplina, idsOfertaTurno, anoLetivo, AplicacaoOrigem)
        Return InstrumentosResultados(idTurma, marcacoes, AplicacaoOrigem)
    End Function

    Public Shared Function InstrumentosResultados(idTurma As Integer, marcacoes As IEnumerable(Of InstrumentoParaAvaliar), AplicacaoOrigem As AppItem) As List(Of InstrumentoResultado)
        Dim lstResultados As New List(Of InstrumentoResultado)

        ' Mention-type bookings and bookings with IDDominio 0 produce no results.
        Dim instrumentosSemMencao As IEnumerable(Of InstrumentoParaAvaliar) = marcacoes.Where(Function(x) x.IDTipoAvaliacao <> TipoAvaliacaoInstrumentos.Mencao.ID AndAlso x.IDDominio <> 0)

        Dim nivelEnsLst = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AplicacaoOrigem)

        ' When no teaching level is found for the class, the result is an empty list instead of an
        ' exception.
        If Not nivelEnsLst.Any() Then Return lstResultados
        Dim nivelEns = nivelEnsLst.FirstOrDefault

        If nivelEns Is Nothing Then Return lstResultados

        ' Only the first teaching level returned for the class is considered. If it is one of the
        ' levels that use 0-20 marks, GetNotaBaseCem receives 20 as its divisor; otherwise it
        ' receives 100.
        Dim usaZeroVinte As Boolean = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Any(Function(x) x = nivelEns)
        Dim div As Integer = If(usaZeroVinte, 20, 100)

        For Each marcacao As InstrumentoParaAvaliar In instrumentosSemMencao
            ' Bookings without a model are skipped, because each result takes its Codigo from the
            ' model.
            If marcacao.Modelo Is Nothing Then Continue For

            ' Blank or whitespace grades are ignored, so a booking contributes one result per
            ' student who has a grade.
            For Each nota In marcacao.Notas.Where(Function(x) Not String.IsNullOrWhiteSpace(x.Nota))
                lstResultados.Add(New InstrumentoResultado With {
                                  .Codigo = marcacao.Modelo.CodigoInstrumento,
                                  .Data = marcacao.Data,
                                  .IDDisciplina = marcacao.IDDisciplina,
                                  .IDDominio = marcacao.IDDominio,
                                  .IDTipoAvaliacao = marcacao.IDTipoAvaliacao,
                                  .NotaBaseCem = nota.GetNotaBaseCem(marcacao.IDTipoAvaliacao, div),
                                  .Processo = nota.Processo
                    })
            Next
        Next

        Return lstResultados
    End Function


    ''' <summary>
    ''' Returns the dictionary that AlunoService.DaIdsAlunoPelosProcessos builds for the given
    ''' process numbers, always passing 1 as the second argument.
    ''' </summary>
    Public Shared Function HelperProcesso(iProcesso As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim _alunoServ As New EnsinoBasico.AlunoService
        Return _alunoServ.DaIdsAlunoPelosProcessos(iProcesso, 1)
    End Function

    ''' <summary>
    ''' Saves a booking and its grades. The class of the booking's own subsystem supplies the school
    ''' year and the year of study. For an existing row, a log is written from the values stored
    ''' before this call. The row is then overwritten from instrumentoAvaliar and saved. Each grade
    ''' is then written through the Avaliacoes V3 API, and the new ids are written back into the
    ''' object that is returned.
    ''' </summary>
    Public Shared Function Marca(instrumentoAvaliar As InstrumentoParaAvaliar, idAnoRegular As Integer, user As String, ip As String) As InstrumentoParaAvaliar

        Dim logServ As New EnsinoBasico.LogService(user, ip)
        ' When instrumentoAvaliar.ID matches no row, the object is new: no log is written, and
        ' saving inserts it.
        Dim professorTeste As New DALENSINOBASICO.ProfessorTeste(instrumentoAvaliar.ID)
        Dim anoLectivo As Integer
        Dim idAnoEscolar As Integer
        Dim idModulo As Integer
        Dim idAnoInstrumento As Integer

        ' For a profissional booking without the profissional subsystem, the school year and the
        ' year of study are both 0.
        If instrumentoAvaliar.AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional() Then
                Dim turmaPrf As New BriteRix.DAL.Turma(instrumentoAvaliar.IDTurma)
                anoLectivo = turmaPrf.AnoLectivo
                idAnoEscolar = turmaPrf.Fk_Ano
            Else
                anoLectivo = 0
                idAnoEscolar = 0
            End If
        Else
            Dim turma As New DALENSINOBASICO.Turma(instrumentoAvaliar.IDTurma)
            anoLectivo = turma.AnoLectivo
            idAnoEscolar = turma.Fk_Ano
            ' Only this branch sets idAnoInstrumento. A positive idAnoRegular takes precedence
            ' over the class's year; in both profissional cases the value stays 0, and that 0 is
            ' saved to Fk_Ano below.
            idAnoInstrumento = If(idAnoRegular > 0, idAnoRegular, idAnoEscolar)
        End If

        ' The log must be built before the assignments further down, because it reads the row's
        ' stored values to record the state before this change.
        If Not professorTeste.IsNew Then
            Dim log As New EnsinoBasico.Log.InstrumentoDeAvaliacaoMarcado
            Dim logDTO As New EnsinoBasico.Log.InstrumentoDeAvaliacaoMarcado.DTO()
            Dim appOrigem As AppItem

            Dim turmaDesignacao As String
            Dim anoEscolar As String
            Dim disciplinaNome As String
            Dim tipoDisciplina As String

            ' The origin, class, subject and module in the log come from the stored row, which may
            ' differ from the incoming instrumentoAvaliar.
            appOrigem = professorTeste.AplicacaoOrigem

            If professorTeste.AplicacaoOrigem = AppItem.Profissional Then
                ' The configuration is read for Fk_Escola 1, and its AnoCurricular123 flag selects
                ' how the curricular year is described.
                Dim anoCurricular122 As Boolean = (New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, 1)).AnoCurricular123
                Dim turmaPrf As New BriteRix.DAL.Turma(professorTeste.Fk_Turma)
                Dim disciplinaPrf As New BriteRix.DAL.Disciplina(professorTeste.Fk_Disciplina)
                turmaDesignacao = turmaPrf.Designacao
                anoEscolar = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(turmaPrf.Fk_Ano, anoCurricular122)
                disciplinaNome = disciplinaPrf.NomeExtenso
                tipoDisciplina = ""
                idModulo = professorTeste.Fk_Modulo
            Else
                Dim turmaEn As New DALENSINOBASICO.Turma(professorTeste.Fk_Turma)
                Dim nomeAno As New DALIDENT.NomeAnoEscolar(turmaEn.Fk_Ano)
                Dim disciplinaBasico As New DALENSINOBASICO.Disciplina(professorTeste.Fk_Disciplina)
                Dim tipoDisciplinaSecund As New DALENSINOBASICO.TipoDisciplinaSecundario(professorTeste.Fk_TipoDisciplina)
                turmaDesignacao = turmaEn.Designacao
                anoEscolar = nomeAno.NomeAbreviadoParaTurma
                disciplinaNome = disciplinaBasico.NomeExtenso
                tipoDisciplina = tipoDisciplinaSecund.Designacao
                ' Non-profissional bookings are logged with module 0 and with the secondary
                ' subject type's designation.
                idModulo = 0
            End If
            Dim professor As New DALIDENT.Professor(professorTeste.Fk_Professor)
            logDTO.OProfessor.IdProfessor = professorTeste.Fk_Professor
            logDTO.OProfessor.NomeProfessor = professor.Nome

            logDTO.ATurma.IdTurma = professorTeste.Fk_Turma
            logDTO.ATurma.DesignacaoTurma = turmaDesignacao
            logDTO.ATurma.Ano = anoEscolar
            logDTO.ATurma.IdAno = idAnoEscolar
            logDTO.ATurma.AnoLectivo = anoLectivo
            logDTO.ATurma.AplicacaoOrigem = appOrigem

            Dim GrupoOpcaoDisciplinar As New DALMISI.GrupoOpcaoDisciplinar(professorTeste.Fk_GrupoOpcaoDisciplinar)

            logDTO.ADisciplina.IdDisciplina = professorTeste.Fk_Disciplina
            logDTO.ADisciplina.Disciplina = disciplinaNome
            logDTO.ADisciplina.TipoDisciplina = tipoDisciplina
            logDTO.ADisciplina.GrupoOpcaoDisciplinar = GrupoOpcaoDisciplinar.Abreviatura
            logDTO.ADisciplina.IdModulo = idModulo
            logDTO.ADisciplina.AplicacaoOrigem = appOrigem

            logDTO.OInstrumento.IDDominio = professorTeste.Fk_Dominio
            logDTO.OInstrumento.CodigoInstrumento = professorTeste.CodigoInstrumento
            logDTO.OInstrumento.Data = professorTeste.Data
            logDTO.OInstrumento.Observacoes = professorTeste.Observacoes
            logDTO.OInstrumento.Peso = professorTeste.Peso
            logDTO.OInstrumento.IdTipoAvaliacao = professorTeste.Fk_TipoAvaliacao
            logDTO.OInstrumento.IdAnoInstrumento = idAnoInstrumento

            ' Unlike the row fields, the logged grades are the incoming ones from
            ' instrumentoAvaliar, not the stored ones.
            For Each nota In instrumentoAvaliar.Notas
                logDTO.OsAlunos.Add(New EnsinoBasico.Log.InstrumentoDeAvaliacaoMarcado.DTO.AlunoENota With {
                                    .Base = nota.Base,
                                    .DataSituacao = nota.DataSituacao,
                                    .Descricao = nota.Descricao,
                                    .FimIntervaloMensaoBaseCem = nota.FimIntervaloMensaoBaseCem,
                                    .ID = nota.ID,
                                    .IDAluno = nota.IDAluno,
                                    .IDInstrumentoAvaliar = nota.IDInstrumentoAvaliar,
                                    .InicioIntervaloMensaoBaseCem = nota.InicioIntervaloMensaoBaseCem,
                                    .Mencao = nota.Mencao,
                                    .Nome = nota.Nome,
                                    .Nota = nota.Nota,
                                    .Numero = nota.Numero,
                                    .Ordem = nota.Ordem,
                                    .Positiva = nota.Positiva,
                                    .Processo = nota.Processo,
                                    .Situacao = nota.Situacao
                                    })
            Next
            log.SetLog(logDTO, user, ip)
        End If

        ' Every stored field is overwritten from the caller's object. Modelo must not be Nothing
        ' here, because its code and name are read directly.
        professorTeste.Fk_Dominio = instrumentoAvaliar.IDDominio
        professorTeste.CodigoInstrumento = instrumentoAvaliar.Modelo.CodigoInstrumento
        professorTeste.DescricaoInstrumento = instrumentoAvaliar.Modelo.Nome
        professorTeste.Fk_Disciplina = instrumentoAvaliar.IDDisciplina
        professorTeste.Fk_TipoAvaliacao = instrumentoAvaliar.IDTipoAvaliacao
        professorTeste.Fk_TipoDisciplina = instrumentoAvaliar.IDTipoDisciplina
        professorTeste.Fk_GrupoOpcaoDisciplinar = instrumentoAvaliar.IDGrupoOpcaoDisciplinar
        professorTeste.Fk_Professor = instrumentoAvaliar.IDProfessor
        professorTeste.Fk_Turma = instrumentoAvaliar.IDTurma
        professorTeste.Data = instrumentoAvaliar.Data
        professorTeste.Observacoes = instrumentoAvaliar.Observacoes
        professorTeste.Peso = instrumentoAvaliar.Peso

        professorTeste.Fk_Modulo = instrumentoAvaliar.IDModulo
        professorTeste.AplicacaoOrigem = instrumentoAvaliar.AplicacaoOrigem
        professorTeste.PublicarObservacao = instrumentoAvaliar.PublicarObs
        professorTeste.Fk_Ano = idAnoInstrumento

        ' Save runs only when an assignment actually changed a column, so an unchanged booking is
        ' not written again.
        If professorTeste.IsDirty Then
            professorTeste.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End If

        ' The key is copied back so that a newly inserted booking carries its id. This must happen
        ' before the loop, because CreateAtividade reads instrumentoAvaliar.ID.
        instrumentoAvaliar.ID = professorTeste.Pk_ProfessorTeste
        instrumentoAvaliar.IDAno = idAnoInstrumento

        Dim colNotas = New DALENSINOBASICO.ProfessorTesteNotumCollection

        ' The API is created once for all grades, with the booking's application origin.
        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), instrumentoAvaliar.AplicacaoOrigem)
        For Each nota In instrumentoAvaliar.Notas
            Dim avl = New MilaLia.Avaliacoes.V3.Avaliacao

            ' The activity JSON identifies the grade's instrument only through the booking id.
            avl.Actividade = CreateAtividade(instrumentoAvaliar).ToJson
            avl.Aluno = nota.IDAluno.ToString
            avl.AnoLectivo = anoLectivo
            avl.Ano = idAnoEscolar.ToString
            avl.Disciplina = professorTeste.Fk_Disciplina.ToString
            avl.Modulo = professorTeste.Fk_Modulo.ToString
            ' The id the grade already has is sent with it, and the loop replaces it with the id
            ' the API returns.
            avl.Id = nota.ID
            avl.NotaValor = nota.Nota
            avl.NotaDescricao = CriaObjectoNotaParaBaseDados(nota).ToJson
            avl.Data = professorTeste.Data
            avl.Professor = instrumentoAvaliar.IDProfessor.ToString
            avl.Turma = instrumentoAvaliar.IDTurma.ToString
            avl.MinimoBase100 = nota.InicioIntervaloMensaoBaseCem
            avl.MaximoBase100 = nota.FimIntervaloMensaoBaseCem
            avl.AplicacaoOrigem = instrumentoAvaliar.AplicacaoOrigem

            ' A failed save is rethrown, so the caller learns that this grade and the ones after
            ' it were not saved.
            Try
                ' The returned id is written into the caller's grade object, so grades saved
                ' before a failure keep their new ids.
                nota.ID = api.GravarAvaliacao(avl)
            Catch ex As Exception
                Dim message As String = ex.Message
                Throw
            End Try
        Next

        Return instrumentoAvaliar
    End Function

    ''' <summary>
    ''' Deletes one grade by its id through the Avaliacoes V3 API for the given application origin,
    ''' without touching the booking row.
    ''' </summary>
    Public Shared Sub ApagaNota(idNota As Integer, AplicacaoOrigem As AppItem, user As String, ip As String)
        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), AplicacaoOrigem)
        api.ApagaAvaliacao(idNota)
    End Sub

    ''' <summary>
    ''' Wraps only the booking id in an InstrumentoAvaliacao, which Marca serializes as the activity
    ''' of each grade.
    ''' </summary>
    Private Shared Function CreateAtividade(instrumento As InstrumentoParaAvaliar) As InstrumentoAvaliacao
        Return New InstrumentoAvaliacao With {
            .IDInstrumentoAvaliacao = instrumento.ID
        }
    End Function

End Class
