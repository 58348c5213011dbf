' Builds a reporting database in SQL Server from one school year's warehouse data. It has D_*
' dimension tables (escolas, freguesias, cursos, disciplinas, países, avaliações, momentos and
' others) and F_* fact tables for each enrolment, its mother, father and encarregado de educação,
' its grades and its absences. RunAndSaveToBD runs the steps in a fixed order: InitMaps loads the
' lookup dictionaries, then GetRegistos turns classes and students into F_Inscricao objects. While
' it does, the Get* helpers resolve ids and queue dimension members that are new or were
' referenced. Finally SaveToBD creates any missing tables, writes the queued dimensions and then
' the facts. Names that cannot be resolved are collected in a LogManager, which GetLog returns.
Option Strict On
Imports System.IO
Imports DW
Imports DW.Base
Imports DW.Entities
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.OrmLite
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports TalroZo.OficiosService
Imports i9.Services.CredentialManager

Namespace BELVONO.V1
    ''' <summary>
    ''' One instance keeps the lookups, the save queues and the log of a single run in fields. Each
    ''' RunAndSaveToBD call rebuilds and clears them, so two runs on the same instance must not
    ''' overlap.
    ''' </summary>
    Public Class ExportacaoBELVONO
        ''' <summary>
        ''' The constructor builds this factory with the SQL Server dialect. Every method that
        ''' touches the target database opens its own connection from it, and CreateIndex opens one
        ''' per index.
        ''' </summary>
        Private DBFactory As OrmLiteConnectionFactory
        ''' <summary>
        ''' Four greedy alternatives: square brackets, double quotes, single quotes and parentheses.
        ''' Because ".*" is greedy, each match runs from the first opening character to the last
        ''' closing one of the same kind, along with everything between them.
        ''' </summary>
        Private Const REGEX_PARENTESES As String = "(\[.*\])|("".*"")|('.*')|(\(.*\))"

        ''' <summary>
        ''' Run summary for the caller. RunAndSaveToBD fills the year, the agrupamento name and the
        ''' start and end times. The Get* lookups add names they could not resolve, and GetRegistos
        ''' adds each teaching type's student count.
        ''' </summary>
        Public Class LogManager
            Public Property AnoLetivo As Integer
            Public Property Agrupamento As String
            Public Property Inicio As DateTime
            Public Property Fim As DateTime
            Public Property Cursos As New List(Of String)
            Public Property Freguesias As New List(Of String)
            Public Property Escolas As New List(Of String)
            Public Property TotalAlunosPorTipoEnsino As New Dictionary(Of String, Integer)

            ''' <summary>
            ''' Only unresolved cursos or freguesias count here. Unresolved escolas are recorded in
            ''' Escolas but do not make HasLogs true.
            ''' </summary>
            Public ReadOnly Property HasLogs As Boolean
                Get
                    Return Cursos.Any OrElse Freguesias.Any()
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Course with id 0. It is used for blank course names and for CEF and vocational levels,
        ''' and it is seeded as the first D_Curso row when CreateBD creates that table.
        ''' </summary>
        Private _cursoOutrasOfertas As New D_Curso With {.Id = 0, .Descricao = "Outras ofertas", .Ordem = 0}
        ''' <summary>
        ''' Name-to-dimension maps rebuilt by InitMaps at the start of each run. Lookups go through
        ''' Trim on the incoming key, so stored keys are trimmed too, except for the escalões map,
        ''' which is keyed by the raw D_ASE description.
        ''' </summary>
        Private _escolas As Dictionary(Of String, D_Escola)
        Private _cursos As New Dictionary(Of String, D_Curso)
        Private _paises As Dictionary(Of String, D_Nacionalidade)
        Private _concelhos As Dictionary(Of String, D_Concelho)
        Private _freguesias As Dictionary(Of String, D_Freguesia)
        Private _profissoes As Dictionary(Of String, D_ClasseProfissao)
        Private _parentescos As Dictionary(Of String, Integer)
        Private _escaloesASE As Dictionary(Of String, Integer)
        Private _situacoes As Dictionary(Of RegistrationSituationEnum, Integer)
        ''' <summary>
        ''' Keyed by D_Disciplina.BuildKey of the name. InitMaps preloads it from D_Disciplina when
        ''' that table exists, so new ids continue after the stored ones instead of colliding with
        ''' them.
        ''' </summary>
        Private _disciplinas As New Dictionary(Of String, D_Disciplina)
        ''' <summary>
        ''' Holds only the D_Avaliacao rows with Id of 200 or more, keyed by their upper-case
        ''' Descricao, such as "B" or "NS". Both the validity check and the id lookup for text
        ''' grades read it.
        ''' </summary>
        Private _avaliacoesQualitativas As New Dictionary(Of String, D_Avaliacao)
        Private _logger As New LogManager
        ''' <summary>
        ''' Schools and freguesias that enrolments actually referenced, keyed by Id so that repeated
        ''' references collapse to one row. SaveToBD upserts them with Save.
        ''' </summary>
        Private _escolasGravar As New Dictionary(Of Integer, D_Escola)
        Private _freguesiasGravar As New Dictionary(Of Integer, D_Freguesia)
        ''' <summary>
        ''' Together with _cursosGravar, this holds only the rows created during this run by
        ''' GetIdDisciplina or GetIdCurso. SaveToBD inserts them, because their ids do not exist in
        ''' the database yet.
        ''' </summary>
        Private _disciplinasGravar As New List(Of D_Disciplina)
        Private _cursosGravar As New List(Of D_Curso)

        ''' <summary>
        ''' Copied from the RunAndSaveToBD argument. SaveToBD checks it at its very end, after all
        ''' rows are written.
        ''' </summary>
        Private _createIndexes As Boolean = True
        ''' <summary>
        ''' DBFactory is an instance field, so it is always Nothing when this runs and a new factory
        ''' is always created from connStr.
        ''' </summary>
        Public Sub New(connStr As String)
            If DBFactory Is Nothing OrElse DBFactory.ConnectionString <> connStr Then
                DBFactory = New OrmLiteConnectionFactory(connStr, ServiceStack.OrmLite.SqlServerDialect.Provider)
            End If
        End Sub


        ''' <summary>
        ''' Convenience overload for the local school. It reads the NIF and school code from the
        ''' Escola record built with argument 1, and it always passes isAzores as False.
        ''' </summary>
        Public Sub RunAndSaveToBD(anoLetivo As Integer, apenasInscricoes As Boolean, createIndexes As Boolean)
            Dim escola As New GalmelioDal.DALIDENT.Escola(1)
            RunAndSaveToBD(anoLetivo, False, escola.Nif, escola.CodigoEscola, apenasInscricoes, createIndexes)
        End Sub

        ''' <summary>
        ''' The order matters. The log and the lookup maps must exist before GetRegistos resolves
        ''' ids, and the save queues are cleared so that only members referenced in this run are
        ''' written.
        ''' </summary>
        Public Sub RunAndSaveToBD(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean, createIndexes As Boolean)
            _createIndexes = createIndexes
            Dim nomeAgrupamento = GetNomeAgrupamento(codEscola)
            _logger = New LogManager With {
                .AnoLetivo = anoLetivo,
                .Agrupamento = nomeAgrupamento,
                .Inicio = Now
            }
            InitMaps()
            _escolasGravar.Clear()
            _freguesiasGravar.Clear()
            _disciplinasGravar.Clear()
            _cursosGravar.Clear()
            Dim idCodEscola As Integer
            ' If codEscola is not numeric, TryParse leaves idCodEscola at 0. That 0 then becomes
            ' the IdAgrupamento of every enrolment and the id of the D_Agrupamento row.
            Integer.TryParse(codEscola, idCodEscola)

            Dim registos = GetRegistos(anoLetivo, isAzores, nifEscola, idCodEscola, nomeAgrupamento, apenasInscricoes)
            SaveToBD(anoLetivo, idCodEscola, nomeAgrupamento, registos, apenasInscricoes)
            _logger.Fim = Now
        End Sub

        ''' <summary>
        ''' Returns one F_Inscricao per student and class, covering only Regular and
        ''' ProfissionalPreparatorio classes. When apenasInscricoes is set, or for pre-school
        ''' levels, the grade and absence lists are left empty.
        ''' </summary>
        Private Function GetRegistos(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As Integer, nomeAgrupamentoOuEscola As String, apenasInscricoes As Boolean) As List(Of F_Inscricao)
            Dim inscricoes As New List(Of F_Inscricao)
            ' When the loader yields no warehouse, the list comes back empty. SaveToBD still runs
            ' afterwards, creating the tables and the year and agrupamento rows.
            Dim wareHouse = (New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing)).GetWareHouse(SubSistema.TemProfissional(False), False, False, False, False, False)
            If wareHouse Is Nothing Then
                Return inscricoes
            End If

            If _logger Is Nothing Then
                _logger = New LogManager With {
                    .AnoLetivo = anoLetivo,
                    .Agrupamento = nomeAgrupamentoOuEscola,
                    .Inicio = Now
                }
            End If

            ' Filled with keys of the form "1#name#sigla" built by GetDisciplinasOficiais.
            ' IsDisciplinaOficial builds its probe key in the same form.
            Dim disciplinasOficiais As New HashSet(Of String)(GetDisciplinasOficiais())
            ' Start and end dates of periods 1 to 3 from the warehouse. Absences are counted only
            ' for periods found in this dictionary, while grades are read for every PeriodsEnum
            ' value.
            Dim periods = New Dictionary(Of PeriodsEnum, Tuple(Of Date, Date))
            periods.Add(PeriodsEnum.Period1, Tuple.Create(wareHouse.DataPeriodoInicio(PeriodsEnum.Period1), wareHouse.DataPeriodoFim(PeriodsEnum.Period1)))
            periods.Add(PeriodsEnum.Period2, Tuple.Create(wareHouse.DataPeriodoInicio(PeriodsEnum.Period2), wareHouse.DataPeriodoFim(PeriodsEnum.Period2)))
            periods.Add(PeriodsEnum.Period3, Tuple.Create(wareHouse.DataPeriodoInicio(PeriodsEnum.Period3), wareHouse.DataPeriodoFim(PeriodsEnum.Period3)))
            Dim UtilService As New GLOBAL_.UtilService
            ' Ages are measured on two fixed days of the starting calendar year. For anoLetivo
            ' 2020, these are 2020-09-15 and 2020-12-31.
            Dim dataInicioSettembro = New Date(anoLetivo, 9, 15)
            Dim dataFimAno = New Date(anoLetivo, 12, 31)


            For Each grupoEnsino In wareHouse.Turmas.GroupBy(Function(x) x.TipoEnsino)

                ' Classes of any other teaching type are skipped entirely, so they get no
                ' enrolments and no count entry in the log.
                If Not Lists.IsIn(grupoEnsino.Key, {TipoEnsino.Regular, TipoEnsino.ProfissionalPreparatorio}) Then Continue For
                Dim totalAlunosPorTipoEnsino = 0

                For Each turma In grupoEnsino.OrderBy(Function(x) x.AnoID)
                    Dim idAno = GetIdAno(turma.Level)
                    Dim idEscola = GetIdEscola(turma.Escola)
                    Dim idCurso = GetIdCurso(turma.Curriculo, turma.Level)
                    Dim isPre = LevelEnum.AnosPre.Contains(turma.Level)
                    ' The official subjects of the class are computed here, but enrolment grades
                    ' below are built from aluno.Disciplinas, which is filtered the same way.
                    Dim disciplinasTurma = turma.Disciplinas.Where(Function(d) IsDisciplinaOficial(disciplinasOficiais, grupoEnsino.Key, d)).OrderBy(Function(d) d.Ordem).ToList()

                    ' A student is taken only when both the class id and the enrolment type match.
                    ' totalAlunosPorTipoEnsino therefore counts enrolments under this teaching
                    ' type.
                    For Each aluno In wareHouse.Students.Where(Function(a) a.Matricula.IDClasse = turma.ID AndAlso a.Matricula.Tipo = grupoEnsino.Key)
                        totalAlunosPorTipoEnsino += 1
                        Dim inscricao As New F_Inscricao
                        inscricao.AnoLetivo = anoLetivo
                        inscricao.Idade15Set = UtilService.CalculaIdade(aluno.Nascimento, dataInicioSettembro)
                        inscricao.Idade31Dez = UtilService.CalculaIdade(aluno.Nascimento, dataFimAno)
                        ' Only the first character of the sex value is used. GetIdSexoFromSigla
                        ' maps "F" to 1 and "M" to 2, and anything else, including an empty value,
                        ' to 0.
                        inscricao.IdSexo = GetIdSexoFromSigla(aluno.Sexo.ToString.FirstOrDefault())
                        inscricao.IdNaturalidade = GetIdPais(aluno.Naturalidade)
                        inscricao.IdNacionalidade = GetIdPais(aluno.Nacionalidade)
                        inscricao.IdFreguesiaResidencia = GetIdFreguesia(aluno.FreguesiaResi)
                        ' An aggregate size of zero or less is stored as an empty string rather
                        ' than "0".
                        inscricao.TamanhoAgregadoFamiliar = If(aluno.NElementosAgregado > 0, CStr(aluno.NElementosAgregado), "")
                        inscricao.IdAgrupamento = codEscola
                        inscricao.IdEscola = idEscola
                        inscricao.IdCurso = idCurso
                        inscricao.IdAnoDaTurma = idAno
                        inscricao.Turma = turma.Nome
                        inscricao.IdAnoDoAluno = GetIdAno(aluno.Matricula.Level)
                        inscricao.IdNivelNaTurma = GetIdNivelEnsino(aluno.Matricula.Level)
                        inscricao.IdTipologiaEnsino = GetIdTipologia(aluno.Matricula.Level)
                        inscricao.TemComputador = BoolToString(aluno.Matricula.HasComputer)
                        inscricao.TemInternet = BoolToString(aluno.Matricula.HasInternet)
                        inscricao.IdEscalaoASE = GetIdEscalao(aluno.Matricula.EscalaoAse)
                        inscricao.UsaTransporteEscolar = BoolToString(aluno.Matricula.UsaTransporte)
                        inscricao.EnsinoArticulado = BoolToString(aluno.Matricula.EnsinoArticulado)
                        inscricao.NEE = BoolToString(aluno.Matricula.NEE)
                        inscricao.AEC = BoolToString(aluno.Matricula.AEC)
                        inscricao.ReduzTurma = BoolToString(aluno.Matricula.ReduzTurma)
                        inscricao.PIEF = BoolToString(aluno.Matricula.PIEF)
                        inscricao.CEI = BoolToString(aluno.Matricula.CEI)
                        inscricao.CurriculoAlternativo = BoolToString(aluno.Matricula.PCA)
                        ' _situacoes holds an entry for every RegistrationSituationEnum value, so
                        ' this indexer cannot miss. Situations without a mapping resolve to 0.
                        inscricao.IdSituacao = _situacoes(aluno.Matricula.Situation)
                        inscricao.DataSituacao = DateToString(aluno.Matricula.SituationDate)
                        inscricao.Progride = BoolToString(aluno.Matricula.Aproved)

                        inscricao.Mae = New F_Mae
                        inscricao.Mae.Idade15Set = UtilService.CalculaIdade(aluno.Mae.Nascimento, dataInicioSettembro)
                        inscricao.Mae.Idade31Dez = UtilService.CalculaIdade(aluno.Mae.Nascimento, dataFimAno)
                        inscricao.Mae.CP4CP3Localidade = FormataMorada(aluno.Mae.CP4, aluno.Mae.CP3, aluno.Mae.LocalidadeCP)
                        inscricao.Mae.IdNacionalidade = GetIdPais(aluno.Mae.Nacionalidade)
                        inscricao.Mae.IdNaturalidade = GetIdPais(aluno.Mae.Naturalidade)
                        inscricao.Mae.IdAreaProfissional = GetIdProfissao(aluno.Mae.CodigoProfissao)
                        inscricao.Mae.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.Mae.IdSituacaoEmprego)
                        inscricao.Mae.IdFormacaoAcademica = aluno.Mae.Habilitacao

                        inscricao.Pai = New F_Pai
                        inscricao.Pai.Idade15Set = UtilService.CalculaIdade(aluno.Pai.Nascimento, dataInicioSettembro)
                        inscricao.Pai.Idade31Dez = UtilService.CalculaIdade(aluno.Pai.Nascimento, dataFimAno)
                        inscricao.Pai.CP4CP3Localidade = FormataMorada(aluno.Pai.CP4, aluno.Pai.CP3, aluno.Pai.LocalidadeCP)
                        inscricao.Pai.IdNacionalidade = GetIdPais(aluno.Pai.Nacionalidade)
                        inscricao.Pai.IdNaturalidade = GetIdPais(aluno.Pai.Naturalidade)
                        inscricao.Pai.IdAreaProfissional = GetIdProfissao(aluno.Pai.CodigoProfissao)
                        inscricao.Pai.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.Pai.IdSituacaoEmprego)
                        inscricao.Pai.IdFormacaoAcademica = aluno.Pai.Habilitacao

                        inscricao.EE = New F_EncarregadoEducacao
                        inscricao.EE.Idade15Set = UtilService.CalculaIdade(aluno.EncEdu.Nascimento, dataInicioSettembro)
                        inscricao.EE.Idade31Dez = UtilService.CalculaIdade(aluno.EncEdu.Nascimento, dataFimAno)
                        inscricao.EE.IdParentesco = GetIdParentesco(aluno.EncEduParentesco)
                        inscricao.EE.CP4CP3Localidade = FormataMorada(aluno.EncEdu.CP4, aluno.EncEdu.CP3, aluno.EncEdu.LocalidadeCP)
                        inscricao.EE.IdNacionalidade = GetIdPais(aluno.EncEdu.Nacionalidade)
                        inscricao.EE.IdNaturalidade = GetIdPais(aluno.EncEdu.Naturalidade)
                        inscricao.EE.IdAreaProfissional = GetIdProfissao(aluno.EncEdu.CodigoProfissao)
                        inscricao.EE.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.EncEdu.IdSituacaoEmprego)
                        inscricao.EE.IdFormacaoAcademica = aluno.EncEdu.Habilitacao

                        inscricao.Avaliacoes = New List(Of F_Avaliacao)
                        inscricao.Ausencias = New List(Of F_Ausencia)

                        ' Pre-school and enrolment-only records stop here with empty, non-Nothing
                        ' grade and absence lists. SaveToBD relies on that when it checks .Any().
                        If apenasInscricoes OrElse isPre Then
                            inscricoes.Add(inscricao)
                            Continue For
                        End If

                        For Each disciplina In aluno.Disciplinas
                            If Not IsDisciplinaOficial(disciplinasOficiais, grupoEnsino.Key, disciplina) Then Continue For
                            ' Only the name decides the subject id. Two subjects with the same
                            ' BuildKey of their name share one id, and the sigla is kept only on
                            ' the first one created.
                            Dim idDisciplina = GetIdDisciplina(grupoEnsino.Key, disciplina.Nome, disciplina.Sigla)

                            ' Walks every PeriodsEnum value. CInt(period) is stored as IdMomento,
                            ' so the enum's integer values must line up with the D_Momento ids 1
                            ' to 7 that GetMomentos seeds.
                            For Each period As PeriodsEnum In [Enum].GetValues(GetType(PeriodsEnum))
                                Dim idMomento = CInt(period)
                                ' Takes the first non-empty evaluation of the period. Any later
                                ' evaluations for the same period are ignored.
                                Dim nota = disciplina.Evaluations.FirstOrDefault(Function(e) e.Period = period AndAlso Not e.IsEmpty)

                                If nota IsNot Nothing Then
                                    ' ToInt32 returns -1 for text, which steers the validity check
                                    ' and the id lookup to the qualitative path. For example, "B"
                                    ' gives -1 and maps to D_Avaliacao 204, "14" at nivel 5 maps
                                    ' to 114, and "14" at nivel 4 is rejected.
                                    Dim val = ToInt32(nota.Classification)
                                    Dim isValid = IsAvaliacaoValid(nota.Classification, val, inscricao.IdNivelNaTurma)

                                    If isValid Then
                                        Dim avaliacao As New F_Avaliacao
                                        avaliacao.IdDisciplina = idDisciplina
                                        avaliacao.IdMomento = idMomento
                                        avaliacao.IdAvaliacao = GetIdAvaliacao(nota.Classification, val, inscricao.IdNivelNaTurma)

                                        inscricao.Avaliacoes.Add(avaliacao)
                                    End If
                                End If

                                ' Only periods 1 to 3 are in the periods dictionary, so the other
                                ' PeriodsEnum values never get absence rows.
                                If periods.ContainsKey(period) Then
                                    Dim period_dates As Tuple(Of Date, Date)
                                    Dim ausencia As New F_Ausencia
                                    ausencia.IdDisciplina = idDisciplina
                                    ausencia.IdMomento = idMomento

                                    period_dates = periods(period)
                                    ' Keeps the three counted absence types whose day falls
                                    ' between the period's start and end dates. The time of day is
                                    ' removed on both sides before comparing.
                                    Dim faltas_justificaveis As IEnumerable(Of Falta) = disciplina.Faltas.Where(Function(x) x.Type.IsIn(AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.Justificada, AbsenceTypeEnum.Disciplinar) AndAlso x.Day.Date.IsBetween(period_dates.Item1.Date, period_dates.Item2.Date))

                                    Dim faltasPorTipo As IEnumerable(Of IGrouping(Of AbsenceTypeEnum, Falta)) = faltas_justificaveis.GroupBy(Function(x) x.Type)
                                    Dim atLeastOneFalta As Boolean = False
                                    ' Each group holds at least one absence, so every present type
                                    ' gets its count. Types with no absences keep the F_Ausencia
                                    ' default.
                                    For Each gp As IGrouping(Of AbsenceTypeEnum, Falta) In faltasPorTipo
                                        Dim tipo As AbsenceTypeEnum = gp.Key
                                        Dim tot As Integer = gp.Count()
                                        If tot > 0 Then
                                            If tipo = AbsenceTypeEnum.Injustificada Then
                                                ausencia.FaltasInjustificadas = tot
                                            ElseIf tipo = AbsenceTypeEnum.Justificada Then
                                                ausencia.FaltasJustificadas = tot
                                            ElseIf tipo = AbsenceTypeEnum.Disciplinar Then
                                                ausencia.FaltasDisciplinares = tot
                                            End If
                                            atLeastOneFalta = True
                                        End If
                                    Next

                                    ' The row is added even when all three counts stay at their
                                    ' defaults. Every official subject therefore has one absence
                                    ' row per counted period.
                                    inscricao.Ausencias.Add(ausencia)
                                End If
                            Next
                        Next
                        inscricoes.Add(inscricao)
                    Next
                Next
                ' Assigning through the indexer replaces any earlier value for the same teaching
                ' type instead of adding to it.
                _logger.TotalAlunosPorTipoEnsino.Item(grupoEnsino.Key.ToString()) = totalAlunosPorTipoEnsino
            Next
            Return inscricoes
        End Function

        ''' <summary>
        ''' Yes/no flags are stored as the Portuguese words "Sim" and "Não", not as bits.
        ''' </summary>
        Private Shared Function BoolToString(value As Boolean) As String
            Return If(value, "Sim", "Não")
        End Function

        Private Function GetNomeAgrupamento(codEscola As String) As String
            Dim cod As Integer = 0
            Integer.TryParse(codEscola, cod)
            Return GLOBAL_.EscolaService.GetNomeAgrupamentoOuEscola(cod)
        End Function

        ''' <summary>
        ''' Both Date's default value and any date in 1900 become an empty string. Other dates are
        ''' formatted as dd/mm/yyyy with zero padding by the MilaLia helper.
        ''' </summary>
        Private Shared Function DateToString(value As Date) As String
            If value = Nothing OrElse value.Year = 1900 Then Return ""
            Return MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(value)
        End Function

        Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As MatriculaDisciplina) As Boolean
            Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
        End Function

        Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As DisciplinaTurma) As Boolean
            Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
        End Function

        ''' <summary>
        ''' For ProfissionalPreparatorio, every subject counts. For other types, the key is
        ''' "{CInt(tipoEnsino)}#nome#sigla" compared without regard to case through a linear
        ''' Contains. Because the stored keys all start with "1#", only a type whose integer value
        ''' is 1 can match.
        ''' </summary>
        Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, nome As String, sigla As String) As Boolean
            If tipoEnsino = TipoEnsino.ProfissionalPreparatorio Then Return True

            Return disciplinasOficiais.Contains(String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla), StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Reads subjects flagged Oficial = 1 and builds the "1#NomeExtenso#Sigla" key inside the
        ''' SQL. The result is a flat list of strings for the HashSet in GetRegistos.
        ''' </summary>
        Private Shared Function GetDisciplinasOficiais() As List(Of String)
            Dim oficiais As New List(Of String)

            Dim temp As List(Of String) = DataTables.ColumnAsList(Of String)(
                GalmelioDal.DALENSINOBASICO.DB.Select("'1#' +" & GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & "+ '#' + " & GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Sigla).
                    From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema).
                    Where(GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Oficial).IsEqualTo(1).
                    ExecuteDataSet().Tables(0))

            If temp.Any Then oficiais.AddRange(temp)

            Return oficiais
        End Function

        ''' <summary>
        ''' Formats a postcode plus locality, padding the three-digit part with zeros. For example,
        ''' cp4 1000, cp3 5 and "Localidade" give "1000-005 Localidade". A cp4 of 0 returns the
        ''' locality alone, whatever cp3 is.
        ''' </summary>
        Private Shared Function FormataMorada(cp4 As Integer, cp3 As Integer, morada As String) As String
            If cp4 = 0 Then Return morada
            Return $"{cp4}-{cp3.ToString.PadLeft(3, "0"c)} {morada}"
        End Function

        ''' <summary>
        ''' A blank or unknown name is logged by its trimmed form and mapped to 0. A known one is
        ''' queued in _freguesiasGravar so that SaveToBD writes it. The list can hold the same name
        ''' more than once.
        ''' </summary>
        Private Function GetIdFreguesia(freguesia As String) As Integer
            Dim key = Trim(freguesia)
            If String.IsNullOrWhiteSpace(freguesia) OrElse Not _freguesias.ContainsKey(key) Then
                _logger.Freguesias.Add(key)
                Return 0
            Else
                Dim v = _freguesias(key)
                _freguesiasGravar(v.Id) = v
                Return v.Id
            End If
        End Function

        ''' <summary>
        ''' Works the same way as GetIdFreguesia. The only difference is that resolved schools also
        ''' get their IdAgrupamento set in SaveToBD before they are saved.
        ''' </summary>
        Private Function GetIdEscola(escola As String) As Integer
            Dim key = Trim(escola)
            If String.IsNullOrWhiteSpace(escola) OrElse Not _escolas.ContainsKey(key) Then
                _logger.Escolas.Add(key)
                Return 0
            Else
                Dim v = _escolas(key)
                _escolasGravar(v.Id) = v
                Return v.Id
            End If
        End Function

        ''' <summary>
        ''' Codes 1 to 9 pass through unchanged, and any other value, including 0, is stored as 8.
        ''' </summary>
        Private Function GetIdSituacaoEmprego(idSit As Integer) As Integer
            If idSit.IsBetween(1, 9) Then Return idSit
            Return 8
        End Function

        ''' <summary>
        ''' A blank code returns 0 before the lookup. An unknown code also gives 0, because
        ''' GetValueFromDic returns Nothing for reference types.
        ''' </summary>
        Private Function GetIdProfissao(codProf As String) As Integer
            If String.IsNullOrWhiteSpace(codProf) Then Return 0
            Dim profissao As D_ClasseProfissao = GetValueFromDic(Of D_ClasseProfissao)(codProf, _profissoes)
            Return If(profissao Is Nothing, 0, profissao.Id)
        End Function

        Private Function GetIdConcelho(concelho As String) As Integer
            Dim profissao As D_Concelho = GetValueFromDic(Of D_Concelho)(concelho, _concelhos)
            Return If(profissao Is Nothing, 0, profissao.Id)
        End Function

        ''' <summary>
        ''' Returns the cached id when the name key is known. Otherwise it creates a subject with id
        ''' max + 1 (or 1 when the map is empty), uses that same value as Ordem and queues the
        ''' subject for insertion. For example, stored ids up to 12 mean the next new subject gets
        ''' 13.
        ''' </summary>
        Private Function GetIdDisciplina(tipoEnsino As Integer, nome As String, sigla As String) As Integer
            Dim key As String = D_Disciplina.BuildKey(nome)
            If (_disciplinas.ContainsKey(key)) Then Return _disciplinas(key).Id

            Dim newId = If(_disciplinas.Values.Any(), _disciplinas.Values.Max(Function(x) x.Id) + 1, 1)
            Dim newDisciplina As New D_Disciplina With {
                .Id = newId,
                .Descricao = nome,
                .Sigla = sigla,
                .Ordem = newId
            }
            _disciplinas(key) = newDisciplina
            _disciplinasGravar.Add(newDisciplina)
            Return newId
        End Function

        ''' <summary>
        ''' Blank names and CEF or vocational levels share id 0. Other names are first normalised by
        ''' TrataCurso and then looked up by that exact normalised text.
        ''' </summary>
        Private Function GetIdCurso(nomeCurso As String, nivel As LevelEnum) As Integer
            Dim id As Integer
            If String.IsNullOrWhiteSpace(nomeCurso) Then
                id = _cursoOutrasOfertas.Id
            ElseIf LevelEnum.AnosCEF.Contains(nivel) OrElse LevelEnum.AnosVocacional.Contains(nivel) Then
                id = _cursoOutrasOfertas.Id
            Else
                Dim curso = TrataCurso(nomeCurso)
                If _cursos.ContainsKey(curso) Then
                    id = _cursos(curso).Id
                Else
                    ' New ids follow the highest id already known, which includes the rows
                    ' InitMaps loaded from D_Curso. With only "Outras ofertas" (id 0) present, the
                    ' first new course gets 1.
                    Dim newId As Integer = If(_cursos.Values.Any(), _cursos.Values.Max(Function(x) x.Id) + 1, 1)

                    Dim newCurso As New D_Curso With {
                        .Id = newId,
                        .Descricao = curso,
                        .Ordem = newId
                    }

                    _cursos(curso) = newCurso
                    _cursosGravar.Add(newCurso)

                    id = newId
                End If
            End If
            Return id
        End Function

        ''' <summary>
        ''' Collapses variant course names into shared descriptions. The pre-school check needs an
        ''' exact lower-case match, and the ciclo checks look for a substring. For names with "(",
        ''' the regex removes bracketed and quoted spans, so "Curso (A) de (B)" becomes "Curso". A
        ''' name with brackets but no "(" is only trimmed.
        ''' </summary>
        Private Function TrataCurso(curso As String) As String
            If String.IsNullOrWhiteSpace(curso) Then Return curso
            Dim c = curso.ToLower()
            If c.IsIn({"pre", "pre - dl nº 21/2010/a"}) Then
                Return "Pré-Escolar"
            ElseIf c.Contains("1º ciclo") Then
                Return "1º Ciclo Ensino Básico"
            ElseIf c.Contains("2º ciclo") Then
                Return "2º Ciclo Ensino Básico"
            ElseIf c.Contains("3º ciclo") Then
                Return "3º Ciclo Ensino Básico"
            ElseIf curso.Contains("(") Then
                'remove os parentesis rectos e tudo o que estiver no meio
                'remove tb paretenses, aspas e plicas
                Return Trim(Regex.Replace(curso, REGEX_PARENTESES, ""))
            End If
            Return Trim(curso)
        End Function
        ''' <summary>
        ''' Folds the Pro and Rec variants of years 10, 11 and 12 into the plain year ids.
        ''' GetAnosEscolares leaves professional and recurrent levels out of D_AnoEscolar.
        ''' </summary>
        Private Function GetIdAno(level As LevelEnum) As Integer
            Dim id As Integer = level.ID
            If id = LevelEnum.Y10Pro.ID OrElse
                id = LevelEnum.Y10Rec.ID Then
                Return LevelEnum.Y10.ID
            ElseIf id = LevelEnum.Y11Pro.ID OrElse
                id = LevelEnum.Y11Rec.ID Then
                Return LevelEnum.Y11.ID
            ElseIf id = LevelEnum.Y12Pro.ID OrElse
                id = LevelEnum.Y12Rec.ID Then
                Return LevelEnum.Y12.ID
            Else
                Return level.ID
            End If
        End Function

        ''' <summary>
        ''' Blank values, "sem escalão" and "&lt;s/d&gt;" give 0. Otherwise only the last character,
        ''' in upper case, is looked up against the D_ASE descriptions, so "Escalão A" looks up "A".
        ''' A miss also gives 0.
        ''' </summary>
        Private Function GetIdEscalao(escalao As String) As Integer
            Dim defVal As Integer = 0
            If String.IsNullOrWhiteSpace(escalao) OrElse escalao.ToLower().IsIn({"sem escalão", "<s/d>"}) Then
                Return defVal
            End If

            Dim lastChar As String = escalao.Last().ToString.ToUpper()
            Dim val As Integer = GetValueFromDic(lastChar, _escaloesASE)
            If val <> 0 Then
                Return val
            End If
            Return defVal
        End Function

        Private Function GetIdSexoFromSigla(sigla As String) As Integer
            If sigla = "F" Then Return 1
            If sigla = "M" Then Return 2
            Return 0
        End Function

        ''' <summary>
        ''' The lookup uses the trimmed sigla against the map built from MISI nationalities. The
        ''' same map serves both nationality and naturality, because D_Naturalidade is seeded from
        ''' the same list.
        ''' </summary>
        Private Function GetIdPais(sigla As String) As Integer
            Dim pais As D_Nacionalidade = GetValueFromDic(Of D_Nacionalidade)(sigla, _paises)

            Return If(pais Is Nothing, 0, pais.Id)
        End Function

        ''' <summary>
        ''' Matches the trimmed text exactly against the D_Parentesco default descriptions, and
        ''' returns 0 when nothing matches.
        ''' </summary>
        Private Function GetIdParentesco(parentesco As String) As Integer
            Return GetValueFromDic(parentesco, _parentescos)
        End Function

        ''' <summary>
        ''' Trim here is the Visual Basic function, which turns Nothing into an empty string, so a
        ''' null key never reaches ContainsKey. A missing key returns Nothing for class types.
        ''' </summary>
        Private Function GetValueFromDic(Of T)(key As String, dic As Dictionary(Of String, T)) As T
            Dim defVal As T = Nothing
            Dim tkey As String = Trim(key)
            If Not dic.ContainsKey(tkey) Then Return defVal
            Return dic(tkey)
        End Function

        ''' <summary>
        ''' This non-generic overload is chosen for integer maps and returns 0 instead of the type
        ''' default. It behaves the same way, but it keeps callers from depending on Nothing
        ''' converting to 0.
        ''' </summary>
        Private Function GetValueFromDic(key As String, dic As Dictionary(Of String, Integer)) As Integer
            Dim defVal As Integer = 0
            Dim tkey As String = Trim(key)
            If Not dic.ContainsKey(tkey) Then Return defVal
            Return dic(tkey)
        End Function

        ''' <summary>
        ''' Rebuilds every lookup at the start of a run. Where names repeat, grouping by key keeps
        ''' the first member. The cursos and disciplinas maps come from the target database, so ids
        ''' already stored are reused.
        ''' </summary>
        Private Sub InitMaps()
            _escolas = GetEscolas()
            _paises = (From x In GetPaises() Group By k = Trim(x.Sigla) Into gp = Group Select key = k, pais = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.pais)
            _concelhos = (From x In GetConcelhos() Group By k = Trim(x.Descricao) Into gp = Group Select key = k, concelho = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.concelho)
            _freguesias = (From x In GetFreguesias() Group By k = Trim(x.Descricao) Into gp = Group Select key = k, freguesia = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.freguesia)
            _parentescos = (From x In D_Parentesco.GetDefaults() Group By k = Trim(x.Descricao) Into gp = Group Select key = k, parentesco = gp.First().Id).ToDictionary(Function(x) x.key, Function(x) x.parentesco)
            ' This map alone is keyed by the untrimmed Descricao, while GetIdEscalao looks up a
            ' single upper-case character.
            _escaloesASE = (From x In D_ASE.GetDefaults() Group By k = x.Descricao Into gp = Group Select key = k, ase = gp.First().Id).ToDictionary(Function(x) x.key, Function(x) x.ase)
            _profissoes = GetClassesProfissao()
            _situacoes = GetSituacoesDic()
            ' Only the qualitative grades (ids 201 to 207) are kept, keyed by their upper-case
            ' descriptions. Numeric grades are resolved arithmetically in GetIdAvaliacao.
            _avaliacoesQualitativas = (From x In GetTipoAvaliacoes().Where(Function(x) x.Id >= 200) Group By k = x.Descricao Into gp = Group Select key = k, qual = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.qual)

            ' When D_Curso or D_Disciplina does not exist yet, the matching map is not replaced
            ' and keeps whatever this instance held before, which is empty on the first run.
            Using db = DBFactory.OpenDbConnection
                If db.TableExists("D_Curso") Then
                    Dim todosCursos = db.Select(Of D_Curso)()

                    _cursos = (From x In todosCursos Group By k = x.Descricao Into gp = Group Select key = k, curso = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.curso)
                End If
                If db.TableExists("D_Disciplina") Then
                    Dim todasDisciplinas = db.Select(Of D_Disciplina)()
                    _disciplinas = (From x In todasDisciplinas Group By k = x.BuildKey() Into gp = Group Select key = k, disciplina = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.disciplina)
                End If
            End Using

        End Sub

        ''' <summary>
        ''' Creates the table from the OrmLite model only when it does not exist. An existing table
        ''' is left as it is, even if its columns differ.
        ''' </summary>
        Private Sub CheckIfCreateTable(Of T As {Class, New})(db As IDbConnection, tableName As String)
            If Not db.TableExists(tableName) Then db.CreateTable(Of T)()
        End Sub

        ''' <summary>
        ''' Seed rows are inserted only in the same call that creates the table. Seed data is
        ''' therefore never added to, or refreshed in, a table that already exists.
        ''' </summary>
        Private Sub CheckIfCreateTableAndInsert(Of T As {Class, New})(db As IDbConnection, tableName As String, toInsert As IEnumerable(Of T))

            If Not db.TableExists(tableName) Then
                db.CreateTable(Of T)()
                db.InsertAll(toInsert)
            End If

        End Sub

        ''' <summary>
        ''' CreateBD must run first so that every table exists. Dimensions are written before facts,
        ''' and each fact row needs the identity ids of the rows it points to.
        ''' </summary>
        Private Sub SaveToBD(anoLetivo As Integer, codAgrup As Integer, nomeAgrup As String, inscricoes As IEnumerable(Of F_Inscricao), apenasInscricoes As Boolean)
            CreateBD()
            Using db = DBFactory.OpenDbConnection
                ' The year and agrupamento rows are inserted only when their id is missing. A
                ' later run with a different name for the same code keeps the old description.
                If db.Count(Of D_AnoLetivo)(Function(x) x.Id = anoLetivo) = 0 Then
                    db.Insert({New D_AnoLetivo With {.Id = anoLetivo, .Descricao = D_AnoLetivo.GetDescricao(anoLetivo), .Ordem = anoLetivo}})
                End If

                If db.Count(Of D_Agrupamento)(Function(x) x.Id = codAgrup) = 0 Then
                    db.Insert({New D_Agrupamento With {.Id = codAgrup, .Descricao = nomeAgrup, .Ordem = codAgrup}})
                End If

                If _escolasGravar.Any() Then
                    For Each v In _escolasGravar.Values
                        v.IdAgrupamento = codAgrup
                    Next
                    ' Save inserts new ids and updates existing ones, so the school rows are
                    ' refreshed with the current name and agrupamento on every run.
                    db.Save(_escolasGravar.Values.ToArray())
                End If

                db.Save(_freguesiasGravar.Values.ToArray())

                If _cursosGravar.Any() Then
                    db.InsertAll(_cursosGravar.ToArray())
                End If

                If _disciplinasGravar.Any() Then
                    db.InsertAll(_disciplinasGravar.ToArray())
                End If

                ' In enrolment-only mode, enrolments are inserted in batches of 1000, and the
                ' parent rows are never written. IdMae, IdPai and IdEncarregadoEducacao keep their
                ' default values.
                If apenasInscricoes Then
                    For Each listaInscricoes In (New UtilService).GetSplittedList(inscricoes, 1000)
                        db.InsertAll(listaInscricoes)
                    Next
                Else
                    ' Each enrolment needs several round trips. The three parent rows go in first
                    ' so their identity ids can be stored on the enrolment, and the enrolment's
                    ' own id is then copied to its grades and absences. No transaction wraps these
                    ' inserts, so rows written before an exception stay in the database.
                    For Each inscricao In inscricoes

                        db.Insert({inscricao.Mae})
                        ' GetLastInsertId reads the identity produced on this same connection by
                        ' the previous insert. Any other insert placed in between would shift
                        ' every id.
                        inscricao.IdMae = CInt(db.GetLastInsertId())

                        db.Insert({inscricao.Pai})
                        inscricao.IdPai = CInt(db.GetLastInsertId())

                        db.Insert({inscricao.EE})
                        inscricao.IdEncarregadoEducacao = CInt(db.GetLastInsertId())

                        db.Insert({inscricao})
                        Dim idInscricao As Integer = CInt(db.GetLastInsertId())

                        If inscricao.Avaliacoes IsNot Nothing AndAlso inscricao.Avaliacoes.Any() Then
                            For Each avaliacao In inscricao.Avaliacoes
                                avaliacao.IdInscricao = idInscricao
                            Next
                            db.InsertAll(inscricao.Avaliacoes)
                        End If

                        If inscricao.Ausencias IsNot Nothing AndAlso inscricao.Ausencias.Any() Then
                            For Each ausencia In inscricao.Ausencias
                                ausencia.IdInscricao = idInscricao
                            Next
                            db.InsertAll(inscricao.Ausencias)
                        End If

                    Next
                End If

                ' Indexes are built after the data is loaded. Each index check opens its own
                ' connection while this one stays open.
                If _createIndexes Then CreateIndexes()
            End Using
        End Sub

        ''' <summary>
        ''' Ensures that every dimension and fact table exists and seeds the fixed dimensions on
        ''' first creation. D_Freguesia and D_Escola start with only an empty member, and SaveToBD
        ''' fills them with the members that were referenced.
        ''' </summary>
        Private Sub CreateBD()
            ' Several profession codes share one class, so the classes are deduplicated by Id.
            ' Without this, the insert would repeat primary keys.
            Dim prof As List(Of D_ClasseProfissao) = (From x In _profissoes.Values Group By k = x.Id Into gp = Group Select gp.First()).ToList()
            Dim paises As List(Of D_Nacionalidade) = _paises.Values.ToList()
            Dim concelhos As List(Of D_Concelho) = _concelhos.Values.ToList()

            Using db = DBFactory.OpenDbConnection
                CheckIfCreateTable(Of D_Agrupamento)(db, NameOf(D_Agrupamento))
                CheckIfCreateTableAndInsert(Of D_Escola)(db, NameOf(D_Escola), {DimensaoBase.CreateEmpty(Of D_Escola)()})
                CheckIfCreateTable(Of D_AnoLetivo)(db, NameOf(D_AnoLetivo))
                CheckIfCreateTable(Of D_Disciplina)(db, NameOf(D_Disciplina))
                CheckIfCreateTableAndInsert(Of D_Curso)(db, NameOf(D_Curso), {_cursoOutrasOfertas})
                CheckIfCreateTableAndInsert(Of D_Concelho)(db, NameOf(D_Concelho), concelhos)
                CheckIfCreateTableAndInsert(Of D_Freguesia)(db, NameOf(D_Freguesia), {DimensaoBase.CreateEmpty(Of D_Freguesia)()})
                CheckIfCreateTableAndInsert(Of D_FormacaoAcademica)(db, NameOf(D_FormacaoAcademica), D_FormacaoAcademica.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_SituacaoEmprego)(db, NameOf(D_SituacaoEmprego), D_SituacaoEmprego.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_ClasseProfissao)(db, NameOf(D_ClasseProfissao), prof)
                CheckIfCreateTableAndInsert(Of D_Nacionalidade)(db, NameOf(D_Nacionalidade), paises)
                CheckIfCreateTableAndInsert(Of D_Naturalidade)(db, NameOf(D_Naturalidade), paises.Select(Function(x) D_Naturalidade.FromNacionalidade(x)).ToList())
                CheckIfCreateTableAndInsert(Of D_Parentesco)(db, NameOf(D_Parentesco), D_Parentesco.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_ASE)(db, NameOf(D_ASE), D_ASE.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_Situacao)(db, NameOf(D_Situacao), D_Situacao.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_Sexo)(db, NameOf(D_Sexo), D_Sexo.GetDefaults())
                CheckIfCreateTableAndInsert(Of D_AnoEscolar)(db, NameOf(D_AnoEscolar), GetAnosEscolares())
                CheckIfCreateTableAndInsert(Of D_Momento)(db, NameOf(D_Momento), GetMomentos())
                CheckIfCreateTableAndInsert(Of D_TipologiaEnsino)(db, NameOf(D_TipologiaEnsino), GetTipologias())
                CheckIfCreateTableAndInsert(Of D_NivelEnsino)(db, NameOf(D_NivelEnsino), GetNiveisEnsino())
                CheckIfCreateTableAndInsert(Of D_Avaliacao)(db, NameOf(D_Avaliacao), GetTipoAvaliacoes())

                ' Fact tables are created empty. SaveToBD fills them in an order that follows
                ' their id references.
                CheckIfCreateTable(Of F_Mae)(db, NameOf(F_Mae))
                CheckIfCreateTable(Of F_Pai)(db, NameOf(F_Pai))
                CheckIfCreateTable(Of F_EncarregadoEducacao)(db, NameOf(F_EncarregadoEducacao))
                CheckIfCreateTable(Of F_Inscricao)(db, NameOf(F_Inscricao))
                CheckIfCreateTable(Of F_Avaliacao)(db, NameOf(F_Avaliacao))
                CheckIfCreateTable(Of F_Ausencia)(db, NameOf(F_Ausencia))

            End Using
        End Sub

        ''' <summary>
        ''' Removes every table in the connected database, not only the ones this class creates.
        ''' Constraint checking is switched off per table, then each constraint listed in
        ''' CONSTRAINT_TABLE_USAGE is dropped through dynamic SQL, and finally every table is
        ''' dropped.
        ''' </summary>
        Public Sub DropAllTables()
            Using db = DBFactory.OpenDbConnection
                db.ExecuteSql("EXEC sp_MSforeachtable 'ALTER TABLE ? NOCHECK CONSTRAINT ALL'")

                db.ExecuteSql("declare @sql nvarchar(max);SELECT @sql = STUFF((SELECT '; ' + 'ALTER TABLE ' + Table_Name  +'  drop constraint ' + Constraint_Name from Information_Schema.CONSTRAINT_TABLE_USAGE ORDER BY Constraint_Name FOR XML PATH('')),1,1,'') EXECUTE (@sql)")

                db.ExecuteSql("EXEC sp_MSforeachtable 'DROP TABLE ?'")
            End Using
        End Sub

        ''' <summary>
        ''' Creates one single-column index for each listed foreign-key column of the fact tables.
        ''' It returns the executed statements joined by new lines, and repeated calls skip indexes
        ''' that already exist.
        ''' </summary>
        Public Function CreateIndexes() As String
            Dim tempCommand As String = ""
            Dim sbInscricoes = New String() {"AnoLetivo", "IdSexo", "IdNaturalidade", "IdNacionalidade", "IdFreguesiaResidencia", "IdAgrupamento", "IdEscola", "IdCurso", "IdAnoDaTurma", "IdAnoDoAluno", "IdNivelNaTurma", "IdTipologiaEnsino", "IdEscalaoASE", "IdSituacao", "IdMae", "IdPai", "IdEncarregadoEducacao"}

            For Each campo In sbInscricoes
                tempCommand &= Environment.NewLine & CreateIndex("F_Inscricao", campo)
            Next

            Dim sbPaisRec = New String() {"IdNacionalidade", "IdNaturalidade", "IdAreaProfissional", "IdSituacaoEmprego", "IdFormacaoAcademica"}

            For Each campo In sbPaisRec
                tempCommand &= Environment.NewLine & CreateIndex("F_Mae", campo)
                tempCommand &= Environment.NewLine & CreateIndex("F_Pai", campo)
                tempCommand &= Environment.NewLine & CreateIndex("F_EncarregadoEducacao", campo)
            Next

            tempCommand &= Environment.NewLine & CreateIndex("F_EncarregadoEducacao", "IdParentesco")

            Dim sbAvaliacoes = New String() {"IdInscricao", "IdDisciplina", "IdMomento", "IdAvaliacao"}
            For Each campo In sbAvaliacoes
                tempCommand &= Environment.NewLine & CreateIndex("F_Avaliacao", campo)
            Next

            Dim sbAusencias = New String() {"IdInscricao", "IdDisciplina", "IdMomento"}
            For Each campo In sbAusencias
                tempCommand &= Environment.NewLine & CreateIndex("F_Ausencia", campo)
            Next
            Return tempCommand
        End Function

        ''' <summary>
        ''' Wraps a single column in an array so that it can use the multi-column overload.
        ''' </summary>
        Private Function CreateIndex(tabela As String, coluna As String) As String
            Return CreateIndex(tabela, {coluna})
        End Function

        Private Function CreateIndex(tabela As String, colunas As String()) As String
            Dim colString = String.Join(",", colunas)
            ' The table and column names are joined with no separator. For example, F_Inscricao
            ' with IdSexo gives "idx_F_InscricaoIdSexo", and two columns A and B give "idx_TA_B".
            Dim indexName As String = "idx_" & tabela & String.Join("_", colunas)
            Dim sql = "IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[{1}]') AND name = N'{0}') CREATE NONCLUSTERED INDEX {0} ON [dbo].[{1}] ({2})"

            sql = String.Format(sql, indexName, tabela, colString)
            Using db = DBFactory.OpenDbConnection
                db.ExecuteSql(sql)
            End Using

            Return sql
        End Function

        ''' <summary>
        ''' The column aliases match the D_Nacionalidade property names so that ExecuteTypedList can
        ''' fill them. The empty member is put first so that it is part of the D_Nacionalidade and
        ''' D_Naturalidade seed rows.
        ''' </summary>
        Private Function GetPaises() As List(Of D_Nacionalidade)
            Dim paises As List(Of D_Nacionalidade) = GalmelioDal.DALMISI.DB.Select(
                    GalmelioDal.DALMISI.Nacionalidade_Misi.Columns.Pk_NacionalidadeMISI & " Id",
                    GalmelioDal.DALMISI.Nacionalidade_Misi.Columns.Nacionalidade & " Descricao",
                    GalmelioDal.DALMISI.Nacionalidade_Misi.Columns.Sigla & " Sigla"
                ).From(GalmelioDal.DALMISI.Nacionalidade_Misi.Schema).ExecuteTypedList(Of D_Nacionalidade)()
            paises.Insert(0, DimensaoBase.CreateEmpty(Of D_Nacionalidade))
            Return paises
        End Function

        ''' <summary>
        ''' CodConc is cast to int in SQL and used both as Id and as Ordem.
        ''' </summary>
        Private Function GetConcelhos() As List(Of D_Concelho)

            Dim concelhos As List(Of D_Concelho) = GalmelioDal.DALMISI.DB.Select(
                    "Cast(" & GalmelioDal.DALMISI.Concelhos_Misi.Columns.CodConc & " as int) Id",
                     GalmelioDal.DALMISI.Concelhos_Misi.Columns.Concelho & " Descricao",
                     "Cast(" & GalmelioDal.DALMISI.Concelhos_Misi.Columns.CodConc & " as int) Ordem"
                ).From(GalmelioDal.DALMISI.Concelhos_Misi.Schema).ExecuteTypedList(Of D_Concelho)()
            concelhos.Insert(0, DimensaoBase.CreateEmpty(Of D_Concelho))
            Return concelhos
        End Function

        ''' <summary>
        ''' Each freguesia keeps its full numeric code as Id and Ordem, and the concelho id is taken
        ''' from the first four characters of that code. For example, code "110601" gives freguesia
        ''' 110601 and concelho 1106. A row is skipped when either part fails to parse or is zero.
        ''' </summary>
        Private Function GetFreguesias() As List(Of D_Freguesia)
            Dim freguesias As New List(Of D_Freguesia)
            Dim tbFreguesias As DataTable = GalmelioDal.DALMISI.DB.Select(
                GalmelioDal.DALMISI.Freguesias_Misi.Columns.CodFreg,
                GalmelioDal.DALMISI.Freguesias_Misi.Columns.Freguesia
            ).From(GalmelioDal.DALMISI.Freguesias_Misi.Schema).ExecuteDataSet.Tables(0)

            For Each fRow As DataRow In tbFreguesias.Rows
                Dim freg As String = DataRows.Try(fRow, "CodFreg")
                Dim idFreg As Integer = ToInt32(freg)
                Dim idConc As Integer = ToInt32(TalroZoExtensions.SafeSubstring(freg, 0, 4))
                If idFreg > 0 AndAlso idConc > 0 Then
                    freguesias.Add(New D_Freguesia With {
                        .Id = idFreg,
                        .Descricao = DataRows.Try(fRow, "Freguesia"),
                        .Ordem = idFreg,
                        .IdConcelho = idConc
                    })
                End If
            Next
            Return freguesias
        End Function

        ''' <summary>
        ''' Maps each profession code to its profession class and records the class id as Id and as
        ''' Ordem. Rows without a code or a class are skipped, and a repeated code keeps the last
        ''' row read. The "" key maps to the empty member.
        ''' </summary>
        Private Function GetClassesProfissao() As Dictionary(Of String, D_ClasseProfissao)
            Dim profissoes As DataTable = GalmelioDal.DALMISI.DB.Select($"Distinct {GalmelioDal.DALMISI.Profissao_Misi.Columns.CodProf}",
            GalmelioDal.DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao,
            GalmelioDal.DALMISI.ClasseProfissao_Misi.Columns.CodClasseProf).From(GalmelioDal.DALMISI.Profissao_Misi.Schema).InnerJoin(GalmelioDal.DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn, GalmelioDal.DALMISI.Profissao_Misi.Classe_IdColumn).ExecuteDataSet().Tables(0)
            Dim p As New Dictionary(Of String, D_ClasseProfissao)
            p("") = DimensaoBase.CreateEmpty(Of D_ClasseProfissao)()

            For Each row As DataRow In profissoes.Rows
                Dim codProf As String = DataRows.Try(row, "CodProf")
                Dim codClasseProf As Integer = ToInt32(DataRows.Try(row, "CodClasseProf"))
                If codProf = "" OrElse codClasseProf = 0 Then
                    Continue For
                End If
                p(codProf) = New D_ClasseProfissao With {
                    .Id = codClasseProf,
                    .Descricao = DataRows.Try(row, "Classe_Profissao"),
                    .Ordem = codClasseProf
                }
            Next
            Return p
        End Function

        ''' <summary>
        ''' Reads the agrupamento's schools that have a positive code and a non-empty name. IsSede
        ''' is true when the sede reference is present and non-zero. Names are trimmed and
        ''' deduplicated, and the first school with each name is kept.
        ''' </summary>
        Private Function GetEscolas() As Dictionary(Of String, D_Escola)
            Dim listaEscolas As List(Of D_Escola) = GalmelioDal.DALIDENT.DB.Select("cast(" & GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.CodigoEscola & " as int) id",
                       GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola & " Descricao",
                       "cast(IsNull(" & GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.Fk_EscolaSede & ",0) as bit) IsSede").From(GalmelioDal.DALIDENT.EscolasAgrupamento.Schema).
            Where(GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.CodigoEscola).IsGreaterThan(0).
            AndExpression(GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola).IsNotNull().And(GalmelioDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola).IsNotEqualTo("").CloseExpression().ExecuteTypedList(Of D_Escola)()

            Dim escolas2 As New Dictionary(Of String, D_Escola)

            For Each kv In (From x In listaEscolas Group By k = Trim(x.Descricao) Into gp = Group Select key = k, escola = gp.First()).ToDictionary(Function(x) x.key, Function(x) x.escola)
                Dim escola As D_Escola = Nothing
                ' For five school codes, the name is mapped to another school from the same list.
                ' When that target is not in the list, the school found by name is kept.
                If kv.Value.Id = 171979 Then
                    escola = listaEscolas.FirstOrDefault(Function(x) x.Id = 340601) '340601 - (Pré-escolar)
                ElseIf kv.Value.Id = 171815 Then
                    escola = listaEscolas.FirstOrDefault(Function(x) x.Id = 402242) '402242 - (Pré-escolar)
                ElseIf kv.Value.Id = 121617 Then
                    escola = listaEscolas.FirstOrDefault(Function(x) x.Id = 346767) '346767 - (Pré-escolar)
                ElseIf kv.Value.Id = 171980 Then
                    escola = listaEscolas.FirstOrDefault(Function(x) x.Id = 400439) '400439 - (Pré-escolar)
                ElseIf kv.Value.Id = 172110 Then
                    escola = listaEscolas.FirstOrDefault(Function(x) x.Id = 403489) '403489 - Pré-primária
                End If

                If escola Is Nothing Then escola = kv.Value
                escolas2(kv.Key) = escola
            Next
            Return escolas2
        End Function


        ''' <summary>
        ''' Precomputes an id for every RegistrationSituationEnum value, so the lookup in
        ''' GetRegistos never throws KeyNotFoundException.
        ''' </summary>
        Private Function GetSituacoesDic() As Dictionary(Of RegistrationSituationEnum, Integer)
            Dim sits As New Dictionary(Of RegistrationSituationEnum, Integer)()
            For Each val As RegistrationSituationEnum In [Enum].GetValues(GetType(RegistrationSituationEnum))
                sits(val) = GetIdSituacao(val)
            Next
            Return sits
        End Function

        Private Function GetIdSituacao(sit As RegistrationSituationEnum) As Integer
            Select Case sit
                Case RegistrationSituationEnum.PreviousRetentions
                    Return 10
                Case RegistrationSituationEnum.DroppedOut
                    Return 6
                Case RegistrationSituationEnum.Aproved
                    Return 2
                Case RegistrationSituationEnum.SentToComission
                    Return 9
                Case RegistrationSituationEnum.Rejected
                    Return 7
                Case RegistrationSituationEnum.NoFrequency
                    Return 11
                Case RegistrationSituationEnum.Unknow
                    Return 4
                Case RegistrationSituationEnum.Pending
                    Return 8
                Case RegistrationSituationEnum.Transferred
                    Return 3
                Case RegistrationSituationEnum.ExterExam
                    Return 1
                ' These situations, and any value not listed above, map to 0.
                Case RegistrationSituationEnum.Promoted, RegistrationSituationEnum.Retained, RegistrationSituationEnum.NotEnroledInExams
                    Return 0
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Seeds D_AnoEscolar with an empty member first, followed by one row per level, using its
        ''' ID, short name and display order. Professional and recurrent levels are left out, and
        ''' GetIdAno folds them onto the plain years.
        ''' </summary>
        Private Function GetAnosEscolares() As List(Of D_AnoEscolar)
            Dim lanos As New List(Of D_AnoEscolar)
            lanos.Add(DimensaoBase.CreateEmpty(Of D_AnoEscolar)())
            For Each level In LevelEnum.All
                If LevelEnum.AnosProfissional.Concat(LevelEnum.AnosRecorrente).Contains(level) Then
                    Continue For
                End If
                lanos.Add(DimensaoBase.CreateInstance(Of D_AnoEscolar)(level.ID, level.NomeReduzido, level.OrdemDeVisualizacao))
            Next
            Return lanos
        End Function

        ''' <summary>
        ''' Ids 1 to 3 are the periods that GetRegistos stores as IdMomento. Ids 6 and 7 take their
        ''' sigla from PeriodsEnum names, which links the table to the enum.
        ''' </summary>
        Private Function GetMomentos() As List(Of D_Momento)

            Dim moms As New List(Of D_Momento)
            moms.Add(DimensaoBase.CreateEmpty(Of D_Momento))
            moms.Add(New D_Momento With {.Id = 1, .Descricao = "1º período", .Sigla = "1ºP", .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 2, .Descricao = "2º período", .Sigla = "2ºP", .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 3, .Descricao = "3º período", .Sigla = "3ºP", .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 4, .Descricao = "Exame 1ª fase", .Sigla = "Exame", .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 5, .Descricao = "Exame 2ª fase", .Sigla = "Exame 2", .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 6, .Descricao = "Classificação interna final", .Sigla = PeriodsEnum.Global.ToString(), .Ordem = .Id})
            moms.Add(New D_Momento With {.Id = 7, .Descricao = "Classificação final da disciplina", .Sigla = PeriodsEnum.Resultado.ToString(), .Ordem = .Id})
            Return moms
        End Function

        ''' <summary>
        ''' At nivel 5, grades in the 0 to 20 range are valid. Anything else, including nivel 5
        ''' values outside that range, must fall in 1 to 5.
        ''' </summary>
        Private Function IsAvaliacaoValid(aval As Integer, idNivelEnsino As Integer) As Boolean
            Return If(idNivelEnsino = 5 AndAlso aval.Between(0, 20), True, aval.Between(1, 5))
        End Function

        ''' <summary>
        ''' Secondary-level grades are shifted by 100 to reach the 0 to 20 rows of D_Avaliacao, so
        ''' 14 becomes 114. Grades at other levels keep their 1 to 5 id.
        ''' </summary>
        Private Function GetIdAvaliacao(aval As Integer, idNivelEnsino As Integer) As Integer
            If idNivelEnsino = 5 Then
                Return aval + 100
            End If
            Return aval
        End Function

        ''' <summary>
        ''' A non-negative number takes the numeric path. A negative one, which includes the -1 that
        ''' ToInt32 returns for text, is treated as text and looked up in upper case. Unknown text
        ''' gives 0.
        ''' </summary>
        Private Function GetIdAvaliacao(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Integer
            If avalInt >= 0 Then Return GetIdAvaliacao(avalInt, idNivelEnsino)
            If String.IsNullOrWhiteSpace(aval) Then Return 0
            Dim key = aval.ToUpper()
            If _avaliacoesQualitativas.ContainsKey(key) Then Return _avaliacoesQualitativas(key).Id
            Return 0
        End Function

        ''' <summary>
        ''' Must agree with GetIdAvaliacao. Only grades that pass here are stored, so an id of 0
        ''' from the text path never reaches F_Avaliacao.
        ''' </summary>
        Private Function IsAvaliacaoValid(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Boolean
            If avalInt >= 0 Then Return IsAvaliacaoValid(avalInt, idNivelEnsino)
            Return Not String.IsNullOrWhiteSpace(aval) AndAlso _avaliacoesQualitativas.ContainsKey(aval.ToUpper())
        End Function

        ''' <summary>
        ''' Ids 1 to 5 hold the five-point scale, 100 to 120 the twenty-point scale, and 201 to 207
        ''' the qualitative grades. Positiva and QualidadeEnsino come from fixed thresholds; for
        ''' example, 10 is the first positive grade on the twenty-point scale and 14 the first
        ''' quality grade.
        ''' </summary>
        Private Function GetTipoAvaliacoes() As List(Of D_Avaliacao)
            Dim avs As New List(Of D_Avaliacao)
            For i As Integer = 1 To 5
                avs.Add(New D_Avaliacao With {.Id = i, .Descricao = i.ToString(), .Valor = i, .Ordem = i, .Positiva = (i > 2), .QualidadeEnsino = (i >= 4)})
            Next
            For i As Integer = 0 To 20
                Dim newId As Integer = i + 100
                avs.Add(New D_Avaliacao With {.Id = newId, .Descricao = i.ToString(), .Valor = i, .Ordem = newId, .Positiva = (i > 9), .QualidadeEnsino = (i >= 14)})
            Next
            avs.Add(New D_Avaliacao With {.Id = 201, .Descricao = "I", .Valor = 1, .Ordem = .Id, .Positiva = False, .QualidadeEnsino = False})
            avs.Add(New D_Avaliacao With {.Id = 202, .Descricao = "NS", .Valor = 2, .Ordem = .Id, .Positiva = False, .QualidadeEnsino = False})
            avs.Add(New D_Avaliacao With {.Id = 203, .Descricao = "S", .Valor = 3, .Ordem = .Id, .Positiva = True, .QualidadeEnsino = False})
            avs.Add(New D_Avaliacao With {.Id = 204, .Descricao = "B", .Valor = 4, .Ordem = .Id, .Positiva = True, .QualidadeEnsino = True})
            avs.Add(New D_Avaliacao With {.Id = 205, .Descricao = "SB", .Valor = 4, .Ordem = .Id, .Positiva = True, .QualidadeEnsino = True})
            avs.Add(New D_Avaliacao With {.Id = 206, .Descricao = "MB", .Valor = 5, .Ordem = .Id, .Positiva = True, .QualidadeEnsino = True})
            avs.Add(New D_Avaliacao With {.Id = 207, .Descricao = "SMB", .Valor = 5, .Ordem = .Id, .Positiva = True, .QualidadeEnsino = True})
            Return avs
        End Function

        ''' <summary>
        ''' The ids match the GetTipologias seed rows. A level outside all four groups gets the
        ''' Integer default, 0, because the function ends without a Return.
        ''' </summary>
        Private Function GetIdTipologia(level As LevelEnum) As Integer
            If LevelEnum.AnosPre.Contains(level) OrElse LevelEnum.AnosBasico.Contains(level) OrElse LevelEnum.AnosSecundario.Contains(level) Then Return 1
            If LevelEnum.AnosProfissional.Contains(level) Then Return 2
            If LevelEnum.AnosCEF.Contains(level) Then Return 3
            If LevelEnum.AnosVocacional.Contains(level) Then Return 4
        End Function

        ''' <summary>
        ''' Checks run in order and the first match wins. The ids match GetNiveisEnsino, and 5 also
        ''' selects the twenty-point grade scale in IsAvaliacaoValid. A level that matches nothing
        ''' returns 0.
        ''' </summary>
        Private Function GetIdNivelEnsino(level As LevelEnum) As Integer
            If LevelEnum.AnosPre.Contains(level) Then Return 1 'Pré-Escolar
            If level.NivelDeEnsino.Codigo = NivelDeEnsino.PrimeiroCiclo.Codigo Then Return 2 '1º ciclo
            If level.NivelDeEnsino.Codigo = NivelDeEnsino.SegundoCiclo.Codigo Then Return 3 '2º ciclo
            If level.NivelDeEnsino.Codigo = NivelDeEnsino.TerceiroCiclo.Codigo Then Return 4 '3º ciclo
            If LevelEnum.AnosSecundario.Contains(level) OrElse LevelEnum.AnosProfissional.Contains(level) OrElse LevelEnum.AnosRecorrente.Contains(level) Then Return 5 'Se fosse por o nome do curso em Ensino profissional, n se podia ter Secundario... tb reccorente entra aqui
            ' CEF levels are placed by explicit level lists, while vocational levels further down
            ' are placed by their NivelDeEnsino code.
            If {LevelEnum.CEF_1A_1, LevelEnum.CEF_1A_2, LevelEnum.CEF_1B}.Contains(level) Then Return 3
            If {LevelEnum.CEF_2_1, LevelEnum.CEF_2_2, LevelEnum.CEF_3}.Contains(level) Then Return 4
            If {LevelEnum.CEF_4, LevelEnum.CEF_5_1, LevelEnum.CEF_5_2, LevelEnum.CEF_6}.Contains(level) Then Return 5
            If {NivelDeEnsino.Vocacional_2_Ciclo.Codigo,
                    NivelDeEnsino.Vocacional_2_Ciclo_2.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 3

            If {NivelDeEnsino.Vocacional_3_Ciclo.Codigo,
                 NivelDeEnsino.Vocacional_3_Ciclo_2.Codigo,
                NivelDeEnsino.Vocacional_3_Ciclo_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 4

            If {NivelDeEnsino.Vocacional_Sec_1.Codigo,
                 NivelDeEnsino.Vocacional_Sec_2.Codigo,
                NivelDeEnsino.Vocacional_Sec_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 5
        End Function

        ''' <summary>
        ''' The ids 1 to 4 are the values GetIdTipologia returns, so the two must change together.
        ''' </summary>
        Private Function GetTipologias() As List(Of D_TipologiaEnsino)

            Dim ts As New List(Of D_TipologiaEnsino)
            ts.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(1, "Ensino Regular"))
            ts.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(2, "Ensino Profissional"))
            ts.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(3, "Curso de Educação e Formação"))
            ts.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(4, "Ensino Vocacional"))
            Return ts

        End Function

        ''' <summary>
        ''' The ids 1 to 5 are the values GetIdNivelEnsino returns.
        ''' </summary>
        Private Function GetNiveisEnsino() As List(Of D_NivelEnsino)
            Dim nivels As New List(Of D_NivelEnsino)
            nivels.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(1, "Pré-Escolar"))
            nivels.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(2, "1º Ciclo"))
            nivels.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(3, "2º Ciclo"))
            nivels.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(4, "3º Ciclo"))
            nivels.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(5, "Secundário"))
            Return nivels
        End Function


        Private Function IsInt32(val As String) As Boolean
            Dim tmp As Integer = 0
            Return Int32.TryParse(val, tmp)
        End Function

        ''' <summary>
        ''' Returns -1 for anything that does not parse. Callers use the negative value as a "not a
        ''' number" marker, so a text grade that is literally "-1" takes the same path as other
        ''' text.
        ''' </summary>
        Private Function ToInt32(val As String) As Int32
            Dim tmp As Integer = 0
            If Int32.TryParse(val, tmp) Then Return tmp
            Return -1
        End Function

        ''' <summary>
        ''' Returns the log of the latest run. Each RunAndSaveToBD call replaces it with a new
        ''' instance.
        ''' </summary>
        Public Function GetLog() As LogManager
            Return _logger
        End Function

    End Class
End Namespace
