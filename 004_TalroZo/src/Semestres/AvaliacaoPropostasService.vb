' Reads and writes per-period grade proposals for the students of one class and subject, and
' copies stored proposals into final grades. A subject is identified by a DTODisciplina triple
' (subject, option group, type), either resolved from a curriculum matrix row or built from ids,
' and its JSON text is the subject key in every V3 evaluation API call. GetPropostas picks a
' student loader (interim or regular), then BuildAvaliacoesPropostas attaches, for each period,
' the stored proposal, any existing grade and a criteria mark. SavePropostas writes proposals back
' to the API and, for regular saves, also to the per-enrolment-line structure. The Copia methods
' re-save Proposta records as Avaliacao records, kept only for enrolment lines in situation 1 or
' 8.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.CriteriosV2
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario
Imports SubSonic
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports ServiceStack.Text
Imports ServiceStack

Namespace Semestres
    Public Class AvaliacaoPropostasService

        ''' <summary>
        ''' Builds one Avaliacao for each student who has an entry for idPeriodo and writes them all
        ''' in a single GravarAvaliacoes call; students without that period are skipped. If the
        ''' matrix row cannot be resolved, the method returns before any write, so the legacy
        ''' structure is not written either. For regular saves, the full list with all its periods
        ''' is then also written through SavePropostasEstruturaAntiga, after the API write.
        ''' </summary>
        Public Shared Sub SavePropostas(isIntercalar As Boolean, alunos As List(Of DTOAlunoPropostaAvaliacao), idPeriodo As Integer, anoLetivo As Integer, idMatrizCurricular As Integer, user As String, ip As String)

            Dim disciplinaObj As DTODisciplina = GetDisciplinaObjectFromMatriz(idMatrizCurricular)
            If disciplinaObj Is Nothing Then
                Return
            End If


            ' Every record saved here carries the proposal activity; the Copia methods search for
            ' exactly this value when turning proposals into grades.
            Dim tipoAvaliacao As String = TiposDeAvaliacaoAPI.Proposta.ToString()

            Dim api = New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), 2)

            Dim list = New List(Of Avaliacao)
            For Each aluno In alunos
                ' Find returns the first entry for the period, so if a student carries duplicate
                ' entries for the same period only the first one is saved.
                Dim avaliacaoMomento As DTOPropostaAvaliacaoMomento = aluno.Avaliacoes.Find(Function(x) x.Periodo.Id = idPeriodo)

                If avaliacaoMomento IsNot Nothing Then

                    Dim avaliacao As Avaliacao = New Avaliacao()
                    avaliacao.Actividade = tipoAvaliacao
                    avaliacao.Aluno = aluno.FK_Aluno
                    avaliacao.Ano = aluno.FK_Ano
                    avaliacao.AnoLectivo = anoLetivo
                    avaliacao.AplicacaoOrigem = 2
                    avaliacao.Data = Date.Now
                    ' The subject triple is stored as its JSON text. BuildAvaliacoesPropostas and
                    ' the Copia methods query and group by the same serialization, so the format
                    ' has to stay the same on both sides.
                    avaliacao.Disciplina = disciplinaObj.ToJson()
                    avaliacao.Escola = 1
                    avaliacao.Momento = idPeriodo
                    avaliacao.NotaFantasia = avaliacaoMomento.NotaPropostaFantasia()
                    avaliacao.NotaValor = avaliacaoMomento.NotaProposta()
                    avaliacao.NotaDescricao = avaliacaoMomento.NotaPropostaDescricao()
                    avaliacao.Professor = ""
                    avaliacao.Turma = aluno.FK_Turma
                    ' The enrolment is stored as text; BuildAvaliacoesPropostas matches it by
                    ' comparing strings against IdMatricula.ToString().
                    avaliacao.Matricula = aluno.IdMatricula.ToString

                    ' The base-100 minimum and maximum come from the student's evaluation type
                    ' together with the proposed value and its positive flag; Item1 is the minimum
                    ' and Item2 the maximum.
                    Dim escalas = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(aluno.FK_TipoAvaliacao, avaliacaoMomento.NotaProposta, avaliacaoMomento.NotaPropostaPositiva)
                    avaliacao.MinimoBase100 = escalas.Item1
                    avaliacao.MaximoBase100 = escalas.Item2

                    list.Add(avaliacao)
                End If
            Next
            api.GravarAvaliacoes(list)

            ' Interim saves stop at the API; only regular saves also fill the three-period columns
            ' on the enrolment line.
            If Not (isIntercalar) Then
                SavePropostasEstruturaAntiga(alunos, user, ip)
            End If

        End Sub

        ''' <summary>
        ''' Builds the subject key straight from the three ids, with no curriculum matrix lookup.
        ''' </summary>
        Public Shared Function GetPropostas(intercalar As Boolean, pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer, periodos As List(Of OrganizacaoPeriodo), user As String, ip As String) As List(Of DTOAlunoPropostaAvaliacao)
            Dim disciplinaObj As DTODisciplina = New DTODisciplina(idDisciplina, idGrupo, idTipoDisciplina)
            Return GetPropostas(intercalar, pkTurma, pksOfertaTurno, disciplinaObj, periodos, user, ip)
        End Function

        ''' <summary>
        ''' Resolves the key from a matrix row. If the row does not exist the subject is Nothing,
        ''' and the core overload then returns an empty list.
        ''' </summary>
        Public Shared Function GetPropostas(intercalar As Boolean, pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), idMatrizCurricular As Integer, periodos As List(Of OrganizacaoPeriodo), user As String, ip As String) As List(Of DTOAlunoPropostaAvaliacao)
            Dim disciplinaObj As DTODisciplina = GetDisciplinaObjectFromMatriz(idMatrizCurricular)
            Return GetPropostas(intercalar, pkTurma, pksOfertaTurno, disciplinaObj, periodos, user, ip)
        End Function

        ''' <summary>
        ''' Core overload: loads the students for the class and subject, then fills each student's
        ''' per-period entries. With no subject it returns an empty list, never Nothing.
        ''' </summary>
        Public Shared Function GetPropostas(intercalar As Boolean, pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), disciplinaObj As DTODisciplina, periodos As List(Of OrganizacaoPeriodo), user As String, ip As String) As List(Of DTOAlunoPropostaAvaliacao)

            Dim alunos As New List(Of DTOAlunoPropostaAvaliacao)
            If Not disciplinaObj Is Nothing Then
                ' intercalar selects the loader; the interim one skips the lookup of year-10, 11
                ' and 12 grades.
                Dim alunosTurma = GetAlunos(intercalar, pkTurma, pksOfertaTurno, disciplinaObj.IdDisciplina)

                Return BuildAvaliacoesPropostas(alunosTurma, pkTurma, pksOfertaTurno, disciplinaObj, periodos, user, ip)
            End If

            Return alunos
        End Function

        ''' <summary>
        ''' For each student and each period, in the order of periodos, builds one
        ''' DTOPropostaAvaliacaoMomento holding the existing grade (for display), the stored
        ''' proposal and a criteria mark. Stored evaluations for all students and periods come from
        ''' one API call, indexed by student and period, so the loop makes no API calls. Criteria
        ''' marks are fetched per student and period. The student objects are changed in place
        ''' (Avaliacoes replaced), and the same objects are returned.
        ''' </summary>
        Public Shared Function BuildAvaliacoesPropostas(alunos As List(Of DTOAlunoPropostaAvaliacao), pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), disciplinaObj As DTODisciplina, periodos As List(Of OrganizacaoPeriodo), user As String, ip As String) As List(Of DTOAlunoPropostaAvaliacao)
            Dim psrv As New TurmaServiceNovoLayout()
            ' This flag decides whether the criteria mark comes from the V2 criteria service or
            ' from the stored draft table further down.
            Dim usaCriterios As Boolean = New Configuracao(1).UsaCriteriosV2
            Dim alunosPropostaAvaliacao = New List(Of DTOAlunoPropostaAvaliacao)


            If Not disciplinaObj Is Nothing Then

                'foi pedido para obter as notas de proposta e de avaliação para mostrar no separador proposta a nota de avaliação (caso haja) apenas para consulta
                Dim tipos = {TiposDeAvaliacaoAPI.Proposta.ToString(), TiposDeAvaliacaoAPI.Avaliacao.ToString()}.ToList()
                Dim api = New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), 2)
                ' Student and period ids go to the API as strings, and both the proposal and the
                ' grade activity are requested together.
                Dim avaliacoes = api.ListarAvaliacoesDosAlunosDisciplinaAtividadesMomentos(pkTurma, alunos.Select(Function(x) CStr(x.FK_Aluno)), periodos.Select(Function(x) CStr(x.Id)), disciplinaObj.ToJson(), tipos)
                Dim lookup = avaliacoes.ToLookup(Function(x) String.Join("#", x.Aluno, x.Momento))

                Dim calcularNotaCriterios As CriteriosV2.PropostasService = Nothing
                ' The class is loaded to supply its school year and year level to the criteria
                ' service.
                Dim t As New Turma(pkTurma)
                If usaCriterios Then
                    ' Criteria evaluations for the class and subject are loaded once and handed to
                    ' the service, which then computes a mark per student and period.
                    Dim crts = DataAcessFactorys.CriteriosV2Factory.GetAvaliacoes(pkTurma, 2, disciplinaObj.IdDisciplina, disciplinaObj.IdGrupo, disciplinaObj.IdTipo, 0, Nothing)
                    ' The organisation id passed to the service is taken from the first period in
                    ' the list.
                    calcularNotaCriterios = New CriteriosV2.PropostasService(pkTurma, disciplinaObj.IdDisciplina, 0, disciplinaObj.IdTipo, disciplinaObj.IdGrupo, t.AnoLectivo, pksOfertaTurno, periodos, periodos.FirstOrDefault().IdOrganizacao, t.Fk_Ano, crts, 2)
                End If

                For Each aluno In alunos

                    Dim aproposta As New List(Of DTOPropostaAvaliacaoMomento)()

                    Dim idAluno = aluno.FK_Aluno
                    Dim idMatricula = aluno.IdMatricula

                    For Each periodoItem As OrganizacaoPeriodo In periodos

                        Dim idPeriodo = periodoItem.Id

                        Dim avaliacoesAux = lookup(String.Join("#", idAluno, idPeriodo))
                        ' The group holds records from any enrolment of the student. Only records
                        ' with no enrolment set, or with this enrolment's id, are kept, so a
                        ' second enrolment of the same student in the class does not show the
                        ' other enrolment's values.
                        Dim avaliacoesDoAluno = avaliacoesAux _
                                    .Where(Function(x) String.IsNullOrWhiteSpace(x.Matricula) OrElse (x.Matricula = idMatricula.ToString())) _
                                    .ToList()

                        Dim notaAvaliacao = ""
                        Dim notaAvaliacaoFantasia = ""

                        ' If several grade records exist for the period, the first one returned by
                        ' the API is used; the same applies to the proposal below.
                        Dim av = avaliacoesDoAluno.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString())
                        If av IsNot Nothing Then
                            notaAvaliacao = av.NotaValor
                            notaAvaliacaoFantasia = av.NotaFantasia
                        End If

                        Dim pr = avaliacoesDoAluno.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Proposta.ToString())

                        ' Default entry holding the grade (possibly empty) and an empty,
                        ' non-positive proposal, so every period gets an entry even when nothing
                        ' is stored.
                        Dim mprop = New DTOPropostaAvaliacaoMomento(periodoItem, notaAvaliacao, notaAvaliacaoFantasia, "", "", False, "")

                        If pr IsNot Nothing Then
                            ' Replaces the default with an entry that carries the stored
                            ' proposal's value, description, positive flag and display value.
                            mprop = New DTOPropostaAvaliacaoMomento(periodoItem, notaAvaliacao, notaAvaliacaoFantasia, pr.NotaValor, pr.NotaDescricao, pr.NotaPositiva, pr.NotaFantasia)
                        End If

                        ' The criteria mark comes from one of two sources. When the chosen source
                        ' yields nothing, NotaCriterio and NotaCriterioRascunho keep whatever the
                        ' DTO constructor set.
                        If (usaCriterios) Then
                            Dim calc = calcularNotaCriterios.CalculaNota(aluno.FK_Aluno, idPeriodo, True, aluno.FK_Ano)
                            If (calc IsNot Nothing) Then
                                mprop.NotaCriterio = calc.Nota
                                mprop.NotaCriterioRascunho = calc.Rascunho
                            End If
                        Else
                            ' Without criteria V2, a stored draft is looked up per student,
                            ' subject triple, class and period, one query per student and period.
                            Dim rsc = DataAcessFactorys.RascunhoCriterioFactory.Get(idAluno, disciplinaObj.IdDisciplina, disciplinaObj.IdGrupo, disciplinaObj.IdTipo, pkTurma, idPeriodo)
                            If rsc IsNot Nothing Then
                                mprop.NotaCriterio = rsc.Criterio
                                mprop.NotaCriterioRascunho = rsc.CriterioRascunho
                            End If
                        End If

                        aproposta.Add(mprop)

                    Next

                    ' Overwrites any entries the student already carried, with one entry per
                    ' period in periodos.
                    aluno.Avaliacoes = aproposta

                    alunosPropostaAvaliacao.Add(aluno)
                Next
            End If

            Return alunosPropostaAvaliacao
        End Function

        ''' <summary>
        ''' Dispatches to the interim or the regular student loader.
        ''' </summary>
        Private Shared Function GetAlunos(intercalar As Boolean, pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
            If intercalar Then
                Return GetAlunosIntercalar(pkTurma, pksOfertaTurno, pkDisciplina)
            Else
                Return GetAlunos(pkTurma, pksOfertaTurno, pkDisciplina)
            End If
        End Function

        ''' <summary>
        ''' Regular loader: lists the students of the class and subject and fills, for each one, the
        ''' year-10, 11 and 12 grades from their active secondary qualification. The subject triple
        ''' used to pick those grades comes from a separate query over the class's curricular
        ''' offers, not from pkDisciplina alone.
        ''' </summary>
        Public Shared Function GetAlunos(pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
            Dim mServ As New MatriculasNovoLayoutService

            Dim idCurso As Integer
            Dim idDisciplina As Integer
            Dim idGrupoDisciplina As Integer
            Dim idTipoDisciplina As Integer

            Dim l As List(Of DTOAlunoDaTurmaEDisciplina) = mServ.DaListaAlunosDaTurmaEDisciplina(pkTurma, pkDisciplina, pksOfertaTurno, True)

            ' obter dados da disciplina, grupo de disciplinas e tipo de disciplina
            Dim dt As New DataTable
            ' DISTINCT course, subject, group and type for the class. Because the type
            ' correspondence is an inner join here, a matrix without a correspondence row produces
            ' no row at all.
            Dim _SqlQuery As SqlQuery = DB.Select("DISTINCT " & Curso.Columns.Pk_Curso, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                         From(Curso.Schema).
                         InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
                         InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                         InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                         InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                         Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            ' When shift offers are given, the query is narrowed to those offers and pkDisciplina
            ' is not used. When none are given, it is narrowed to pkDisciplina instead.
            If pksOfertaTurno.Count() > 0 Then _SqlQuery.And(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
            If pksOfertaTurno.Count() = 0 Then _SqlQuery.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
            dt = _SqlQuery.ExecuteDataSet.Tables(0)

            ' Only the first row is used, so if the offers cover several subjects the row order
            ' decides. With no row, all four ids stay 0 and the grade lookup below is skipped.
            If (dt.Rows.Count > 0) Then
                Dim dr As DataRow = dt.Rows(0)
                idCurso = dr.Try(Curso.Columns.Pk_Curso, 0)
                idDisciplina = dr.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                idGrupoDisciplina = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                idTipoDisciplina = dr.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
            End If

            Dim lista As New List(Of DTOAlunoPropostaAvaliacao)
            For Each i As DTOAlunoDaTurmaEDisciplina In l
                Dim idLinhaMatricula As Integer = i.FK_LinhaMatricula
                Dim notaNivel10 = ""
                Dim notaNivel11 = ""
                Dim notaNivel12 = ""

                ' Grades are looked up only when the subject triple was found; otherwise the three
                ' levels stay empty strings.
                If dt.Rows.Count > 0 Then
                    ' obter habilitações do aluno em questão
                    Dim h As DTOHabilitacoesSecundario = New HabilitacoesService().DaHabilitacaoActivaSecundario(i.PK_Aluno)
                    If h IsNot Nothing Then

                        ' Reads the articulated-education flag from the student's enrolment,
                        ' reached through the enrolment line.
                        Dim alunoComEnsinoArticulado As Boolean = DB.Select(Matricula.Columns.AlunoComEnsinoArticulado).From(Tables.Matricula).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(i.FK_LinhaMatricula).ExecuteScalar(Of Boolean)


                        ' First search: exact match on subject, group and type.
                        Dim notaDisciplina As DTOHabilitacoesSecundarioNotasComCores =
                                h.Lista_Notas.Find(Function(x) x.FK_Disciplina = idDisciplina And x.Fk_GrupoOpcaoDisciplinar = idGrupoDisciplina And x.Fk_TipoDisciplina = idTipoDisciplina)

                        ' Only for articulated-education students with no exact match, a second
                        ' search keeps subject and group but accepts any type that
                        ' MesmaFormacaoGeral pairs with the matrix type.
                        If notaDisciplina Is Nothing AndAlso alunoComEnsinoArticulado Then
                            notaDisciplina =
                                h.Lista_Notas.Find(Function(x) x.FK_Disciplina = idDisciplina And x.Fk_GrupoOpcaoDisciplinar = idGrupoDisciplina AndAlso AvaliacaoSecundario.MesmaFormacaoGeral(idTipoDisciplina, x.Fk_TipoDisciplina))
                        End If

                        If Not notaDisciplina Is Nothing Then

                            notaNivel10 = notaDisciplina.Nota10_Ano
                            notaNivel11 = notaDisciplina.Nota11_Ano
                            notaNivel12 = notaDisciplina.Nota12_Ano

                        End If
                    End If

                End If
                ' The three year grades fill the positions after PK_Aluno in the constructor. The
                ' class id comes from pkTurma; every other field is copied from the enrolment row.
                lista.Add(New DTOAlunoPropostaAvaliacao(i.Ordem,
                                     i.Processo,
                                     i.NomeAluno,
                                     i.DescricaoSituacaoDisciplina,
                                     i.DataSituacaoDisciplina,
                                     i.FK_LinhaMatricula,
                                     i.FK_TipoAvaliacao,
                                     i.FK_Situacao,
                                     i.AbreviaturaSituacao,
                                     i.FK_SituacaoDisciplina,
                                     i.PK_Aluno,
                                     notaNivel10,
                                     notaNivel11,
                                     notaNivel12,
                                     i.NEE,
                                     i.FK_Disciplina,
                                     i.FK_Ano,
                                     i.PIEF,
                                     i.CurriculoAlternativo, i.CEI, i.DataSituacao, i.FK_Matricula, pkTurma, i.Grau))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Interim loader: same student list as the regular one, but with no year grades and the
        ''' evaluation type fixed at 5 instead of the student's own.
        ''' </summary>
        Public Shared Function GetAlunosIntercalar(pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
            Dim mServ As New MatriculasNovoLayoutService

            Dim l As List(Of DTOAlunoDaTurmaEDisciplina) = mServ.DaListaAlunosDaTurmaEDisciplina(pkTurma, pkDisciplina, pksOfertaTurno, True)

            Dim lista As New List(Of DTOAlunoPropostaAvaliacao)
            For Each i As DTOAlunoDaTurmaEDisciplina In l
                Dim idLinhaMatricula As Integer = i.FK_LinhaMatricula
                lista.Add(New DTOAlunoPropostaAvaliacao(
                                                    i.Ordem,
                                                    i.Processo,
                                                    i.NomeAluno,
                                                    i.DescricaoSituacaoDisciplina,
                                                    i.DataSituacaoDisciplina,
                                                    i.FK_LinhaMatricula,
                                                    5,
                                                    i.FK_Situacao,
                                                    i.AbreviaturaSituacao,
                                                    i.FK_SituacaoDisciplina,
                                                    i.PK_Aluno,
                                                    "",
                                                    "",
                                                    "",
                                                    i.NEE,
                                                    i.FK_Disciplina,
                                                    i.FK_Ano,
                                                    i.PIEF,
                                                    i.CurriculoAlternativo, i.CEI, i.DataSituacao, i.FK_Matricula, pkTurma, i.Grau))
            Next

            Return lista
        End Function

#Region "Propostas Estrutura Antiga"

        ''' <summary>
        ''' Flattens each student's entries into the three-period columns of the legacy DTO,
        ''' matching periods by PeriodoClassico 1, 2 and 3, and saves all students in one call at
        ''' the end.
        ''' </summary>
        Private Shared Sub SavePropostasEstruturaAntiga(alunos As IEnumerable(Of DTOAlunoPropostaAvaliacao), user As String, ip As String)

            Dim dalAlunos As New List(Of DALDTOs.DTOAlunoPropostaAvaliacao)

            For Each aluno In alunos
                Dim nota1Periodo As String = ""
                Dim aval1Periodo As Boolean = False

                Dim nota2Periodo As String = ""
                Dim aval2Periodo As Boolean = False

                Dim nota3Periodo As String = ""
                Dim aval3Periodo As Boolean = False

                Dim avaliacaoDescricao1Periodo As String = ""
                Dim avaliacaoDescricao2Periodo As String = ""
                Dim avaliacaoDescricao3Periodo As String = ""

                Dim nota1Periodofantasia As String = ""
                Dim notaFinal2Periodofantasia As String = ""
                Dim notaFinal3Periodofantasia As String = ""

                ' Entries with any other PeriodoClassico value have no column here and are not
                ' stored. A missing period leaves empty text and a False flag.
                Dim periodo1 As DTOPropostaAvaliacaoMomento = aluno.Avaliacoes.Find(Function(x) x.Periodo.PeriodoClassico = 1)
                Dim periodo2 As DTOPropostaAvaliacaoMomento = aluno.Avaliacoes.Find(Function(x) x.Periodo.PeriodoClassico = 2)
                Dim periodo3 As DTOPropostaAvaliacaoMomento = aluno.Avaliacoes.Find(Function(x) x.Periodo.PeriodoClassico = 3)


                If periodo1 IsNot Nothing Then
                    nota1Periodo = periodo1.NotaProposta
                    avaliacaoDescricao1Periodo = periodo1.NotaPropostaDescricao
                    aval1Periodo = periodo1.NotaPropostaPositiva
                    nota1Periodofantasia = periodo1.NotaPropostaFantasia
                End If

                If periodo2 IsNot Nothing Then
                    nota2Periodo = periodo2.NotaProposta
                    avaliacaoDescricao2Periodo = periodo2.NotaPropostaDescricao
                    aval2Periodo = periodo2.NotaPropostaPositiva
                    notaFinal2Periodofantasia = periodo2.NotaPropostaFantasia
                End If

                If periodo3 IsNot Nothing Then
                    nota3Periodo = periodo3.NotaProposta
                    avaliacaoDescricao3Periodo = periodo3.NotaPropostaDescricao
                    aval3Periodo = periodo3.NotaPropostaPositiva
                    notaFinal3Periodofantasia = periodo3.NotaPropostaFantasia
                End If

                ' Argument order follows the legacy constructor: each period's proposal is
                ' followed by an empty string, and the three descriptions and three positive flags
                ' come after CEI.
                Dim alunoProposta = New DALDTOs.DTOAlunoPropostaAvaliacao(aluno.NumeroOrdem, aluno.Processo, aluno.Nome, aluno.Situacao, aluno.DataSituacao, nota1Periodo, "", nota2Periodo, "", nota3Periodo, "", aluno.FK_LinhaMatricula, aluno.FK_TipoAvaliacao, aluno.FK_SituacaoDaMatricula, aluno.SituacaoDaMatricula, aluno.FK_SituacaoDisciplina, aluno.FK_Aluno, "", "", "", aluno.NEE, aluno.FK_Disciplina, aluno.FK_Ano, aluno.PIEF, aluno.CurriculoAlternativo, aluno.CEI, avaliacaoDescricao1Periodo, avaliacaoDescricao2Periodo, avaliacaoDescricao3Periodo, aval1Periodo, aval2Periodo, aval3Periodo, aluno.DataSituacaoDaMatricula, aluno.FK_Turma)

                ' Display values are not constructor arguments, so they are assigned after
                ' construction.
                alunoProposta.Nota1PPropostaFantasia = nota1Periodofantasia
                alunoProposta.Nota2PPropostaFantasia = notaFinal2Periodofantasia
                alunoProposta.Nota3PPropostaFantasia = notaFinal3Periodofantasia

                dalAlunos.Add(alunoProposta)

            Next

            Dim mServ As New MatriculasNovoLayoutService
            mServ.GravaRegistoPropostaAlunoLinhaMatricula(dalAlunos, user, ip)

        End Sub

