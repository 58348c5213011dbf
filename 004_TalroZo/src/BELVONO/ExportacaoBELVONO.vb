' Builds student-enrolment fact records for one school year and hands them to SaveToBD.
' RunAndSaveToBD resets the LogManager, fills the lookup dictionaries through InitMaps, then calls
' GetRegistos. GetRegistos reads classes and students from a warehouse loader and turns each
' student into an F_Inscricao with mother, father and guardian sub-records plus per-subject grades
' and absence counts. The Get* mapping helpers read those shared dictionaries, so InitMaps must
' run before GetRegistos. They also record unmatched parishes and schools in the log and collect
' referenced or newly created dimension rows in the *Gravar fields. CreateBD and CreateIndexes
' create the dimension and fact tables with default rows and add nonclustered indexes, while
' DropAllTables empties the whole target database.
Imports DW
Imports DW.Entities
Imports DW.WareHouseExtensions
Imports ServiceStack.OrmLite
Imports ServiceStack.OrmLite.SqlServer
Imports MilaLia.Core.Extensions
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports F_Mae = TalroZo.BELVONO.V1.F_Mae
Imports F_Pai = TalroZo.BELVONO.V1.F_Pai
Imports F_EncarregadoEducacao = TalroZo.BELVONO.V1.F_EncarregadoEducacao

Imports InovarDal.DALIDENT.DB.QueryExtensions
Imports InovarDal.DALELEITOR.DB.QueryExtensions
Imports InovarDal.DALENSINOBASICO.DB.QueryExtensions
Imports InovarDal.DALENSINOSECUNDARIO.DB.QueryExtensions


Namespace BELVONO
Partial Public Class ExportacaoBELVONO

    ''' <summary>
    ''' The patterns are greedy, so each one removes everything from the first opening mark to the
    ''' last closing mark. For example, "Ciências (CH) e Tecnologias (CT)" loses "(CH) e Tecnologias
    ''' (CT)" and becomes "Ciências" after TrataCurso trims it.
    ''' </summary>
    Private Const REGEX_PARENTESES As String = "(\[.*\])|("".*"")|('.*')|(\(.*\))"

    ''' <summary>
    ''' Connection factory for the target SQL Server database. InitMaps, CreateBD, DropAllTables and
    ''' CreateIndex each open their own connection from it.
    ''' </summary>
    Private DBFactory As OrmLiteConnectionFactory

#Region "LogManager"
    ''' <summary>
    ''' Summary of one run: the year, the group name, start and end times, the names that could not
    ''' be matched to a dimension, and student counts per teaching type.
    ''' </summary>
    Public Class LogManager
        Public Property AnoLetivo As Integer
        Public Property Agrupamento As String
        Public Property Inicio As Date
        Public Property Fim As Date

        ''' <summary>
        ''' Each miss is appended, so the same trimmed name can appear many times, and blank inputs
        ''' are added as well.
        ''' </summary>
        Public Property Cursos As New List(Of String)
        Public Property Freguesias As New List(Of String)
        Public Property Escolas As New List(Of String)

        ''' <summary>
        ''' Keyed by the TipoEnsino name. GetRegistos writes one entry per Basico or Secundario
        ''' group after counting its students.
        ''' </summary>
        Public Property TotalAlunosPorTipoEnsino As New Dictionary(Of String, Integer)

        ''' <summary>
        ''' Looks only at Cursos and Freguesias, so school misses alone do not make this true.
        ''' </summary>
        Public ReadOnly Property HasLogs As Boolean
            Get
                Return Me.Cursos.Any OrElse Freguesias.Any
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Replaced by a fresh instance at the start of each RunAndSaveToBD, so GetLog returns only the
    ''' latest run.
    ''' </summary>
    Private _logger As New LogManager

#End Region