#End Region


        ''' <summary>
        ''' Resolves a matrix row into the subject triple. The left join keeps matrices with no type
        ''' correspondence; their type column is null, and Try is given 0 as the fallback. Returns
        ''' Nothing only when the matrix id does not exist. If there are several correspondence
        ''' rows, the first is used.
        ''' </summary>
        Public Shared Function GetDisciplinaObjectFromMatriz(idMatrizCurricular As Integer) As DTODisciplina

            Dim dt As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                From(MatrizCurricular.Schema).
                LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(idMatrizCurricular).ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then
                Return Nothing
            End If

            Dim dr As DataRow = dt.Rows(0)
            Dim idDisciplina = dr.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim idGrupoDisciplina = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim idTipoDisciplina = dr.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

            Return New DTODisciplina(idDisciplina, idGrupoDisciplina, idTipoDisciplina)
        End Function

        ''' <summary>
        ''' Cópia as propostas de avaliação de um momento de uma disciplina para as notas de avaliação no mesmo momento .Dada uma turma, a disciplina pode ser um titular de turma, uma disciplina de grupo de opção ou uma disciplina secundário etc...
        ''' </summary>
        ''' <param name="idTurma">Id da Turma.</param>
        ''' <param name="idMatriz">Id da Matriz Curricular.</param>
        ''' <param name="idPeriodo">Id do Período/momento.</param>
        ''' <param name="user">Utilizador.</param>
        ''' <param name="ip">IP.</param>
        Public Shared Sub CopiaPropostasAvaliacaoParaClassificacoesDaDisciplina(idTurma As Integer, idMatriz As Integer, idPeriodo As Integer, user As String, ip As String)
            ' A missing matrix yields Nothing, which the core overload treats as nothing to copy.
            Dim disciplina = GetDisciplinaObjectFromMatriz(idMatriz)
            CopiaPropostasAvaliacaoParaClassificacoesDaDisciplina(idTurma, disciplina, idPeriodo, user, ip)
        End Sub

        Public Shared Sub CopiaPropostasAvaliacaoParaClassificacoesDaDisciplina(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idPeriodo As Integer, user As String, ip As String)
            ' The type is derived by AvaliacaoService from the class, subject and group rather
            ' than passed in.
            Dim idTipoDisciplina As Integer = AvaliacaoService.GetIdTipoDisciplina(idTurma, idDisciplina, idGrupo)
            Dim disciplina = New DTODisciplina(idDisciplina, idGrupo, idTipoDisciplina)
            CopiaPropostasAvaliacaoParaClassificacoesDaDisciplina(idTurma, disciplina, idPeriodo, user, ip)
        End Sub

        ''' <summary>
        ''' Core copy for one class, subject and period. Proposal records are grouped by student. A
        ''' group is skipped when its student id is not numeric or not among the matriculated
        ''' students, and within a kept group only records with a value are copied. Each copied
        ''' record keeps its other fields, gets Id 0 and the grade activity, and all records are
        ''' written in one call.
        ''' </summary>
        Public Shared Sub CopiaPropostasAvaliacaoParaClassificacoesDaDisciplina(idTurma As Integer, disciplina As DTODisciplina, idPeriodo As Integer, user As String, ip As String)

            If disciplina Is Nothing Then Return

            Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim seriedisciplinas = disciplina.ToJson()
            Dim avaliacoes = api.ListarAvaliacoesDaTurmaDisciplinaMomentoActividade(idTurma, seriedisciplinas, idPeriodo, TiposDeAvaliacaoAPI.Proposta.ToString())

            Dim avaliacoesAlunoPeriodo = avaliacoes.GroupBy(Function(x) x.Aluno)

            ' The matriculated students are queried once for the subject and reused for every
            ' group.
            Dim idsAlunos As List(Of Integer) = GetIdsAlunosComSituacaoMatriculado(idTurma, disciplina.IdDisciplina, disciplina.IdGrupo, disciplina.IdTipo)
            Dim avls = New List(Of Avaliacao)
            For Each av In avaliacoesAlunoPeriodo
                ' The student is read from the group's first record; all records in a group share
                ' it because the grouping is by Aluno.
                Dim avaliacao As Avaliacao = av.First()
                Dim idAluno As Integer = UtilService.CInteger(avaliacao.Aluno, 0)
                ' CInteger is given 0 as the fallback, so a student field that cannot be converted
                ' falls on this check and its group is skipped.
                If idAluno = 0 Then Continue For
                Dim aluno = idsAlunos.Contains(idAluno)
                If aluno = False Then Continue For

                For Each do1 In av

                    If String.IsNullOrEmpty(do1.NotaValor) Then
                        Continue For
                    End If
                    ' The records returned by the API are modified in place: Id is cleared and the
                    ' activity switched, and these same instances are sent to GravarAvaliacoes.
                    do1.Id = 0
                    do1.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString()
                    avls.Add(do1)
                Next
            Next

            ' Nothing is written when no record qualifies.
            If avls.Any() Then
                api.GravarAvaliacoes(avls)
            End If
        End Sub

        ''' <summary>
        ''' Same copy for one enrolment across all subjects of its class and period. Records are
        ''' grouped by the raw JSON subject text, and a group is kept only if its decoded triple is
        ''' among the enrolment's matriculated subjects. An enrolment id that does not exist ends
        ''' the call before any API access.
        ''' </summary>
        Public Shared Sub CopiaPropostasAvaliacaoParaClassificacoesDoAluno(idMatricula As Integer, idPeriodo As Integer, user As String, ip As String, idTurma As Integer)

            Dim matricula As New Matricula(idMatricula)
            If matricula.IsNew Then Return

            Dim idAluno = matricula.Fk_Aluno

            Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim avaliacoes = api.ListarAvaliacoesDoAlunoTurmaMomentoActividade(idAluno, idTurma, idPeriodo, TiposDeAvaliacaoAPI.Proposta.ToString())

            Dim avaliacoesPeriodoDisciplina = avaliacoes.GroupBy(Function(x) x.Disciplina)

            ' The enrolment's subjects are queried once and compared against every group.
            Dim disciplinasAluno As List(Of DTODisciplina) = GetIdsDisciplinaComSituacaoMatriculado(idMatricula)

            Dim avls = New List(Of Avaliacao)
            For Each group As IGrouping(Of String, Avaliacao) In avaliacoesPeriodoDisciplina
                ' Groups are keyed by text, so two different serializations of the same triple
                ' form separate groups, each checked on its own.
                Dim disciplina As DTODisciplina = group.First().Disciplina.FromJson(Of DTODisciplina)()
                Dim existeDisciplina = disciplinasAluno.Any(Function(x) x.IdDisciplina = disciplina.IdDisciplina AndAlso x.IdGrupo = disciplina.IdGrupo AndAlso x.IdTipo = disciplina.IdTipo)
                If existeDisciplina = False Then Continue For

                For Each do1 In group

                    If String.IsNullOrEmpty(do1.NotaValor) Then
                        Continue For
                    End If
                    do1.Id = 0
                    do1.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString()
                    avls.Add(do1)
                Next
            Next

            If avls.Any() Then
                api.GravarAvaliacoes(avls)
            End If

        End Sub

        ''' <summary>
        ''' Class-wide copy for one period across every subject. For each subject group, the
        ''' matriculated students are queried again, so the database is queried once per subject.
        ''' Records are filtered one by one, and empty values are dropped before the student check.
        ''' </summary>
        Public Shared Sub CopiaPropostasAvaliacaoParaClassificacoesDaTurma(idTurma As Integer, idPeriodo As Integer, user As String, ip As String)

            Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim avaliacoes = api.ListarAvaliacoesDaTurmaMomentoActividade(idTurma, idPeriodo, TiposDeAvaliacaoAPI.Proposta.ToString())

            Dim avaliacoesPeriodoDisciplina = avaliacoes.GroupBy(Function(x) x.Disciplina)

            Dim avls = New List(Of Avaliacao)
            For Each g In avaliacoesPeriodoDisciplina
                ' The subject triple is decoded from the group's first record, since every record
                ' in the group has the same JSON text.
                Dim disciplina As DTODisciplina = g.First().Disciplina.FromJson(Of DTODisciplina)()
                Dim idsAlunos As List(Of Integer) = GetIdsAlunosComSituacaoMatriculado(idTurma, disciplina.IdDisciplina, disciplina.IdGrupo, disciplina.IdTipo)
                For Each do1 In g

                    If String.IsNullOrEmpty(do1.NotaValor) Then
                        Continue For
                    End If
                    Dim idAluno = UtilService.CInteger(do1.Aluno)
                    If idsAlunos.Contains(idAluno) = False Then Continue For
                    do1.Id = 0
                    do1.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString()
                    avls.Add(do1)

                Next
            Next

            If avls.Any() Then
                api.GravarAvaliacoes(avls)
            End If

        End Sub


        ''' <summary>
        ''' Returns distinct student ids that have an enrolment line in the class for the subject
        ''' and group with situation 1 or 8. The type condition also accepts matrices with no type
        ''' correspondence (null), so for those subjects any idTipoDisciplina matches. The WHERE
        ''' clause is appended as text to the built SELECT, and its values are bound as named
        ''' parameters.
        ''' </summary>
        Private Shared Function GetIdsAlunosComSituacaoMatriculado(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer) As List(Of Integer)
            Dim sql As String = DB.Select(Matricula.Columns.Fk_Aluno).From(LinhaMatricula.Schema) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .BuildSqlStatement() &
                           $" WHERE {OfertaCurricular.Fk_TurmaColumn.QualifiedName}= @idTurma AND {MatrizCurricular.Columns.Fk_Disciplina}= @idDisciplina AND {MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar}= @idGrupo AND {LinhaMatricula.Columns.Fk_SituacaoMatricula} IN (1,8) " &
                             $" AND ({CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina} is NULL OR {CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina}= @idTipoDisciplina);"

            ' Each @ placeholder in the appended clause gets its own typed integer parameter with
            ' the same name.
            Return Q(BdItem.IdentOrm, sql, Parameter(Of Integer)("idTurma", idTurma), Parameter(Of Integer)("idDisciplina", idDisciplina), Parameter(Of Integer)("idGrupo", idGrupo), Parameter(Of Integer)("idTipoDisciplina", idTipoDisciplina)).Distinct(Of Integer)()
        End Function


        ''' <summary>
        ''' Lists the distinct subject triples of the enrolment's lines with situation 1 or 8. The
        ''' left join keeps matrices without a type correspondence, and their type is read with 0 as
        ''' the fallback.
        ''' </summary>
        Public Shared Function GetIdsDisciplinaComSituacaoMatriculado(idMatricula As Integer) As List(Of DTODisciplina)
            Dim disciplinas = New List(Of DTODisciplina)
            Dim dt As DataTable = DB.Select(MatrizCurricular.Fk_DisciplinaColumn.QualifiedName, MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(LinhaMatricula.Schema) _
               .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
               .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
               .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
               Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New Object() {1, 8}).ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows
                Dim idDisciplina = dr.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim idGrupoDisciplina = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipoDisciplina = dr.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                ' Duplicates are removed by a linear scan. For example, two lines for subject 12,
                ' group 0, type 0 produce a single entry.
                If disciplinas.Any(Function(x) x.IdDisciplina = idDisciplina AndAlso x.IdGrupo = idGrupoDisciplina AndAlso x.IdTipo = idTipoDisciplina) Then
                    Continue For
                End If
                disciplinas.Add(New DTODisciplina(idDisciplina, idGrupoDisciplina, idTipoDisciplina))
            Next
            Return disciplinas
        End Function

    End Class
End Namespace