#Region "Variaveis"
    ''' <summary>
    ''' Course with Id 0. GetIdCurso returns it for blank names and for CEF or vocational levels,
    ''' and CreateBD inserts it as the first D_Curso row.
    ''' </summary>
    Private _cursoOutrasOfertas As New D_Curso With {.Id = 0, .Descricao = "Outras ofertas", .Ordem = 0}

    ''' <summary>
    ''' Keyed by trimmed school name and filled by GetEscolas.
    ''' </summary>
    Private _escolas As Dictionary(Of String, D_Escola)

    ''' <summary>
    ''' Keyed by the TrataCurso-normalised description. InitMaps reloads it from D_Curso when that
    ''' table exists, so new course ids continue from the stored maximum.
    ''' </summary>
    Private _cursos As New Dictionary(Of String, D_Curso)
    Private _paises As Dictionary(Of String, D_Nacionalidade)
    Private _concelhos As Dictionary(Of String, D_Concelho)
    Private _freguesias As Dictionary(Of String, D_Freguesia)
    Private _profissoes As Dictionary(Of String, D_ClasseProfissao)
    ''' <summary>
    ''' Relationship description mapped to its D_Parentesco id. Keys are trimmed, and the first
    ''' duplicate wins.
    ''' </summary>
    Private _parentescos As Dictionary(Of String, Integer)
    ''' <summary>
    ''' ASE level description mapped to its id. GetIdEscalao looks up only the uppercased last
    ''' character of the input.
    ''' </summary>
    Private _escaloesASE As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Has one entry for every RegistrationSituationEnum value (see GetSituacoesDic), so indexing
    ''' it by a student's situation always finds a key.
    ''' </summary>
    Private _situacoes As Dictionary(Of RegistrationSituationEnum, Integer)
    Private _disciplinas As New Dictionary(Of String, D_Disciplina)
    ''' <summary>
    ''' Letter grades with ids of 200 and above, keyed by their description, for example "B" to 204.
    ''' </summary>
    Private _avaliacoesQualitativas As New Dictionary(Of String, D_Avaliacao)


    ''' <summary>
    ''' Schools and parishes referenced during the run, keyed by id so each row is held once however
    ''' many students point to it.
    ''' </summary>
    Private _escolasGravar As New Dictionary(Of Integer, D_Escola)
    Private _freguesiasGravar As New Dictionary(Of Integer, D_Freguesia)
    ''' <summary>
    ''' Subjects and courses created during this run because no stored row matched them.
    ''' </summary>
    Private _disciplinasGravar As New List(Of D_Disciplina)
    Private _cursosGravar As New List(Of D_Curso)

    Private _createIndexes As Boolean = True
#End Region

#Region "Ctor"
    ''' <summary>
    ''' DBFactory is an instance field with no initializer, so it is Nothing here and a new factory
    ''' is built for connStr on every construction.
    ''' </summary>
    Public Sub New(connStr As String)
        If DBFactory Is Nothing OrElse DBFactory.ConnectionString <> connStr Then
            DBFactory = New OrmLiteConnectionFactory(connStr, SqlServerDialect.Provider)
        End If
    End Sub
#End Region

#Region "API"
    ''' <summary>
    ''' Takes the NIF and school code from Escola(1) and runs with isAzores set to False.
    ''' </summary>
    Public Sub RunAndSaveToBD(anoLetivo As Integer, apenasInscricoes As Boolean, createIndexes As Boolean)
        Dim escola = New InovarDal.DALIDENT.Escola(1)
        Me.RunAndSaveToBD(anoLetivo, False, escola.Nif, escola.CodigoEscola, apenasInscricoes, createIndexes)
    End Sub
    ''' <summary>
    ''' The order matters: set the index flag, reset the log, fill the maps, build the records, save
    ''' them, then stamp the end time. A non-numeric codEscola leaves codEscolaInt at 0, and that 0
    ''' becomes every record's IdAgrupamento.
    ''' </summary>
    Public Sub RunAndSaveToBD(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean, createIndexes As Boolean)
        _createIndexes = createIndexes
        Dim codEscolaInt As Integer
        Dim nome = GetNomeAgrupamento(codEscola)
        _logger = New LogManager With {.AnoLetivo = anoLetivo, .Agrupamento = nome, .Inicio = Now}

        ' Must precede GetRegistos, because the mapping helpers index dictionaries that start as
        ' Nothing.
        InitMaps()
        Integer.TryParse(codEscola, codEscolaInt)
        Dim registos = GetRegistos(anoLetivo, isAzores, nifEscola, codEscolaInt, nome, apenasInscricoes)
        Me.SaveToBD(anoLetivo, codEscolaInt, nome, registos, apenasInscricoes)
        Me._logger.Fim = Date.Now
    End Sub

    Public Function GetLog() As LogManager
        Return Me._logger
    End Function
#End Region
    ''' <summary>
    ''' Returns an empty list when the loader yields no warehouse. Otherwise it walks the Basico and
    ''' Secundario class groups, orders the classes by AnoID, and emits one F_Inscricao for each
    ''' student whose enrolment points to the class and has the same teaching type.
    ''' </summary>
    Private Function GetRegistos(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As Integer, nomeAgrupamentoOuEscola As String, apenasInscricoes As Boolean) As List(Of F_Inscricao)
        Dim inscricoes As New List(Of F_Inscricao)
        Dim wh As WareHouse = New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing).GetWareHouse(SubSistema.TemProfissional(False), False, False, False, False, False)

        If wh Is Nothing Then Return inscricoes
        Dim nomeAgrupamento As String = nomeAgrupamentoOuEscola

        ' RunAndSaveToBD always sets the logger first; this branch only covers calls made without
        ' that setup.
        If Me._logger Is Nothing Then
            Me._logger = New LogManager With {.AnoLetivo = anoLetivo, .Agrupamento = nomeAgrupamento, .Inicio = Now}
        End If

        ' Keys of the form "tipo#name#abbreviation" for official basic-education subjects, read
        ' once per run.
        Dim disciplinasOficiais As New HashSet(Of String)(GetDisciplinasOficiais)

        ' Start and end dates for periods 1 to 3 only. Absences are counted only for moments
        ' present here.
        Dim periodos As New Dictionary(Of PeriodsEnum, Tuple(Of Date, Date))

        periodos.Add(PeriodsEnum.Periodo1, Tuple.Create(Of Date, Date)(wh.DataPeriodoInicio(PeriodsEnum.Periodo1), wh.DataPeriodoFim(PeriodsEnum.Periodo1)))
        periodos.Add(PeriodsEnum.Periodo2, Tuple.Create(Of Date, Date)(wh.DataPeriodoInicio(PeriodsEnum.Periodo2), wh.DataPeriodoFim(PeriodsEnum.Periodo2)))
        periodos.Add(PeriodsEnum.Periodo3, Tuple.Create(Of Date, Date)(wh.DataPeriodoInicio(PeriodsEnum.Periodo3), wh.DataPeriodoFim(PeriodsEnum.Periodo3)))

        Dim utilService As New GLOBAL_.UtilService

        ' Ages are measured on 15 September and 31 December of the given year; for anoLetivo 2020
        ' these are 15/09/2020 and 31/12/2020.
        Dim dataInicioAno As New Date(anoLetivo, 9, 15)
        Dim dataFimAno As New Date(anoLetivo, 12, 31)

        For Each tt In wh.Turmas.GroupBy(Of TipoEnsino)(Function(x) x.TipoEnsino)
            Dim tipo = tt.Key
            ' Every other teaching type is skipped entirely and gets no count in the log.
            If (Not tipo.IsIn(TipoEnsino.Basico, TipoEnsino.Secundario)) Then
                Continue For
            End If
            Dim nAlunosPorTipoEnsino = 0
            For Each c In tt.OrderBy(Function(x) x.AnoID)
                Dim idAno = GetIdAno(c.Level)
                Dim idEscola = GetIdEscola(c.Escola)
                ' Can create and register a new D_Curso when the normalised name is unknown.
                Dim idCurso = GetIdCurso(c.Curriculo, c.Level)
                ' Pre-school classes get enrolment rows but no grades or absences.
                Dim isPre As Boolean = LevelEnum.AnosPre.Contains(c.Level)
                Dim disciplinas = c.Disciplinas.Where(Function(x) IsDisciplinaOficial(disciplinasOficiais, tipo, x)).OrderBy(Function(x) x.Ordem).ToList
                ' The full student list is scanned for every class, matching the enrolment's class
                ' id and teaching type.
                For Each a As Student In wh.Students.Where(Function(x) x.Matricula.IDClasse = c.ID AndAlso x.Matricula.Tipo = tipo)
                    nAlunosPorTipoEnsino += 1
                    Dim inscricao As New F_Inscricao
                    inscricao.AnoLetivo = anoLetivo
                    inscricao.Idade15Set = utilService.CalculaIdade(a.Nascimento, dataInicioAno)
                    inscricao.Idade31Dez = utilService.CalculaIdade(a.Nascimento, dataFimAno)
                    ' Uses the first character of the Sexo enum name: "F" gives 1, "M" gives 2,
                    ' and anything else gives 0.
                    inscricao.IdSexo = GetIdSexoFromSigla(CStr(a.Sexo.ToString.FirstOrDefault))
                    inscricao.IdNaturalidade = GetIdPais(a.Naturalidade)
                    inscricao.IdNacionalidade = GetIdPais(a.Nacionalidade)
                    inscricao.IdFreguesiaResidencia = GetIdFreguesia(a.FreguesiaResi)
                    ' Stored as text, and left empty when the household size is 0 or negative.
                    inscricao.TamanhoAgregadoFamiliar = If(a.NElementosAgregado > 0, CStr(a.NElementosAgregado), "")
                    inscricao.IdAgrupamento = codEscola
                    inscricao.IdEscola = idEscola
                    inscricao.IdCurso = idCurso
                    ' The year of the class, while IdAnoDoAluno below comes from the student's own
                    ' enrolment level; the two can differ.
                    inscricao.IdAnoDaTurma = idAno
                    inscricao.Turma = c.Nome
                    inscricao.IdAnoDoAluno = GetIdAno(a.Matricula.Level)
                    inscricao.IdNivelNaTurma = GetIdNivelEnsino(a.Matricula.Level)
                    inscricao.IdTipologiaEnsino = GetIdTipologia(a.Matricula.Level)
                    inscricao.TemComputador = BoolToString(a.Matricula.HasComputer)
                    inscricao.TemInternet = BoolToString(a.Matricula.HasInternet)
                    inscricao.IdEscalaoASE = GetIdEscalao(a.Matricula.EscalaoAse)
                    inscricao.UsaTransporteEscolar = BoolToString(a.Matricula.UsaTransporte)
                    inscricao.EnsinoArticulado = BoolToString(a.Matricula.EnsinoArticulado)
                    inscricao.NEE = BoolToString(a.Matricula.NEE)
                    inscricao.AEC = BoolToString(a.Matricula.AEC)
                    inscricao.ReduzTurma = BoolToString(a.Matricula.ReduzTurma)
                    inscricao.PIEF = BoolToString(a.Matricula.PIEF)
                    inscricao.CEI = BoolToString(a.Matricula.CEI)
                    inscricao.CurriculoAlternativo = BoolToString(a.Matricula.PCA)
                    ' Situations are translated through GetIdSituacao; for example, enum value 0
                    ' becomes 1 and value 4 becomes 0.
                    inscricao.IdSituacao = Me._situacoes(a.Matricula.Situation)
                    ' A date of MinValue or in the year 1900 is stored as an empty string.
                    inscricao.DataSituacao = DateToString(a.Matricula.SituationDate)
                    inscricao.Progride = BoolToString(a.Matricula.Aproved)

                    ' The mother, father and guardian sub-records are built the same way: the same
                    ' two reference dates for ages, a formatted postcode and locality, country and
                    ' profession lookups, and employment situations outside 1 to 9 replaced by 8.
                    inscricao.Mae = New F_Mae
                    inscricao.Mae.Idade15Set = utilService.CalculaIdade(a.Mae.Nascimento, dataInicioAno)
                    inscricao.Mae.Idade31Dez = utilService.CalculaIdade(a.Mae.Nascimento, dataFimAno)
                    inscricao.Mae.CP4CP3Localidade = FormataMorada(a.Mae.CP4, a.Mae.CP3, a.Mae.LocalidadeCP)
                    inscricao.Mae.IdNacionalidade = GetIdPais(a.Mae.Nacionalidade)
                    inscricao.Mae.IdNaturalidade = GetIdPais(a.Mae.Naturalidade)
                    inscricao.Mae.IdAreaProfissional = GetIdProfissao(a.Mae.CodigoProfissao)
                    inscricao.Mae.IdSituacaoEmprego = GetIdSituacaoEmprego(a.Mae.IdSituacaoEmprego)
                    ' The qualification enum's numeric value is stored directly as the id.
                    inscricao.Mae.IdFormacaoAcademica = CType(a.Mae.Habilitacao, Integer)

                    inscricao.Pai = New F_Pai
                    inscricao.Pai.Idade15Set = utilService.CalculaIdade(a.Pai.Nascimento, dataInicioAno)
                    inscricao.Pai.Idade31Dez = utilService.CalculaIdade(a.Pai.Nascimento, dataFimAno)
                    inscricao.Pai.CP4CP3Localidade = FormataMorada(a.Pai.CP4, a.Pai.CP3, a.Pai.LocalidadeCP)
                    inscricao.Pai.IdNacionalidade = GetIdPais(a.Pai.Nacionalidade)
                    inscricao.Pai.IdNaturalidade = GetIdPais(a.Pai.Naturalidade)
                    inscricao.Pai.IdAreaProfissional = GetIdProfissao(a.Pai.CodigoProfissao)
                    inscricao.Pai.IdSituacaoEmprego = GetIdSituacaoEmprego(a.Pai.IdSituacaoEmprego)
                    inscricao.Pai.IdFormacaoAcademica = CType(a.Pai.Habilitacao, Integer)

                    inscricao.EE = New F_EncarregadoEducacao
                    inscricao.EE.Idade15Set = utilService.CalculaIdade(a.EncEdu.Nascimento, dataInicioAno)
                    inscricao.EE.Idade31Dez = utilService.CalculaIdade(a.EncEdu.Nascimento, dataFimAno)
                    ' The relationship text is matched after trimming; an unknown value gives 0.
                    inscricao.EE.IdParentesco = GetIdParentesco(a.EncEduParentesco)
                    inscricao.EE.CP4CP3Localidade = FormataMorada(a.EncEdu.CP4, a.EncEdu.CP3, a.EncEdu.LocalidadeCP)
                    inscricao.EE.IdNacionalidade = GetIdPais(a.EncEdu.Nacionalidade)
                    inscricao.EE.IdNaturalidade = GetIdPais(a.EncEdu.Naturalidade)
                    inscricao.EE.IdAreaProfissional = GetIdProfissao(a.EncEdu.CodigoProfissao)
                    inscricao.EE.IdSituacaoEmprego = GetIdSituacaoEmprego(a.EncEdu.IdSituacaoEmprego)
                    inscricao.EE.IdFormacaoAcademica = CType(a.EncEdu.Habilitacao, Integer)


                    inscricao.Avaliacoes = New List(Of F_Avaliacao)
                    inscricao.Ausencias = New List(Of F_Ausencia)

                    ' Grades and absences are only gathered for non-pre-school students when
                    ' apenasInscricoes is False. The enrolment row itself is added in both
                    ' branches.
                    If Not apenasInscricoes AndAlso Not isPre Then
                        ' Subjects come from the student's enrolment, not the class. All secondary
                        ' subjects pass, while basic subjects must be in the official set.
                        For Each d In a.Disciplinas.Where(Function(x) IsDisciplinaOficial(disciplinasOficiais, tipo, x))
                            ' GetIdDisciplina keys only on the name, so subjects with the same
                            ' name in different teaching types share one id.
                            Dim idDisciplina = GetIdDisciplina(tipo, d.Nome, d.Sigla)

                            ' Visits every PeriodsEnum value, including exams and final
                            ' classifications, and stores the enum's numeric value as IdMomento.
                            For Each momento As PeriodsEnum In [Enum].GetValues(GetType(PeriodsEnum))
                                Dim idMomento = CInt(momento)
                                ' Only the first non-empty evaluation for the moment is used.
                                Dim nota = d.Evaluations.FirstOrDefault(Function(x) x.Period = momento AndAlso Not x.IsEmpty)
                                If nota IsNot Nothing Then
                                    ' ToInt32 returns -1 for non-numeric text, and that negative
                                    ' value sends "B" or "NS" down the letter-grade path while
                                    ' "14" stays numeric.
                                    Dim aval = ToInt32(nota.Classification)
                                    ' Validity depends on the level. Level 5 accepts 0 to 20,
                                    ' every level accepts 1 to 5, and letters must exist in
                                    ' _avaliacoesQualitativas.
                                    If IsAvaliacaoValid(nota.Classification, aval, inscricao.IdNivelNaTurma) Then
                                        Dim avaliacao As New F_Avaliacao
                                        avaliacao.IdDisciplina = idDisciplina
                                        avaliacao.IdMomento = idMomento
                                        ' For example, 14 at level 5 becomes 114, 4 at level 3
                                        ' stays 4, and "b" becomes 204.
                                        avaliacao.IdAvaliacao = GetIdAvaliacao(nota.Classification, aval, inscricao.IdNivelNaTurma)
                                        inscricao.Avaliacoes.Add(avaliacao)
                                    End If
                                End If

                                If periodos.ContainsKey(momento) Then 'Só calcula as faltas nos 3 periodos (não acontece em Exames nem CTF)
                                    ' An F_Ausencia row is added for each of periods 1 to 3 of
                                    ' each subject, even when all three counts stay zero.
                                    Dim ausencia As New F_Ausencia
                                    ausencia.IdDisciplina = idDisciplina
                                    ausencia.IdMomento = idMomento

                                    Dim periodoTemp = periodos(momento)

                                    ' Counts only unjustified, justified and disciplinary absences
                                    ' whose day lies in the period window according to IsBetween,
                                    ' then groups them by type.
                                    Dim faltas = d.Faltas.Where(Function(x) x.Type.IsIn({AbsenceTypeEnum.Injustificadas, AbsenceTypeEnum.Justificadas, AbsenceTypeEnum.Disciplinares}) AndAlso x.Day.Date.IsBetween(periodoTemp.Item1.Date, periodoTemp.Item2.Date)) _
                                    .GroupBy(Of AbsenceTypeEnum)(Function(x) x.Type)

                                    Dim hasFaltas As Boolean = False
                                    For Each ft In faltas
                                        Dim tipoFalta = ft.Key
                                        Dim nFaltas As Integer = ft.Count()
                                        If nFaltas > 0 Then
                                            If tipoFalta = DW.AbsenceTypeEnum.Injustificadas Then
                                                ausencia.FaltasInjustificadas = nFaltas
                                            ElseIf tipoFalta = DW.AbsenceTypeEnum.Justificadas Then
                                                ausencia.FaltasJustificadas = nFaltas
                                            ElseIf tipoFalta = DW.AbsenceTypeEnum.Disciplinares Then
                                                ausencia.FaltasDisciplinares = nFaltas
                                            End If
                                            hasFaltas = True
                                        End If
                                    Next

                                    inscricao.Ausencias.Add(ausencia)
                                End If

                            Next

                        Next

                        inscricoes.Add(inscricao)
                    Else
                        inscricoes.Add(inscricao)
                    End If

                Next

            Next

            ' Assigned rather than added, so each run and type has a single count.
            _logger.TotalAlunosPorTipoEnsino(tipo.ToString) = nAlunosPorTipoEnsino
        Next

        Return inscricoes

    End Function

    ''' <summary>
    ''' Flags are stored as the Portuguese words "Sim" or "Não", not as bits.
    ''' </summary>
    Private Shared Function BoolToString(value As Boolean) As String
        Return If(value, "Sim", "Não")
    End Function

    ''' <summary>
    ''' A non-numeric code is looked up as 0.
    ''' </summary>
    Private Function GetNomeAgrupamento(codEscola As String) As String
        Dim cod As Integer = 0
        Integer.TryParse(codEscola, cod)
        Return GLOBAL_.EscolaService.GetNomeAgrupamentoOuEscola(cod)
    End Function

    ''' <summary>
    ''' Year 1900 is treated as a no-date sentinel, just like MinValue; other dates are formatted by
    ''' Dates.To_ddmmyyyy_ZeroPadded.
    ''' </summary>
    Private Shared Function DateToString(value As Date) As String
        If value = Date.MinValue OrElse value.Year = 1900 Then
            Return ""
        Else
            Return Dates.To_ddmmyyyy_ZeroPadded(value)
        End If
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As MatriculaDisciplina) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As DisciplinaTurma) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    ''' <summary>
    ''' Secondary subjects always pass. Basic subjects are matched against "tipo#name#abbreviation"
    ''' ignoring case; this uses the LINQ Contains with a comparer, which scans the set rather than
    ''' hashing.
    ''' </summary>
    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, nome As String, sigla As String) As Boolean
        If tipoEnsino = TipoEnsino.Secundario Then
            Return True
        End If
        Return disciplinasOficiais.Contains(String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla), StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The SQL concatenates the Basico enum's numeric value, the subject's full name and its
    ''' abbreviation for rows flagged Oficial = 1, producing the same key layout that
    ''' IsDisciplinaOficial builds.
    ''' </summary>
    Private Shared Function GetDisciplinasOficiais() As List(Of String)
        Dim ret As New List(Of String)
        Dim n = Data.DataTables.ColumnAsList(Of String)(InovarDal.DALENSINOBASICO.DB.Select("'" & TipoEnsino.Basico & "#' +" & InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & "+ '#' + " & InovarDal.DALENSINOBASICO.Disciplina.Columns.Sigla).From(InovarDal.DALENSINOBASICO.Disciplina.Schema).Where(InovarDal.DALENSINOBASICO.Disciplina.Columns.Oficial).IsEqualTo(1).ExecuteDataSet.Tables(0))
        If n.Any Then
            ret.AddRange(n)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' When cp4 is 0, only the locality is returned. Otherwise cp3 is zero-padded to three digits,
    ''' so 4700, 12 and "Localidade" give "4700-012 Localidade".
    ''' </summary>
    Private Shared Function FormataMorada(cp4 As Integer, cp3 As Integer, morada As String) As String
        If cp4 = 0 Then
            Return morada
        End If
        Return String.Format("{0}-{1} {2}", cp4, cp3.ToString.PadLeft(3, "0"c), morada)
    End Function

    ''' <summary>
    ''' The name is trimmed before lookup. A miss is logged and returns 0, and a hit is remembered
    ''' in _freguesiasGravar.
    ''' </summary>
    Private Function GetIdFreguesia(freguesia As String) As Integer
        Dim f = Trim(freguesia)
        If String.IsNullOrWhiteSpace(freguesia) OrElse (Not Me._freguesias.ContainsKey(f)) Then
            Me._logger.Freguesias.Add(f)
            Return 0
        End If
        Dim fr = Me._freguesias(f)
        Me._freguesiasGravar(fr.Id) = fr
        Return fr.Id
    End Function

    ''' <summary>
    ''' Same pattern as GetIdFreguesia: trimmed lookup, misses logged as 0, hits collected in
    ''' _escolasGravar by id.
    ''' </summary>
    Private Function GetIdEscola(escola As String) As Integer
        Dim e = Trim(escola)
        If String.IsNullOrWhiteSpace(escola) OrElse (Not Me._escolas.ContainsKey(e)) Then
            Me._logger.Escolas.Add(e)
            Return 0
        End If
        Dim escolaObj = Me._escolas(e)
        Me._escolasGravar(escolaObj.Id) = escolaObj
        Return escolaObj.Id
    End Function

    ''' <summary>
    ''' Values in the 1 to 9 range, as tested by IsBetween, pass through; anything else, including
    ''' 0, becomes 8.
    ''' </summary>
    Private Function GetIdSituacaoEmprego(idSit As Integer) As Integer
        If idSit.IsBetween(1, 9) Then
            Return idSit
        Else
            Return 8
        End If
    End Function

    ''' <summary>
    ''' The profession code maps to its profession class id. Blank or unknown codes give 0.
    ''' </summary>
    Private Function GetIdProfissao(codProf As String) As Integer
        If String.IsNullOrWhiteSpace(codProf) Then Return 0
        Dim p As D_ClasseProfissao = GetValueFromDic(Of D_ClasseProfissao)(codProf, Me._profissoes)
        If p Is Nothing Then Return 0
        Return p.Id
    End Function

    Private Function GetIdConcelho(concelho As String) As Integer
        Dim p As D_Concelho = GetValueFromDic(Of D_Concelho)(concelho, Me._concelhos)
        If p Is Nothing Then Return 0
        Return p.Id
    End Function

    ''' <summary>
    ''' The key comes only from the name through D_Disciplina.BuildKey. A new subject gets max id +
    ''' 1, or 1 when none exist, uses the same value for Ordem, and is queued in _disciplinasGravar;
    ''' with stored ids 1 to 12 the next is 13.
    ''' </summary>
    Private Function GetIdDisciplina(tipoEnsino As Integer, nome As String, sigla As String) As Integer
        Dim key As String = D_Disciplina.BuildKey(nome)
        If Me._disciplinas.ContainsKey(key) = False Then
            Dim nextId As Integer = If(Me._disciplinas.Values.Any(), Me._disciplinas.Values.Max(Function(x) x.Id) + 1, 1)
            Dim d As New D_Disciplina With {.Id = nextId, .Descricao = nome, .Sigla = sigla, .Ordem = nextId}
            Me._disciplinas(key) = d
            Me._disciplinasGravar.Add(d)
            Return nextId
        End If
        Return Me._disciplinas(key).Id
    End Function

    ''' <summary>
    ''' Blank names and CEF or vocational levels all share the "Outras ofertas" id 0. Other names
    ''' are normalised first, so variants of the same course reuse one id, and new ones get max id +
    ''' 1.
    ''' </summary>
    Private Function GetIdCurso(nomeCurso As String, nivel As LevelEnum) As Integer
        If String.IsNullOrWhiteSpace(nomeCurso) OrElse nivel.IsIn(LevelEnum.AnosCEF) OrElse nivel.IsIn(LevelEnum.AnosVocacional) Then Return Me._cursoOutrasOfertas.Id

        Dim cursoTrim = TrataCurso(nomeCurso)
        If Me._cursos.ContainsKey(cursoTrim) Then Return Me._cursos(cursoTrim).Id

        Dim nextId As Integer = If(Me._cursos.Values.Any(), Me._cursos.Values.Max(Function(x) x.Id) + 1, 1)

        Dim d As New D_Curso With {.Id = nextId, .Descricao = cursoTrim, .Ordem = nextId}

        Me._cursos(cursoTrim) = d
        Me._cursosGravar.Add(d)
        Return nextId
    End Function

    ''' <summary>
    ''' Cycle names collapse to fixed descriptions by case-insensitive substring, so "Curso 2º Ciclo
    ''' X" becomes "2º Ciclo Ensino Básico". The regex runs only when "(" is present; text with only
    ''' brackets or quotes is just trimmed.
    ''' </summary>
    Private Function TrataCurso(curso As String) As String
        If String.IsNullOrWhiteSpace(curso) Then Return curso
        Dim c As String = curso.ToLower

        If c.IsIn("pre", "pre - dl nº 21/2010/a") Then Return "Pré-Escolar"
        If c.Contains("1º ciclo") Then Return "1º Ciclo Ensino Básico"
        If c.Contains("2º ciclo") Then Return "2º Ciclo Ensino Básico"
        If c.Contains("3º ciclo") Then Return "3º Ciclo Ensino Básico"

        If curso.Contains("(") Then
            Return Trim(Text.RegularExpressions.Regex.Replace(curso, REGEX_PARENTESES, ""))
        End If
        Return Trim(curso)
    End Function

    ''' <summary>
    ''' Professional and recurrent years 10 to 12 are folded into the regular year ids, which is why
    ''' GetAnosEscolares leaves those levels out of D_AnoEscolar.
    ''' </summary>
    Private Function GetIdAno(level As LevelEnum) As Integer
        Select Case level.ID
            Case LevelEnum.Y10Pro.ID, LevelEnum.Y10Rec.ID
                Return DW.LevelEnum.Y10.ID
            Case LevelEnum.Y11Pro.ID, LevelEnum.Y11Rec.ID
                Return DW.LevelEnum.Y11.ID
            Case LevelEnum.Y12Pro.ID, LevelEnum.Y12Rec.ID
                Return DW.LevelEnum.Y12.ID
            Case Else
                Return level.ID
        End Select
    End Function

    ''' <summary>
    ''' "sem escalão", "&lt;s/d&gt;" and blanks give 0. Otherwise only the last character,
    ''' uppercased, is looked up, so "Escalão a" is searched as "A"; a miss also gives 0.
    ''' </summary>
    Private Function GetIdEscalao(escalao As String) As Integer
        Const defaultEsc As Integer = 0
        If String.IsNullOrWhiteSpace(escalao) OrElse escalao.ToLower.IsIn("sem escalão", "<s/d>") Then Return defaultEsc

        Dim e As Char = escalao.Last
        Dim en As String = e.ToString.ToUpper
        Dim ret As Integer = Me.GetValueFromDic(Of Integer)(en, Me._escaloesASE)
        If ret <> 0 Then Return ret
        Return defaultEsc
    End Function

    Private Function GetIdSexoFromSigla(sigla As String) As Integer
        If (sigla = "F") Then Return 1
        If (sigla = "M") Then Return 2
        Return 0
    End Function

    ''' <summary>
    ''' The country code is trimmed before lookup; an unknown code gives 0.
    ''' </summary>
    Private Function GetIdPais(sigla As String) As Integer
        Dim pais As D_Nacionalidade = GetValueFromDic(Of D_Nacionalidade)(sigla, Me._paises)
        If pais Is Nothing Then Return 0
        Return pais.Id
    End Function

    Private Function GetIdParentesco(parentesco As String) As Integer
        Return Me.GetValueFromDic(Of Integer)(parentesco, Me._parentescos)
    End Function

    ''' <summary>
    ''' The key is trimmed. A missing key returns Nothing, which is 0 for Integer dictionaries and
    ''' Nothing for reference types; the callers in this file turn that into id 0.
    ''' </summary>
    Private Function GetValueFromDic(Of T)(key As String, dic As Dictionary(Of String, T)) As T
        Dim k = Trim(key)
        If dic.ContainsKey(k) = False Then
            Return Nothing
        End If

        Return dic(k)
    End Function

    ''' <summary>
    ''' Integer-only variant with the same behaviour: a missing key returns 0.
    ''' </summary>
    Private Function GetValueFromDic(key As String, dic As Dictionary(Of String, Integer)) As Integer
        Dim k = Trim(key)
        If dic.ContainsKey(k) = False Then
            Return Nothing
        End If

        Return dic(k)
    End Function

#Region "GetDicionarios"
    ''' <summary>
    ''' Reference lists come from the source database and are grouped by trimmed key so duplicates
    ''' keep their first row. Courses and subjects are then reloaded from the target database when
    ''' those tables exist, so ids stay stable across runs; if the tables are missing, numbering
    ''' starts at 1.
    ''' </summary>
    Private Sub InitMaps()
        Me._escolas = GetEscolas()
        Me._paises = GetPaises.GroupBy(Function(x) Trim(x.Sigla)).ToDictionary(Function(x) x.Key, Function(z) z.First)
        Me._concelhos = GetConcelhos().GroupBy(Function(x) Trim(x.Descricao)).ToDictionary(Function(x) x.Key, Function(z) z.First)
        Me._freguesias = GetFreguesias().GroupBy(Function(x) Trim(x.Descricao)).ToDictionary(Function(x) x.Key, Function(z) z.First)
        Me._parentescos = D_Parentesco.GetDefaults.GroupBy(Function(x) Trim(x.Descricao)).ToDictionary(Function(x) x.Key, Function(z) z.First.Id)
        ' Unlike the other maps, the ASE descriptions are not trimmed before becoming keys.
        Me._escaloesASE = D_ASE.GetDefaults.GroupBy(Function(x) x.Descricao).ToDictionary(Function(x) x.Key, Function(z) z.First.Id)
        Me._profissoes = GetClassesProfissao()
        Me._situacoes = GetSituacoesDic()

        ' Only the letter grades, ids 201 to 207, are kept; numeric grades are resolved
        ' arithmetically instead.
        Me._avaliacoesQualitativas = GetTipoAvaliacoes.Where(Function(x) x.Id >= 200).GroupBy(Function(x) x.Descricao).ToDictionary(Function(x) x.Key, Function(z) z.First)

        Using db = DBFactory.OpenDbConnection
            If db.TableExists("D_Curso") Then
                Dim cursos = db.Select(Of D_Curso)()
                Me._cursos = cursos.GroupBy(Function(x) x.Descricao).ToDictionary(Function(x) x.Key, Function(z) z.First)
            End If
            If db.TableExists("D_Disciplina") Then
                Dim disciplinas = db.Select(Of D_Disciplina)()
                Me._disciplinas = disciplinas.GroupBy(Function(x) x.BuildKey).ToDictionary(Function(x) x.Key, Function(z) z.First)
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Creates the table from the type's schema only when no table of that name exists.
    ''' </summary>
    Private Sub CheckIfCreateTable(Of T As {New, Class})(db As System.Data.IDbConnection, tableName As String)
        If db.TableExists(tableName) = False Then
            db.CreateTable(Of T)()
        End If
    End Sub

    ''' <summary>
    ''' Default rows are inserted only when the table is created here, so an existing table is never
    ''' topped up with missing defaults.
    ''' </summary>
    Private Sub CheckIfCreateTableAndInsert(Of T As {New, Class})(db As System.Data.IDbConnection, tableName As String, toInsert As IEnumerable(Of T))
        If db.TableExists(tableName) = False Then
            db.CreateTable(Of T)()
            db.InsertAll(Of T)(toInsert)
        End If
    End Sub
#End Region

#Region "Init BD"
    ''' <summary>
    ''' Depends on InitMaps having filled _profissoes, _paises and _concelhos. Many profession codes
    ''' share one class, so classes are deduplicated by id before insert.
    ''' </summary>
    Private Sub CreateBD()
        Dim classesProf = (From x In Me._profissoes.Values Group x By x.Id Into gp = Group Select gp.First).ToList
        Dim naturalidades = Me._paises.Values.ToList
        Dim concelhos = Me._concelhos.Values.ToList

        Using db = DBFactory.OpenDbConnection

            CheckIfCreateTable(Of D_Agrupamento)(db, "D_Agrupamento")

            CheckIfCreateTableAndInsert(Of D_Escola)(db, "D_Escola", {DimensaoBase.CreateEmpty(Of D_Escola)()})
            CheckIfCreateTable(Of D_AnoLetivo)(db, "D_AnoLetivo")

            CheckIfCreateTable(Of D_Disciplina)(db, "D_Disciplina")

            CheckIfCreateTableAndInsert(Of D_Curso)(db, "D_Curso", {Me._cursoOutrasOfertas})

            CheckIfCreateTableAndInsert(Of D_Concelho)(db, "D_Concelho", concelhos)
            CheckIfCreateTableAndInsert(Of D_Freguesia)(db, "D_Freguesia", {DimensaoBase.CreateEmpty(Of D_Freguesia)()})

            CheckIfCreateTableAndInsert(Of D_FormacaoAcademica)(db, "D_FormacaoAcademica", D_FormacaoAcademica.GetDefaults)

            CheckIfCreateTableAndInsert(Of D_SituacaoEmprego)(db, "D_SituacaoEmprego", D_SituacaoEmprego.GetDefaults)
            CheckIfCreateTableAndInsert(Of D_ClasseProfissao)(db, "D_ClasseProfissao", classesProf)
            CheckIfCreateTableAndInsert(Of D_Nacionalidade)(db, "D_Nacionalidade", naturalidades)
            ' The birthplace dimension is derived from the same country list as nationality, so
            ' both share ids.
            CheckIfCreateTableAndInsert(Of D_Naturalidade)(db, "D_Naturalidade", (From x In naturalidades Select D_Naturalidade.FromNacionalidade(x)).ToList)
            CheckIfCreateTableAndInsert(Of D_Parentesco)(db, "D_Parentesco", D_Parentesco.GetDefaults)
            CheckIfCreateTableAndInsert(Of D_ASE)(db, "D_ASE", D_ASE.GetDefaults)
            CheckIfCreateTableAndInsert(Of D_Situacao)(db, "D_Situacao", D_Situacao.GetDefaults)
            CheckIfCreateTableAndInsert(Of D_Sexo)(db, "D_Sexo", D_Sexo.GetDefaults)

            CheckIfCreateTableAndInsert(Of D_AnoEscolar)(db, "D_AnoEscolar", GetAnosEscolares)
            CheckIfCreateTableAndInsert(Of D_Momento)(db, "D_Momento", GetMomentos)
            CheckIfCreateTableAndInsert(Of D_TipologiaEnsino)(db, "D_TipologiaEnsino", GetTipologias)
            CheckIfCreateTableAndInsert(Of D_NivelEnsino)(db, "D_NivelEnsino", GetNiveisEnsino)
            CheckIfCreateTableAndInsert(Of D_Avaliacao)(db, "D_Avaliacao", GetTipoAvaliacoes)

            CheckIfCreateTable(Of F_Mae)(db, "F_Mae")
            CheckIfCreateTable(Of F_Pai)(db, "F_Pai")
            CheckIfCreateTable(Of F_EncarregadoEducacao)(db, "F_EncarregadoEducacao")
            CheckIfCreateTable(Of F_Inscricao)(db, "F_Inscricao")
            CheckIfCreateTable(Of F_Avaliacao)(db, "F_Avaliacao")
            CheckIfCreateTable(Of F_Ausencia)(db, "F_Ausencia")

        End Using

    End Sub
#End Region

#Region "Indexes"

    ''' <summary>
    ''' Affects every table in the database, not only the ones created here. Constraints are
    ''' disabled and then dropped first, because foreign keys would otherwise block DROP TABLE.
    ''' </summary>
    Public Sub DropAllTables()
        Using db = DBFactory.OpenDbConnection
            db.ExecuteSql("EXEC sp_MSforeachtable 'ALTER TABLE ? NOCHECK CONSTRAINT ALL'")
            Dim droptAllContraints = "declare @sql nvarchar(max);SELECT @sql = STUFF((SELECT '; ' + 'ALTER TABLE ' + Table_Name  +'  drop constraint ' + Constraint_Name from Information_Schema.CONSTRAINT_TABLE_USAGE ORDER BY Constraint_Name FOR XML PATH('')),1,1,'') EXECUTE (@sql)"
            db.ExecuteSql(droptAllContraints)
            db.ExecuteSql("EXEC sp_MSforeachtable 'DROP TABLE ?'")
        End Using
    End Sub

    ''' <summary>
    ''' Returns all executed scripts joined by newlines. Each index is created only if its name is
    ''' absent, so repeated calls are harmless.
    ''' </summary>
    Public Function CreateIndexes() As String
        Dim result As String = ""

        For Each c In {"AnoLetivo", "IdSexo", "IdNaturalidade", "IdNacionalidade", "IdFreguesiaResidencia", "IdAgrupamento", "IdEscola", "IdCurso", "IdAnoDaTurma", "IdAnoDoAluno", "IdNivelNaTurma", "IdTipologiaEnsino", "IdEscalaoASE", "IdSituacao", "IdMae", "IdPai", "IdEncarregadoEducacao"}
            result &= Environment.NewLine & CreateIndex("F_Inscricao", c)
        Next

        For Each c In {"IdNacionalidade", "IdNaturalidade", "IdAreaProfissional", "IdSituacaoEmprego", "IdFormacaoAcademica"}
            result &= Environment.NewLine & CreateIndex("F_Mae", c)
            result &= Environment.NewLine & CreateIndex("F_Pai", c)
            result &= Environment.NewLine & CreateIndex("F_EncarregadoEducacao", c)
        Next

        result &= Environment.NewLine & CreateIndex("F_EncarregadoEducacao", "IdParentesco")

        For Each c In {"IdInscricao", "IdDisciplina", "IdMomento", "IdAvaliacao"}
            result &= Environment.NewLine & CreateIndex("F_Avaliacao", c)
        Next

        For Each c In {"IdInscricao", "IdDisciplina", "IdMomento"}
            result &= Environment.NewLine & CreateIndex("F_Ausencia", c)
        Next

        Return result
    End Function

    Private Function CreateIndex(tabela As String, coluna As String) As String
        Return Me.CreateIndex(tabela, {coluna})
    End Function

    ''' <summary>
    ''' The name is "idx_" followed by the table and the columns joined by "_", with no separator
    ''' after the table; "F_Inscricao" with "IdSexo" gives idx_F_InscricaoIdSexo. A connection is
    ''' opened for each index.
    ''' </summary>
    Private Function CreateIndex(tabela As String, colunas As String()) As String
        Dim cols As String = String.Join(",", colunas)
        Dim name As String = "idx_" & tabela & String.Join("_", colunas)
        Dim createScript As String = "IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[{1}]') AND name = N'{0}') CREATE NONCLUSTERED INDEX {0} ON [dbo].[{1}] ({2})"
        createScript = String.Format(createScript, name, tabela, cols)
        Using db = DBFactory.OpenDbConnection
            db.ExecuteSql(createScript)
        End Using
        Return createScript
    End Function

#End Region

#Region "GetData"
    ''' <summary>
    ''' The empty dimension row is put first, ahead of the source countries.
    ''' </summary>
    Private Function GetPaises() As List(Of D_Nacionalidade)
        Dim ret As List(Of D_Nacionalidade) = InovarDal.DALMISI.DB.Select(InovarDal.DALMISI.Nacionalidade_Misi.Columns.Pk_NacionalidadeMISI & " Id", InovarDal.DALMISI.Nacionalidade_Misi.Columns.Nacionalidade & " Descricao", InovarDal.DALMISI.Nacionalidade_Misi.Columns.Sigla & " Sigla").From(InovarDal.DALMISI.Nacionalidade_Misi.Schema).ExecuteTypedList(Of D_Nacionalidade)()
        ret.Insert(0, DimensaoBase.CreateEmpty(Of D_Nacionalidade)())
        Return ret
    End Function

    ''' <summary>
    ''' The county code is cast to int and used as both Id and Ordem, with an empty row prepended.
    ''' </summary>
    Private Function GetConcelhos() As List(Of D_Concelho)
        Dim ret As List(Of D_Concelho) = InovarDal.DALMISI.DB.Select("Cast(" & InovarDal.DALMISI.Concelhos_Misi.Columns.CodConc & " as int) Id", InovarDal.DALMISI.Concelhos_Misi.Columns.Concelho & " Descricao", "Cast(" & InovarDal.DALMISI.Concelhos_Misi.Columns.CodConc & " as int) Ordem").From(InovarDal.DALMISI.Concelhos_Misi.Schema).ExecuteTypedList(Of D_Concelho)()
        ret.Insert(0, DimensaoBase.CreateEmpty(Of D_Concelho)())
        Return ret
    End Function

    ''' <summary>
    ''' The first four characters of the parish code give the county id. A code like "130101" yields
    ''' parish 130101 in county 1301, and codes that fail to parse (-1) or are 0 are skipped.
    ''' </summary>
    Private Function GetFreguesias() As List(Of D_Freguesia)
        Dim dt As DataTable = InovarDal.DALMISI.DB.Select(InovarDal.DALMISI.Freguesias_Misi.Columns.CodFreg, InovarDal.DALMISI.Freguesias_Misi.Columns.Freguesia).From(InovarDal.DALMISI.Freguesias_Misi.Schema).ExecuteDataSet.Tables(0)
        Dim ret As New List(Of D_Freguesia)
        For Each r As DataRow In dt.Rows
            Dim idFreg As String = Data.DataRows.Try(r, "CodFreg")
            Dim idFregInt As Integer = ToInt32(idFreg)
            Dim idConcInt As Integer = ToInt32(idFreg.SafeSubstring(0, 4))
            If idFregInt > 0 AndAlso idConcInt > 0 Then
                ret.Add(New D_Freguesia With {.Id = idFregInt, .Descricao = Data.DataRows.Try(r, "Freguesia"), .Ordem = idFregInt, .IdConcelho = idConcInt})
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Keyed by profession code, with each value carrying its class id. "" maps to the empty row,
    ''' rows missing a code or class are skipped, and a repeated code keeps its last row.
    ''' </summary>
    Private Function GetClassesProfissao() As Dictionary(Of String, D_ClasseProfissao)
        Dim n As DataTable = InovarDal.DALMISI.DB.Select("Distinct " & InovarDal.DALMISI.Profissao_Misi.Columns.CodProf, InovarDal.DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao, InovarDal.DALMISI.ClasseProfissao_Misi.Columns.CodClasseProf).From(InovarDal.DALMISI.Profissao_Misi.Schema).InnerJoin(InovarDal.DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn, InovarDal.DALMISI.Profissao_Misi.Classe_IdColumn).ExecuteDataSet.Tables(0)
        Dim ret As New Dictionary(Of String, D_ClasseProfissao)
        ret("") = DimensaoBase.CreateEmpty(Of D_ClasseProfissao)()
        For Each r As DataRow In n.Rows
            Dim codProf As String = Data.DataRows.Try(r, "CodProf")
            Dim codProfClasse As Integer = ToInt32(Data.DataRows.Try(r, "CodClasseProf"))
            If codProf = "" OrElse codProfClasse = 0 Then Continue For
            ret(codProf) = New D_ClasseProfissao With {.Id = codProfClasse, .Descricao = Data.DataRows.Try(r, "Classe_Profissao"), .Ordem = codProfClasse}
        Next
        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Schools need a positive code and a non-empty name and are keyed by trimmed name, with the
    ''' first row winning. For five specific codes the entry is swapped for the row with a paired
    ''' code, keeping the original when the paired code is not in the list.
    ''' </summary>
    Private Function GetEscolas() As Dictionary(Of String, D_Escola)
        Dim escolas As List(Of D_Escola) = DB.Select("cast(" & EscolasAgrupamento.Columns.CodigoEscola & " as int) id", EscolasAgrupamento.Columns.NomeEscola & " Descricao", "cast(IsNull(" & EscolasAgrupamento.Columns.Fk_EscolaSede & ",0) as bit) IsSede").From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.CodigoEscola).IsGreaterThan(0).AndExpression(EscolasAgrupamento.Columns.NomeEscola).IsNotNull.And(EscolasAgrupamento.Columns.NomeEscola).IsNotEqualTo("").CloseExpression.ExecuteTypedList(Of D_Escola)()
        Dim ret As New Dictionary(Of String, D_Escola)
        For Each escolaG In escolas.GroupBy(Function(x) Trim(x.Descricao)).ToDictionary(Function(x) x.Key, Function(z) z.First)
            Dim obj As D_Escola = Nothing
            If escolaG.Value.Id = 171979 Then
                obj = escolas.FirstOrDefault(Function(x) x.Id = 340601)
            ElseIf escolaG.Value.Id = 171815 Then
                obj = escolas.FirstOrDefault(Function(x) x.Id = 402242)
            ElseIf escolaG.Value.Id = 121617 Then
                obj = escolas.FirstOrDefault(Function(x) x.Id = 346767)
            ElseIf escolaG.Value.Id = 171980 Then
                obj = escolas.FirstOrDefault(Function(x) x.Id = 400439)
            ElseIf escolaG.Value.Id = 172110 Then
                obj = escolas.FirstOrDefault(Function(x) x.Id = 403489)
            End If

            If obj Is Nothing Then
                obj = escolaG.Value
            End If
            ret(escolaG.Key) = obj
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Enumerates every enum value, so indexing _situacoes can never miss.
    ''' </summary>
    Private Function GetSituacoesDic() As Dictionary(Of RegistrationSituationEnum, Integer)
        Dim ret As New Dictionary(Of RegistrationSituationEnum, Integer)

        For Each s In [Enum].GetValues(GetType(RegistrationSituationEnum))
            ret(s) = GetIdSituacao(s)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Most situations shift up by one (0 to 1, 3 to 4, 8 to 9), 11 and 12 shift down to 10 and 11,
    ''' and 4, 9, 10 and any unlisted value give 0.
    ''' </summary>
    Private Function GetIdSituacao(sit As RegistrationSituationEnum) As Integer
        Select Case CInt(sit)
            Case 11
                Return 10
            Case 5
                Return 6
            Case 1
                Return 2
            Case 8
                Return 9
            Case 6
                Return 7
            Case 12
                Return 11
            Case 3
                Return 4
            Case 7
                Return 8
            Case 0
                Return 1
            Case 2
                Return 3
            Case 4, 9, 10
                Return 0

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' An empty row comes first, then every level except professional and recurrent ones, matching
    ''' how GetIdAno folds those.
    ''' </summary>
    Private Function GetAnosEscolares() As List(Of D_AnoEscolar)
        Dim ret As New List(Of D_AnoEscolar)
        ret.Add(DimensaoBase.CreateEmpty(Of D_AnoEscolar)())
        For Each nv In LevelEnum.All
            Dim level = CType(nv, LevelEnum)
            If LevelEnum.AnosProfissional.Concat(LevelEnum.AnosRecorrente).Contains(level) Then
                Continue For
            End If
            ret.Add(DimensaoBase.CreateInstance(Of D_AnoEscolar)(level.ID, level.NomeReduzido, level.OrdemDeVisualizacao))
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Moments use ids 1 to 7: three periods, two exam phases and two final classifications, each
    ''' ordered by its id.
    ''' </summary>
    Private Function GetMomentos() As List(Of D_Momento)
        Dim ret As New List(Of D_Momento)
        ret.Add(DimensaoBase.CreateEmpty(Of D_Momento)())
        ret.Add(New D_Momento With {.Id = 1, .Descricao = "1º período", .Sigla = "1ºP", .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 2, .Descricao = "2º período", .Sigla = "2ºP", .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 3, .Descricao = "3º período", .Sigla = "3ºP", .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 4, .Descricao = "Exame 1ª fase", .Sigla = "Exame", .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 5, .Descricao = "Exame 2ª fase", .Sigla = "Exame 2", .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 6, .Descricao = "Classificação interna final", .Sigla = PeriodsEnum.CLASS_INT.ToString, .Ordem = .Id})
        ret.Add(New D_Momento With {.Id = 7, .Descricao = "Classificação final da disciplina", .Sigla = PeriodsEnum.CLASS_FINAL.ToString, .Ordem = .Id})

        Return ret
    End Function

    ''' <summary>
    ''' At level 5 any grade in the 0 to 20 range is accepted. At every level 1 to 5 is accepted, so
    ''' 0 is rejected below level 5.
    ''' </summary>
    Private Function IsAvaliacaoValid(aval As Integer, idNivelEnsino As Integer) As Boolean
        If (idNivelEnsino = 5 AndAlso aval.Between(0, 20)) OrElse aval.Between(1, 5) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Level-5 grades are offset by 100 (14 gives 114) to match the 100 to 120 ids in
    ''' GetTipoAvaliacoes; other levels keep the 1 to 5 value as the id.
    ''' </summary>
    Private Function GetIdAvaliacao(aval As Integer, idNivelEnsino As Integer) As Integer
        If idNivelEnsino = 5 Then 'De 0 a 20
            Return aval + 100
        End If

        Return aval
        'De 1 a 5
    End Function

    ''' <summary>
    ''' Non-negative numbers use the numeric mapping. Otherwise the text is uppercased and looked up
    ''' among the letter grades, with blanks or unknown letters giving 0.
    ''' </summary>
    Private Function GetIdAvaliacao(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Integer
        If avalInt >= 0 Then
            Return GetIdAvaliacao(avalInt, idNivelEnsino)
        ElseIf String.IsNullOrWhiteSpace(aval) Then
            Return 0
        Else
            Dim a As String = aval.ToUpper
            If Me._avaliacoesQualitativas.ContainsKey(a) Then
                Return Me._avaliacoesQualitativas(a).Id
            End If

            Return 0
        End If
    End Function

    ''' <summary>
    ''' Mirrors GetIdAvaliacao: numbers are range-checked, and text is valid only if it is a known
    ''' letter grade after uppercasing.
    ''' </summary>
    Private Function IsAvaliacaoValid(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Boolean
        If avalInt >= 0 Then
            Return IsAvaliacaoValid(avalInt, idNivelEnsino)
        ElseIf String.IsNullOrWhiteSpace(aval) OrElse Not Me._avaliacoesQualitativas.ContainsKey(aval.ToUpper) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Three id bands: 1 to 5 for the basic scale (positive above 2, quality at 4 or more), 100 to
    ''' 120 for grades 0 to 20 (positive above 9, quality at 14 or more), and 201 to 207 for letter
    ''' grades.
    ''' </summary>
    Private Function GetTipoAvaliacoes() As List(Of D_Avaliacao)
        Dim ret As New List(Of D_Avaliacao)
        For i = 1 To 5
            ret.Add(New D_Avaliacao With {.Id = i, .Descricao = i.ToString,
                                          .Valor = i, .Ordem = i,
                                          .Positiva = i > 2, .QualidadeEnsino = i >= 4})
        Next

        For i = 0 To 20
            Dim j = i + 100
            ret.Add(New D_Avaliacao With {.Id = j, .Descricao = i.ToString,
                                          .Valor = i, .Ordem = j,
                                          .Positiva = i > 9, .QualidadeEnsino = i >= 14})
        Next

        'Classificao nominal
        ret.Add(New D_Avaliacao With {.Id = 201, .Descricao = "I",
                                      .Valor = 1, .Ordem = .Id,
                                      .Positiva = False, .QualidadeEnsino = False})

        ret.Add(New D_Avaliacao With {.Id = 202, .Descricao = "NS",
                                      .Valor = 2, .Ordem = .Id,
                                      .Positiva = False, .QualidadeEnsino = False})

        ret.Add(New D_Avaliacao With {.Id = 203, .Descricao = "S",
                                      .Valor = 3, .Ordem = .Id,
                                      .Positiva = True, .QualidadeEnsino = False})

        ret.Add(New D_Avaliacao With {.Id = 204, .Descricao = "B",
                                      .Valor = 4, .Ordem = .Id,
                                      .Positiva = True, .QualidadeEnsino = True})

        ret.Add(New D_Avaliacao With {.Id = 205, .Descricao = "SB",
                                      .Valor = 4, .Ordem = .Id,
                                      .Positiva = True, .QualidadeEnsino = True})

        ret.Add(New D_Avaliacao With {.Id = 206, .Descricao = "MB",
                                      .Valor = 5, .Ordem = .Id,
                                      .Positiva = True, .QualidadeEnsino = True})

        ret.Add(New D_Avaliacao With {.Id = 207, .Descricao = "SMB",
                                      .Valor = 5, .Ordem = .Id,
                                      .Positiva = True, .QualidadeEnsino = True})



        Return ret

    End Function

    ''' <summary>
    ''' 1 covers pre-school, basic and secondary; 2 is professional, 3 is CEF and 4 is vocational. A
    ''' level in none of these keeps the default 0.
    ''' </summary>
    Private Function GetIdTipologia(level As LevelEnum) As Integer
        Dim tipologia As Integer
        If level.IsIn(LevelEnum.AnosPre) OrElse level.IsIn(LevelEnum.AnosBasico) OrElse level.IsIn(LevelEnum.AnosSecundario) Then
            tipologia = 1  'Ensino regular
        ElseIf level.IsIn(LevelEnum.AnosProfissional) Then
            tipologia = 2 ' Ensino Profissional;
        ElseIf level.IsIn(LevelEnum.AnosCEF) Then
            tipologia = 3 'Curso de Educação e Formação
        ElseIf level.IsIn(LevelEnum.AnosVocacional) Then
            tipologia = 4 'Vocacional

        End If

        Return tipologia

    End Function

    ''' <summary>
    ''' The branch order matters: pre-school is tested first, then the cycle codes, then secondary,
    ''' professional and recurrent, then the CEF and vocational groups mapped onto cycles. A level
    ''' matching no branch falls off the end and returns 0.
    ''' </summary>
    Private Function GetIdNivelEnsino(level As LevelEnum) As Integer
        If level.IsIn(LevelEnum.AnosPre) Then  '1 – Pré-Escolar
            Return 1
        ElseIf level.NivelDeEnsino.Codigo = NivelDeEnsino.PrimeiroCiclo.Codigo Then
            Return 2
        ElseIf level.NivelDeEnsino.Codigo = NivelDeEnsino.SegundoCiclo.Codigo Then
            Return 3
        ElseIf level.NivelDeEnsino.Codigo = NivelDeEnsino.TerceiroCiclo.Codigo Then
            Return 4
        ElseIf level.IsIn(LevelEnum.AnosSecundario) OrElse level.IsIn(LevelEnum.AnosProfissional) OrElse level.IsIn(LevelEnum.AnosRecorrente) Then
            Return 5
        ElseIf level.IsIn(LevelEnum.CEF_1A_1, LevelEnum.CEF_1A_2, LevelEnum.CEF_1B) Then
            Return 3
        ElseIf level.IsIn(LevelEnum.CEF_2_1, LevelEnum.CEF_2_2, LevelEnum.CEF_3) Then
            Return 4
        ElseIf level.IsIn(LevelEnum.CEF_4, LevelEnum.CEF_5_1, LevelEnum.CEF_5_2, LevelEnum.CEF_6) Then
            Return 5
        ElseIf {NivelDeEnsino.Vocacional_2_Ciclo.Codigo, NivelDeEnsino.Vocacional_2_Ciclo_2.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then
            Return 3
        ElseIf {NivelDeEnsino.Vocacional_3_Ciclo.Codigo, NivelDeEnsino.Vocacional_3_Ciclo_2.Codigo, NivelDeEnsino.Vocacional_3_Ciclo_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then
            Return 4
        ElseIf {NivelDeEnsino.Vocacional_Sec_1.Codigo, NivelDeEnsino.Vocacional_Sec_2.Codigo, NivelDeEnsino.Vocacional_Sec_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then
            'Ensino vocacional do secundário  incluir nível de ensino «Secundário»
            Return 5
        End If
    End Function

#Region "Dims"

    ''' <summary>
    ''' These ids are the ones GetIdTipologia returns.
    ''' </summary>
    Private Function GetTipologias() As List(Of D_TipologiaEnsino)
        Dim ret As New List(Of D_TipologiaEnsino)
        ret.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(1, "Ensino Regular"))                 'Ensino regular
        ret.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(2, "Ensino Profissional"))            'Ensino Profissional;
        ret.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(3, "Curso de Educação e Formação"))   'Curso de Educação e Formação
        ret.Add(DimensaoBase.CreateInstance(Of D_TipologiaEnsino)(4, "Ensino Vocacional"))              'Vocacional

        Return ret
    End Function

    ''' <summary>
    ''' These ids are the ones GetIdNivelEnsino returns; id 5 is the level that accepts 0 to 20
    ''' grades.
    ''' </summary>
    Private Function GetNiveisEnsino() As List(Of D_NivelEnsino)
        Dim ret As New List(Of D_NivelEnsino)

        ret.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(1, "Pré-Escolar")) '1 – Pré-Escolar
        ret.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(2, "1º Ciclo"))
        ret.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(3, "2º Ciclo"))
        ret.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(4, "3º Ciclo"))
        ret.Add(DimensaoBase.CreateInstance(Of D_NivelEnsino)(5, "Secundário"))

        Return ret
    End Function


#End Region

    Private Function IsInt32(val As String) As Boolean
        Dim i As Integer = 0
        Return Integer.TryParse(val, i)

    End Function

    ''' <summary>
    ''' Returns -1 on failure so that 0 stays a real value, such as a grade of 0; callers treat a
    ''' negative result as "not numeric".
    ''' </summary>
    Private Function ToInt32(val As String) As Integer
        Dim i As Integer = 0
        If Integer.TryParse(val, i) Then Return i
        Return -1
    End Function

End Class


End Namespace
