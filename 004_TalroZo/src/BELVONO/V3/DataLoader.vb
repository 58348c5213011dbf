' Builds one school year's statistics package for a school grouping. It loads the data warehouse,
' turns each student enrolment in regular and professional classes into a registration row, and
' adds grades and absences per subject and period unless only registrations are requested. GetData
' first fills the lookup maps (InitMaps), then GetRegistos converts warehouse codes to dimension
' ids through the Get* helpers. Those helpers also record every school, parish, course and subject
' they actually use in the *Gravar collections, and log any code they cannot resolve. GetFinalData
' then packages the rows, those collected dimensions, the teacher data and the log into one
' MainDados.
Imports TalroZo.BELVONO.V2.Entidades
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core

Namespace BELVONO.V3

Public Class DataLoader

    Private _logger As New V2.LogManager
    ''' <summary>
    ''' Matches a bracketed, double-quoted, single-quoted or parenthesised segment; each match is
    ''' greedy, so it runs from the first opening mark to the last closing one. TrataCurso uses it
    ''' to strip such segments from course names.
    ''' </summary>
    Private Const REGEX_PARENTESES As String = "(\[.*\])|("".*"")|('.*')|(\(.*\))"
    ''' <summary>
    ''' Course id 0, returned by GetIdCurso for blank course names and for CEF and vocational
    ''' levels.
    ''' </summary>
    Private _cursoOutrasOfertas As New V2.Entidades.D_Curso() With {.IdCurso = 0, .Curso = "Outras ofertas", .Ordem = 0}

    ''' <summary>
    ''' Lookup maps filled by InitMaps. They are keyed by trimmed codes or names as they come from
    ''' the warehouse, and only read while rows are built.
    ''' </summary>
    Private _escolas As Dictionary(Of String, V2.Entidades.D_Escola)
    Private _cursos As New Dictionary(Of String, V2.Entidades.D_Curso)
    Private _paises As Dictionary(Of String, V2.Entidades.D_Nacionalidade)
    Private _freguesias As Dictionary(Of Integer, V2.Entidades.D_Freguesia)
    Private _profissoes As Dictionary(Of String, V2.Entidades.D_ClasseProfissao)
    Private _parentescos As Dictionary(Of String, Integer)
    Private _escaloesASE As Dictionary(Of String, Integer)
    Private _situacoes As Dictionary(Of DW.RegistrationSituationEnum, Integer)
    ''' <summary>
    ''' Subjects and courses are created on demand with sequential ids; InitMaps replaces these
    ''' dictionaries, so ids restart at 1 on each GetData call.
    ''' </summary>
    Private _disciplinas As New Dictionary(Of String, V2.Entidades.D_Disciplina)
    Private _avaliacoesQualitativas As New Dictionary(Of String, V2.Entidades.D_Avaliacao)

    ''' <summary>
    ''' Only the dimension members that some row referenced, collected for output by GetFinalData.
    ''' InitMaps does not clear them, so they keep whatever earlier GetData calls on the same
    ''' instance added.
    ''' </summary>
    Private _escolasGravar As New Dictionary(Of Integer, V2.Entidades.D_Escola)
    Private _freguesiasGravar As New Dictionary(Of Integer, V2.Entidades.D_Freguesia)
    Private _concelhosGravar As Dictionary(Of Integer, V2.Entidades.D_Concelho)
    Private _disciplinasGravar As New List(Of V2.Entidades.D_Disciplina)
    Private _cursosGravar As New List(Of V2.Entidades.D_Curso)

    Private _docentesLoader As V2.DocentesLoader

    ''' <summary>
    ''' Uses the school record built with argument 1 for the NIF and school code, and always takes
    ''' the non-Azores path.
    ''' </summary>
    Public Function GetData(anoLetivo As Integer, apenasInscricoes As Boolean) As V2.Entidades.MainDados
        Dim escola = New GalmelioDal.DALIDENT.Escola(1)
        Return GetData(anoLetivo, False, escola.Nif, escola.CodigoEscola, apenasInscricoes)
    End Function

    ''' <summary>
    ''' InitMaps must run before GetRegistos, because every id lookup reads the maps. Teachers are
    ''' loaded after the registrations, and the log end time is set before the final package is
    ''' assembled, so packaging is not counted in the logged duration.
    ''' </summary>
    Public Function GetData(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, apenasInscricoes As Boolean) As V2.Entidades.MainDados
        Dim nomeAgrupamento = GetNomeAgrupamento(codEscola)

        ' Replaces any previous log, so each call reports only its own unmatched codes and counts.
        _logger = New V2.LogManager With {.AnoLetivo = anoLetivo, .Agrupamento = nomeAgrupamento, .Inicio = Now}
        InitMaps()

        Dim escola As Integer
        ' A non-numeric school code leaves escola at 0, which is then used both as the grouping id
        ' and for the teacher loader.
        Integer.TryParse(codEscola, escola)
        Dim inscricoes = GetRegistos(anoLetivo, isAzores, nifEscola, escola, nomeAgrupamento, apenasInscricoes)

        _docentesLoader = New V2.DocentesLoader(anoLetivo, escola)
        _docentesLoader.Run()

        _logger.Fim = Now

        Return GetFinalData(anoLetivo, escola, nomeAgrupamento, inscricoes)
    End Function

    ''' <summary>
    ''' Returns one F_Inscricao per student enrolment in regular or professional classes, or an
    ''' empty list when the warehouse cannot be loaded.
    ''' </summary>
    Private Function GetRegistos(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As Integer, nomeAgrupamentoOuEscola As String, apenasInscricoes As Boolean) As List(Of V2.Entidades.F_Inscricao)

        Dim inscricoes As New List(Of V2.Entidades.F_Inscricao)
        Dim wh = (New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing)).GetWareHouse(SubSistema.TemProfissional(False), False, False, False, False, False)

        If wh Is Nothing Then Return inscricoes
        Dim nomeAgrupamento = nomeAgrupamentoOuEscola
        If _logger Is Nothing Then _logger = New V2.LogManager With {.AnoLetivo = anoLetivo, .Agrupamento = nomeAgrupamento, .Inicio = Now}

        ' Keys in the form "1#name#abbreviation" for subjects flagged official;
        ' IsDisciplinaOficial compares against them.
        Dim disciplinasOficiais As New HashSet(Of String)(GetDisciplinasOficiais())

        ' Start and end dates for the three periods. Absences are counted only for periods present
        ' here, while grades are read for every PeriodsEnum value.
        Dim mapaMomentoAv As New Dictionary(Of DW.PeriodsEnum, Tuple(Of Date, Date))
        mapaMomentoAv.Add(DW.PeriodsEnum.Period1, New Tuple(Of Date, Date)(wh.DataPeriodoInicio(DW.PeriodsEnum.Period1), wh.DataPeriodoFim(DW.PeriodsEnum.Period1)))
        mapaMomentoAv.Add(DW.PeriodsEnum.Period2, New Tuple(Of Date, Date)(wh.DataPeriodoInicio(DW.PeriodsEnum.Period2), wh.DataPeriodoFim(DW.PeriodsEnum.Period2)))
        mapaMomentoAv.Add(DW.PeriodsEnum.Period3, New Tuple(Of Date, Date)(wh.DataPeriodoInicio(DW.PeriodsEnum.Period3), wh.DataPeriodoFim(DW.PeriodsEnum.Period3)))

        Dim _utils As New GLOBAL_.UtilService

        ' Ages are computed at 15 September and 31 December of the starting calendar year. For
        ' anoLetivo 2023, a student born 2009-10-01 is 13 at the first date and 14 at the second.
        Dim date1Set = New Date(anoLetivo, 9, 15)
        Dim date31Dez = New Date(anoLetivo, 12, 31)

        For Each tipoEnsinoGroup In wh.Turmas.GroupBy(Function(x) x.TipoEnsino)

            Dim tipoEnsino = tipoEnsinoGroup.Key
            ' Other teaching types are skipped entirely and get no count in the log.
            If Not tipoEnsino.IsIn(DW.TipoEnsino.Regular, DW.TipoEnsino.Profissional) Then Continue For


            ' Classes are processed in year order. The counter below accumulates across every
            ' class of this teaching type and is written to the log after the loop.
            Dim turmas = tipoEnsinoGroup.OrderBy(Function(x) x.AnoID)
            Dim contadorAlunosEsteTipoEnsino As Integer = 0
            For Each c In turmas

                Dim codTurma = c.ID
                Dim anoTurma = Me.GetIdAno(c.Level)
                Dim escola = Me.GetIdEscola(c.Escola)
                Dim idCurso = Me.GetIdCurso(c.Curriculo, c.Level)
                Dim isPreEscolar = DW.LevelEnum.AnosPre.Contains(c.Level)
                ' Only official subjects, in their configured order.
                Dim discTurma = c.Disciplinas.Where(Function(x) IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, x)).OrderBy(Function(x) x.Ordem).ToList()
                ' A student belongs to the class when the enrolment's class id matches and the
                ' enrolment has the same teaching type as the group.
                Dim membros = wh.Students.Where(Function(x) x.Matricula.IDClasse = codTurma AndAlso x.Matricula.Tipo = tipoEnsino)

                For Each aluno In membros
                    contadorAlunosEsteTipoEnsino = contadorAlunosEsteTipoEnsino + 1

                    Dim row As New V2.Entidades.F_Inscricao
                    row.AnoLetivo = anoLetivo
                    row.Idade15Set = _utils.CalculaIdade(aluno.Nascimento, date1Set)
                    row.Idade31Dez = _utils.CalculaIdade(aluno.Nascimento, date31Dez)
                    ' Passes the first character of the sex value's text; anything other than "F"
                    ' or "M", including an empty value, gives 0.
                    row.IdSexo = GetIdSexoFromSigla(aluno.Sexo.ToString().FirstOrDefault())
                    row.IdNaturalidade = Me.GetIdPais(aluno.Naturalidade)
                    row.IdNacionalidade = Me.GetIdPais(aluno.Nacionalidade)
                    row.IdFreguesiaResidencia = Me.GetIdFreguesiaByCodMisi(aluno.FreguesiaResiCodMisi)
                    ' A household size of zero or less is written as an empty string rather than a
                    ' number.
                    row.TamanhoAgregadoFamiliar = If(aluno.NElementosAgregado > 0, CStr(aluno.NElementosAgregado), "")
                    row.IdAgrupamento = codEscola
                    row.IdEscola = escola
                    row.IdCurso = idCurso
                    row.IdAnoDaTurma = anoTurma
                    row.Turma = c.Nome

                    ' Student-level fields come from the student's own enrolment level, while the
                    ' class fields above come from the class level, so the two can differ.
                    row.IdAnoDoAluno = GetIdAno(aluno.Matricula.Level)
                    row.IdNivelNaTurma = GetIdNivelEnsino(aluno.Matricula.Level)
                    row.IdTipologiaEnsino = GetIdTipologia(aluno.Matricula.Level)
                    ' Flags are exported as the text "Sim"/"Não", not booleans.
                    row.TemComputador = BoolToString(aluno.Matricula.HasComputer)
                    row.TemInternet = BoolToString(aluno.Matricula.HasInternet)
                    row.IdEscalaoASE = GetIdEscalao(aluno.Matricula.EscalaoAse)
                    row.UsaTransporteEscolar = BoolToString(aluno.Matricula.UsaTransporte)
                    row.EnsinoArticulado = BoolToString(aluno.Matricula.EnsinoArticulado)
                    row.NEE = BoolToString(aluno.Matricula.NEE)
                    row.AEC = BoolToString(aluno.Matricula.AEC)
                    row.ReduzTurma = BoolToString(aluno.Matricula.ReduzTurma)
                    row.PIEF = BoolToString(aluno.Matricula.PIEF)
                    row.CEI = BoolToString(aluno.Matricula.CEI)
                    row.CurriculoAlternativo = BoolToString(aluno.Matricula.PCA)
                    ' Direct indexer: a situation value that is missing from the situations map
                    ' raises an exception and stops the whole load.
                    row.IdSituacao = _situacoes(aluno.Matricula.Situation)
                    row.DataSituacao = DateToString(aluno.Matricula.SituationDate)
                    row.Progride = BoolToString(aluno.Matricula.Aproved)

                    'MAE
                    row.Mae = New F_Mae
                    ' Mother, father and guardian blocks follow the same mapping. Only the
                    ' guardian also carries a relationship and a residence parish, and a parish
                    ' code here feeds the same parish log and output set as the student's.
                    row.Mae.Idade15Set = _utils.CalculaIdade(aluno.Mae.Nascimento, date1Set)
                    row.Mae.Idade31Dez = _utils.CalculaIdade(aluno.Mae.Nascimento, date31Dez)
                    row.Mae.CP4CP3Localidade = Me.FormataMorada(aluno.Mae.CP4, aluno.Mae.CP3, aluno.Mae.LocalidadeCP)
                    row.Mae.IdNacionalidade = Me.GetIdPais(aluno.Mae.Nacionalidade)
                    row.Mae.IdNaturalidade = Me.GetIdPais(aluno.Mae.Naturalidade)
                    row.Mae.IdAreaProfissional = GetIdProfissao(aluno.Mae.CodigoProfissao)
                    row.Mae.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.Mae.IdSituacaoEmprego)
                    row.Mae.IdFormacaoAcademica = aluno.Mae.Habilitacao
                    row.Mae.NIF = aluno.Mae.Nif
                    row.Mae.DocIdent = aluno.Mae.DocIdent

                    'PAI
                    row.Pai = New F_Pai
                    row.Pai.Idade15Set = _utils.CalculaIdade(aluno.Pai.Nascimento, date1Set)
                    row.Pai.Idade31Dez = _utils.CalculaIdade(aluno.Pai.Nascimento, date31Dez)
                    row.Pai.CP4CP3Localidade = Me.FormataMorada(aluno.Pai.CP4, aluno.Pai.CP3, aluno.Pai.LocalidadeCP)
                    row.Pai.IdNacionalidade = Me.GetIdPais(aluno.Pai.Nacionalidade)
                    row.Pai.IdNaturalidade = Me.GetIdPais(aluno.Pai.Naturalidade)
                    row.Pai.IdAreaProfissional = GetIdProfissao(aluno.Pai.CodigoProfissao)
                    row.Pai.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.Pai.IdSituacaoEmprego)
                    row.Pai.IdFormacaoAcademica = aluno.Pai.Habilitacao
                    row.Pai.NIF = aluno.Pai.Nif
                    row.Pai.DocIdent = aluno.Pai.DocIdent

                    'EE
                    row.EE = New F_EncarregadoEducacao
                    row.EE.Idade15Set = _utils.CalculaIdade(aluno.EncEdu.Nascimento, date1Set)
                    row.EE.Idade31Dez = _utils.CalculaIdade(aluno.EncEdu.Nascimento, date31Dez)
                    row.EE.IdParentesco = GetIdParentesco(aluno.EncEduParentesco)
                    row.EE.CP4CP3Localidade = Me.FormataMorada(aluno.EncEdu.CP4, aluno.EncEdu.CP3, aluno.EncEdu.LocalidadeCP)
                    row.EE.IdNacionalidade = Me.GetIdPais(aluno.EncEdu.Nacionalidade)
                    row.EE.IdNaturalidade = Me.GetIdPais(aluno.EncEdu.Naturalidade)
                    row.EE.IdAreaProfissional = GetIdProfissao(aluno.EncEdu.CodigoProfissao)
                    row.EE.IdSituacaoEmprego = GetIdSituacaoEmprego(aluno.EncEdu.IdSituacaoEmprego)
                    row.EE.IdFormacaoAcademica = aluno.EncEdu.Habilitacao
                    row.EE.IdFreguesiaResidencia = Me.GetIdFreguesiaByCodMisi(aluno.EncEdu.FreguesiaResiCodMisi)
                    row.EE.NIF = aluno.EncEdu.Nif
                    row.EE.DocIdent = aluno.EncEdu.DocIdent

                    row.Avaliacoes = New List(Of V2.Entidades.F_Avaliacao)
                    row.Ausencias = New List(Of V2.Entidades.F_Ausencia)

                    ' Pre-school rows and registration-only runs keep empty grade and absence
                    ' lists.
                    If apenasInscricoes OrElse isPreEscolar Then
                        inscricoes.Add(row)
                    Else

                        ' Iterates the student's own subjects, not the class subject list,
                        ' filtered by the same official-subject rule.
                        For Each d In aluno.Disciplinas
                            If Not IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d) Then Continue For

                            Dim disciplina = d
                            Dim idDisc = Me.GetIdDisciplina(tipoEnsino, disciplina.Nome, disciplina.Sigla)

                            ' p is boxed as Object, so it is converted to Integer before being
                            ' assigned to the enum; the period's integer value becomes IdMomento.
                            For Each p In System.Enum.GetValues(GetType(DW.PeriodsEnum))
                                Dim momentoAval As DW.PeriodsEnum = CInt(p)
                                Dim idMomento = CInt(momentoAval)

                                ' Takes the first non-empty evaluation for the period. Numeric
                                ' text parses to its value and anything else parses to -1, which
                                ' marks the grade as qualitative.
                                Dim av = disciplina.Evaluations.FirstOrDefault(Function(x) x.Period = momentoAval AndAlso Not x.IsEmpty())
                                If av IsNot Nothing Then
                                    Dim aval = ToInt32(av.Classification)
                                    ' A grade that is out of range for its level, or a qualitative
                                    ' code not in the map, produces no grade row. For example, "0"
                                    ' in a basic-education level is dropped, while "0" in level 5
                                    ' is kept.
                                    If IsAvaliacaoValid(av.Classification, aval, row.IdNivelNaTurma) Then

                                        Dim rowAval = New V2.Entidades.F_Avaliacao
                                        rowAval.IdDisciplina = idDisc
                                        rowAval.IdMomento = idMomento
                                        rowAval.IdAvaliacao = GetIdAvaliacao(av.Classification, aval, row.IdNivelNaTurma)
                                        row.Avaliacoes.Add(rowAval)

                                    End If
                                End If

                                ' One absence row is added per official subject and period even
                                ' when all three counts are zero.
                                If mapaMomentoAv.ContainsKey(momentoAval) Then
                                    Dim rowAusencia = New V2.Entidades.F_Ausencia
                                    rowAusencia.IdDisciplina = idDisc
                                    rowAusencia.IdMomento = idMomento

                                    Dim dataMomento = mapaMomentoAv(momentoAval)
                                    ' Keeps unjustified, justified and disciplinary absences whose
                                    ' day falls within the period dates (compared without time),
                                    ' grouped by type so each count is the number of absence
                                    ' records of that type.
                                    Dim faltas = disciplina.Faltas.Where(Function(x) x.Type.IsIn(DW.AbsenceTypeEnum.Unjustify, DW.AbsenceTypeEnum.Justified, DW.AbsenceTypeEnum.Disciplinary) AndAlso x.Day.Date.IsBetween(dataMomento.Item1.Date, dataMomento.Item2.Date)).GroupBy(Function(x) x.Type)
                                    Dim hasAusencias = False
                                    For Each fg In faltas
                                        Dim tipoFalta = fg.Key
                                        Dim count = fg.Count()
                                        If count > 0 Then
                                            If tipoFalta = DW.AbsenceTypeEnum.Unjustify Then
                                                rowAusencia.FaltasInjustificadas = count
                                            ElseIf tipoFalta = DW.AbsenceTypeEnum.Justified Then
                                                rowAusencia.FaltasJustificadas = count
                                            ElseIf tipoFalta = DW.AbsenceTypeEnum.Disciplinary Then
                                                rowAusencia.FaltasDisciplinares = count
                                            End If
                                            hasAusencias = True
                                        End If
                                    Next
                                    row.Ausencias.Add(rowAusencia)
                                End If
                            Next
                        Next
                        inscricoes.Add(row)
                    End If
                Next
            Next
            ' Stores the per-type total under the enum's text name.
            _logger.TotalAlunosPorTipoEnsino(tipoEnsino.ToString()) = contadorAlunosEsteTipoEnsino
        Next

        Return inscricoes

    End Function

    ''' <summary>
    ''' Every school collected while building rows is stamped with the grouping code. The grouping
    ''' code also serves as the grouping's sort order.
    ''' </summary>
    Private Function GetFinalData(anoLetivo As Integer, codAgrup As Integer, nomeAgrup As String, inscricoes As IEnumerable(Of V2.Entidades.F_Inscricao)) As V2.Entidades.MainDados

        'resolver os idAgrupamento
        If (_escolasGravar.Any()) Then
            For Each esc In _escolasGravar.Values
                esc.IdAgrupamento = codAgrup
            Next
        End If

        Dim m As New V2.Entidades.MainDados
        m.AnoLetivo = anoLetivo
        m.Agrupamento = New V2.Entidades.D_Agrupamento With {.IdAgrupamento = codAgrup, .Agrupamento = nomeAgrup, .Ordem = codAgrup}
        m.Inscricoes = inscricoes.ToList()
        m.Escolas = _escolasGravar.Values.ToList()
        m.Freguesias = _freguesiasGravar.Values.ToList()
        ' The course and subject lists are passed as the same instances this loader filled, not
        ' copies.
        m.Cursos = _cursosGravar
        m.Disciplinas = _disciplinasGravar

        ' Teacher municipalities and teachers are attached only when the teacher loader produced
        ' them.
        If (_docentesLoader IsNot Nothing) Then
            If _docentesLoader.Concelhos IsNot Nothing Then
                m.ConcelhosDocencia = _docentesLoader.Concelhos.Values.ToList()
            End If
            If _docentesLoader.Docentes IsNot Nothing Then
                m.Docentes = _docentesLoader.Docentes
            End If
        End If

        m.Logger = _logger

        Return m

    End Function

    Private Shared Function BoolToString(value As Boolean) As String
        Return If(value, "Sim", "Não")
    End Function

    Private Function GetNomeAgrupamento(codEscola As String) As String
        Dim _escola As Integer
        Integer.TryParse(codEscola, _escola)
        Return GLOBAL_.EscolaService.GetNomeAgrupamentoOuEscola(_escola)
    End Function

    Private Shared Function DateToString(value As Date) As String
        ' Date.MinValue and any date in 1900 are treated as no date and exported as an empty
        ' string.
        Return If(value = Date.MinValue OrElse value.Year = 1900, "", Dates.To_ddmmyyyy_ZeroPadded(value))
    End Function

#Region " DISCIPLINAS "


    ''' <summary>
    ''' The two overloads accept either the enrolment subject or the class subject type and check
    ''' them with the same name/abbreviation rule.
    ''' </summary>
    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As DW.TipoEnsino, d As DW.Entities.MatriculaDisciplina) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As DW.TipoEnsino, d As DW.Entities.DisciplinaTurma) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function


    ''' <summary>
    ''' Professional teaching accepts every subject. Other types need an exact, case-insensitive
    ''' match of "typeValue#name#abbreviation". The stored keys all begin with "1#", so only a
    ''' teaching type whose integer value is 1 can match. The LINQ Contains with a comparer scans
    ''' the set linearly instead of using a hash lookup.
    ''' </summary>
    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As DW.TipoEnsino, nome As String, sigla As String) As Boolean
        Dim key = String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla)
        If tipoEnsino = DW.TipoEnsino.Profissional Then Return True
        Return disciplinasOficiais.Contains(key, StringComparer.OrdinalIgnoreCase)
    End Function

    Private Shared Function GetDisciplinasOficiais() As List(Of String)
        Dim result As New List(Of String)()
        ' The key text is built in SQL by concatenating '1#', the full subject name, '#' and the
        ' abbreviation, for rows where the official flag equals 1.
        Dim data As List(Of String) = DB.Select($"'1#' +{Disciplina.Columns.NomeExtenso}+ '#' + {Disciplina.Columns.Sigla}").From(Disciplina.Schema).Where(Disciplina.Columns.Oficial).IsEqualTo(1).ExecuteDataSet().Tables(0).ColumnAsList(Of String)()
        If data.Any() Then
            result.AddRange(data)
        End If
        Return result
    End Function

#End Region

#Region " get data "

    ''' <summary>
    ''' With postal codes 4700 and 12 and locality "Braga" the result is "4700-012 Braga". A zero
    ''' first part returns just the locality.
    ''' </summary>
    Private Shared Function FormataMorada(cp4 As Integer, cp3 As Integer, morada As String) As String
        If cp4 = 0 Then Return morada
        Return String.Format("{0}-{1} {2}", cp4, cp3.ToString().PadLeft(3, "0"c), morada)
    End Function

#End Region

#Region " mapas "

    Private Function GetIdFreguesiaByCodMisi(codfreguesia As String) As Integer
        ' Blank codes and codes missing from _freguesias are logged as unmatched and mapped to 0;
        ' a code that parses to 0 returns 0 without logging.
        Dim key As String = Trim(codfreguesia)
        ' The blank check runs on the untrimmed value, and the trimmed text is what gets logged.
        If String.IsNullOrWhiteSpace(codfreguesia) Then
            _logger.Freguesias.Add(key)
            Return 0
        End If
        ' A non-numeric code parses to -1, so it falls through to the dictionary check and is
        ' logged. The parsed number is used directly as the parish id key.
        Dim _freguesia = ToInt32(key)
        If _freguesia = 0 Then Return 0
        If Not _freguesias.ContainsKey(_freguesia) Then
            _logger.Freguesias.Add(key)
            Return 0
        End If
        Dim f = _freguesias(_freguesia)
        ' Indexed assignment, so a parish referenced many times is stored once for output.
        _freguesiasGravar(f.IdFreguesia) = f
        Return f.IdFreguesia
    End Function

    ''' <summary>
    ''' School names are matched after trimming; blank or unknown names are logged and map to 0, and
    ''' matched schools are kept for output keyed by id.
    ''' </summary>
    Private Function GetIdEscola(escola As String) As Integer
        Dim key As String = Trim(escola)
        If String.IsNullOrWhiteSpace(escola) OrElse Not _escolas.ContainsKey(key) Then
            _logger.Escolas.Add(key)
            Return 0
        End If
        Dim e = _escolas(key)
        _escolasGravar(e.IdEscola) = e
        Return e.IdEscola
    End Function

    Private Function GetIdSituacaoEmprego(idSit As Integer) As Integer
        ' Values from 1 through 9 pass through unchanged; any other value, including 0, falls back
        ' to 8.
        If idSit.IsBetween(1, 9) Then
            Return idSit
        End If
        Return 8 'NS
    End Function

    ''' <summary>
    ''' Blank or unknown profession codes map to 0.
    ''' </summary>
    Private Function GetIdProfissao(codProf As String) As Integer
        If String.IsNullOrWhiteSpace(codProf) Then Return 0
        Dim p = GetValueFromDic(codProf, _profissoes)
        If p Is Nothing Then Return 0
        Return p.IdClasseProfissao
    End Function

    ''' <summary>
    ''' The key depends only on the subject name through BuildKey. The same name therefore shares
    ''' one id across teaching types, and the abbreviation of the first occurrence is kept.
    ''' </summary>
    Private Function GetIdDisciplina(tipoEnsino As Integer, nome As String, sigla As String) As Integer
        Dim key = V2.Entidades.D_Disciplina.BuildKey(nome)
        If Not _disciplinas.ContainsKey(key) Then
            ' Ids are one more than the current maximum: the first subject gets 1, and the next
            ' new one gets 2.
            Dim id = If(Not _disciplinas.Any(), 1, _disciplinas.Values.Max(Function(x) x.IdDisciplina) + 1)
            Dim d = New V2.Entidades.D_Disciplina With {.IdDisciplina = id, .Disciplina = nome, .Sigla = sigla, .Ordem = id}
            _disciplinas(key) = d
            _disciplinasGravar.Add(d)
        End If
        Return _disciplinas(key).IdDisciplina
    End Function

#Region " cursos "

    ''' <summary>
    ''' Returns 0 for blank names and for CEF or vocational levels. Otherwise the name is normalised
    ''' by TrataCurso and assigned the next sequential id the first time it is seen.
    ''' </summary>
    Private Function GetIdCurso(nomeCurso As String, nivel As DW.LevelEnum) As Integer

        If (String.IsNullOrWhiteSpace(nomeCurso)) Then
            Return _cursoOutrasOfertas.IdCurso
        End If

        If (DW.LevelEnum.AnosCEF.Contains(nivel) OrElse DW.LevelEnum.AnosVocacional.Contains(nivel)) Then
            Return _cursoOutrasOfertas.IdCurso
        End If

        Dim key = TrataCurso(nomeCurso)
        If Not _cursos.ContainsKey(key) Then
            Dim id = If(Not _cursos.Any(), 1, _cursos.Values.Max(Function(x) x.IdCurso) + 1)
            Dim c = New V2.Entidades.D_Curso With {.IdCurso = id, .Curso = key, .Ordem = id}
            _cursos(key) = c
            _cursosGravar.Add(c)
            Return id
        End If

        Return _cursos(key).IdCurso

    End Function

    ''' <summary>
    ''' Pre-school variants and names containing "1º ciclo", "2º ciclo" or "3º ciclo" (checked
    ''' lower-cased, in that order) collapse to fixed labels. Otherwise quoted, bracketed or
    ''' parenthesised parts are removed, but only when the name contains "(". For example, "Ciências
    ''' e Tecnologias (CT)" becomes "Ciências e Tecnologias".
    ''' </summary>
    Private Function TrataCurso(curso As String) As String
        If String.IsNullOrWhiteSpace(curso) Then Return curso
        Dim cursoTemp = curso.ToLower()
        If (cursoTemp.IsIn("pre", "pre - dl nº 21/2010/a")) Then Return "Pré-Escolar"
        If (cursoTemp.Contains("1º ciclo")) Then Return "1º Ciclo Ensino Básico"
        If (cursoTemp.Contains("2º ciclo")) Then Return "2º Ciclo Ensino Básico"
        If (cursoTemp.Contains("3º ciclo")) Then Return "3º Ciclo Ensino Básico"
        If (curso.Contains("(")) Then
            Return Trim(Text.RegularExpressions.Regex.Replace(curso, REGEX_PARENTESES, ""))
        End If
        Return Trim(curso)
    End Function

#End Region

#End Region

#Region " maps "

    ''' <summary>
    ''' Professional and recurrent 10th, 11th and 12th-year levels are folded into the plain year
    ''' ids, so all three tracks share one year value.
    ''' </summary>
    Private Function GetIdAno(level As DW.LevelEnum) As Integer

        Dim _lvlId = level.ID
        If _lvlId = DW.LevelEnum.Y10Pro.ID OrElse _lvlId = DW.LevelEnum.Y10Rec.ID Then
            Return DW.LevelEnum.Y10.ID
        End If

        If _lvlId = DW.LevelEnum.Y11Pro.ID OrElse _lvlId = DW.LevelEnum.Y11Rec.ID Then
            Return DW.LevelEnum.Y11.ID
        End If

        If _lvlId = DW.LevelEnum.Y12Pro.ID OrElse _lvlId = DW.LevelEnum.Y12Rec.ID Then
            Return DW.LevelEnum.Y12.ID
        End If

        Return level.ID
    End Function

    ''' <summary>
    ''' Uses only the last character, upper-cased. "Escalão a" becomes "A", which is then looked up
    ''' among the ASE defaults; blank, "sem escalão", "&lt;s/d&gt;" and unknown letters give 0.
    ''' </summary>
    Private Function GetIdEscalao(escalao As String) As Integer
        Dim key As Integer = 0
        If String.IsNullOrWhiteSpace(escalao) OrElse escalao.ToLower().IsIn("sem escalão", "<s/d>") Then Return key

        Dim escalaoLetter = escalao.Last().ToString().ToUpper()
        key = GetValueFromDic(escalaoLetter, _escaloesASE)
        If key <> 0 Then Return key
        Return 0
    End Function

    Private Function GetIdSexoFromSigla(sigla As String) As Integer
        If sigla = "F" Then Return 1
        If sigla = "M" Then Return 2
        Return 0
    End Function

    ''' <summary>
    ''' Country codes are trimmed before lookup; an unknown code maps to 0.
    ''' </summary>
    Private Function GetIdPais(sigla As String) As Integer
        Dim _pais = GetValueFromDic(sigla, _paises)
        If _pais Is Nothing Then Return 0
        Return _pais.IdNacionalidade
    End Function

    Private Function GetIdParentesco(parentesco As String) As Integer
        Return GetValueFromDic(parentesco, _parentescos)
    End Function

    ''' <summary>
    ''' Trims the key and returns the type's default value when it is absent, which is Nothing for
    ''' the entity maps.
    ''' </summary>
    Private Function GetValueFromDic(Of T)(key As String, dic As Dictionary(Of String, T)) As T
        Dim kk As String = Trim(key)
        If Not dic.ContainsKey(kk) Then Return Nothing
        Return dic(kk)
    End Function

    ''' <summary>
    ''' Integer-valued maps return 0 for an absent key.
    ''' </summary>
    Private Function GetValueFromDic(key As String, dic As Dictionary(Of String, Integer)) As Integer
        Dim _key As String = Trim(key)
        If Not dic.ContainsKey(_key) Then Return 0
        Return dic(_key)
    End Function

#End Region

#Region " init maps "

    ''' <summary>
    ''' Dictionaries built from lists group by key and take the first item, so duplicate codes do
    ''' not make ToDictionary throw. The earliest entry wins.
    ''' </summary>
    Private Sub InitMaps()

        _escolas = DataMapper.GetEscolas()

        _paises = DataMapper.GetPaises().GroupBy(Function(x) Trim(x.Sigla)).ToDictionary(Function(x) x.Key, Function(z) z.First())

        _freguesias = DataMapper.GetFreguesias().GroupBy(Function(x) x.IdFreguesia).ToDictionary(Function(x) x.Key, Function(z) z.First())

        _parentescos = V2.Entidades.D_Parentesco.GetDefaults().GroupBy(Function(x) Trim(x.Parentesco)).ToDictionary(Function(x) x.Key, Function(z) z.First().IdParentesco)

        _escaloesASE = V2.Entidades.D_ASE.GetDefaults().GroupBy(Function(x) x.ASE).ToDictionary(Function(x) x.Key, Function(z) z.First().IdASE)

        _profissoes = DataMapper.GetClassesProfissao()
        _situacoes = DataMapper.GetSituacoesDic()

        ' Only evaluation types with id 200 or above are qualitative. They are keyed by their text
        ' exactly, while lookups upper-case the grade, so only upper-case keys can ever match.
        _avaliacoesQualitativas = DataMapper.GetTipoAvaliacoes().Where(Function(x) x.IdAvaliacao >= 200).GroupBy(Function(x) x.Avaliacao).ToDictionary(Function(x) x.Key, Function(z) z.First())

        _cursos = New Dictionary(Of String, V2.Entidades.D_Curso)
        _disciplinas = New Dictionary(Of String, V2.Entidades.D_Disciplina)
    End Sub

#End Region

#Region " avaliações "

    ''' <summary>
    ''' Level 5 accepts 0 to 20; every level accepts 1 to 5, including level 5 through the second
    ''' check.
    ''' </summary>
    Private Function IsAvaliacaoValid(aval As Integer, idNivelEnsino As Integer) As Boolean
        'avaliacao idNivel idTipoAvaliacao
        '3          1       1 [ ]
        '3          2       2 [1-5]
        '3          3       3 [1-5]
        '3          4       4 [1-5]
        '3          5       5 [0-20]
        If idNivelEnsino = 5 AndAlso aval.Between(0, 20) Then Return True
        Return aval.Between(1, 5)
    End Function

    ''' <summary>
    ''' Level-5 grades are offset by 100, so 14 becomes 114; other levels keep the grade as the id.
    ''' </summary>
    Private Function GetIdAvaliacao(aval As Integer, idNivelEnsino As Integer) As Integer
        If (idNivelEnsino = 5) Then 'avaliacao secundário
            Return aval + 100
        End If
        Return aval
    End Function

    ''' <summary>
    ''' A non-negative parsed value is a numeric grade. A value of -1 means the text was not numeric
    ''' and is matched upper-cased against the qualitative map, giving 0 when absent.
    ''' </summary>
    Private Function GetIdAvaliacao(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Integer
        If avalInt >= 0 Then  'avalicao é quantitativa
            Return GetIdAvaliacao(avalInt, idNivelEnsino)
        End If

        'avaliacao é qualitativa
        If String.IsNullOrWhiteSpace(aval) Then Return 0

        Dim v = aval.ToUpper()
        If _avaliacoesQualitativas.ContainsKey(v) Then Return _avaliacoesQualitativas(v).IdAvaliacao
        Return 0

    End Function

    ''' <summary>
    ''' Mirrors GetIdAvaliacao, so a grade is kept only when that method can resolve it.
    ''' </summary>
    Private Function IsAvaliacaoValid(aval As String, avalInt As Integer, idNivelEnsino As Integer) As Boolean
        If avalInt >= 0 Then  'avalicao é quantitativa
            Return IsAvaliacaoValid(avalInt, idNivelEnsino)
        End If

        'avaliacao é qualitativa
        If String.IsNullOrWhiteSpace(aval) Then Return False

        Return _avaliacoesQualitativas.ContainsKey(aval.ToUpper())

    End Function

#End Region

#Region " testar "

    ''' <summary>
    ''' 1 covers pre-school, basic and secondary levels; 2 professional; 3 CEF; 4 vocational.
    ''' Returning Nothing from an Integer function gives 0 for any other level.
    ''' </summary>
    Private Function GetIdTipologia(level As DW.LevelEnum) As Integer
        If DW.LevelEnum.AnosPre.Contains(level) OrElse DW.LevelEnum.AnosBasico.Contains(level) OrElse DW.LevelEnum.AnosSecundario.Contains(level) Then
            Return 1
        ElseIf DW.LevelEnum.AnosProfissional.Contains(level) Then
            Return 2
        ElseIf DW.LevelEnum.AnosCEF.Contains(level) Then
            Return 3
        ElseIf DW.LevelEnum.AnosVocacional.Contains(level) Then
            Return 4
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks run in order and the first match wins: pre-school 1; first, second and third cycle 2,
    ''' 3 and 4 by education-level code; secondary, professional and recurrent 5; then specific CEF
    ''' levels and vocational codes mapped to 3, 4 or 5; otherwise 0. The value 5 selects the 0–20
    ''' grade scale.
    ''' </summary>
    Private Function GetIdNivelEnsino(level As DW.LevelEnum) As Integer
        If DW.LevelEnum.AnosPre.Contains(level) Then
            Return 1
        End If

        If (level.NivelDeEnsino.Codigo = DW.NivelDeEnsino.PrimeiroCiclo.Codigo) Then Return 2
        If (level.NivelDeEnsino.Codigo = DW.NivelDeEnsino.SegundoCiclo.Codigo) Then Return 3
        If (level.NivelDeEnsino.Codigo = DW.NivelDeEnsino.TerceiroCiclo.Codigo) Then Return 4

        If DW.LevelEnum.AnosSecundario.Contains(level) OrElse DW.LevelEnum.AnosProfissional.Contains(level) OrElse DW.LevelEnum.AnosRecorrente.Contains(level) Then
            Return 5
        End If

        '50	3 C.E.F. 1   11	A,B
        '70	4 C.E.F. 2   12	1,2,3
        '90	5 C.E.F. 3   13	4,5,6
        If {DW.LevelEnum.CEF_1A_1, DW.LevelEnum.CEF_1A_2, DW.LevelEnum.CEF_1B}.Contains(level) Then Return 3
        ' The grade-level lists in the comments above show which CEF levels map to 3, 4 or 5.
        If {DW.LevelEnum.CEF_2_1, DW.LevelEnum.CEF_2_2, DW.LevelEnum.CEF_3}.Contains(level) Then Return 4
        If {DW.LevelEnum.CEF_4, DW.LevelEnum.CEF_5_1, DW.LevelEnum.CEF_5_2, DW.LevelEnum.CEF_6}.Contains(level) Then Return 5

        '3	2 vocacional 2/ciclo  20	PepI
        '4	3 vocacional 3/ciclo  21	PepII
        '5	4 vocacional 3/ciclo  22	PepIII
        If {DW.NivelDeEnsino.Vocacional_2_Ciclo.Codigo, DW.NivelDeEnsino.Vocacional_2_Ciclo_2.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 3
        If {DW.NivelDeEnsino.Vocacional_3_Ciclo.Codigo, DW.NivelDeEnsino.Vocacional_3_Ciclo_2.Codigo, DW.NivelDeEnsino.Vocacional_3_Ciclo_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 4

        '10	5 vocacional 3/sec		POE_A
        '11	5 vocacional 3/sec		POE_B
        If {DW.NivelDeEnsino.Vocacional_Sec_1.Codigo, DW.NivelDeEnsino.Vocacional_Sec_2.Codigo, DW.NivelDeEnsino.Vocacional_Sec_3.Codigo}.Contains(level.NivelDeEnsino.Codigo) Then Return 5

        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Returns -1 instead of 0 when parsing fails, which lets callers tell non-numeric text apart
    ''' from a real zero.
    ''' </summary>
    Private Function ToInt32(val As String) As Integer
        Dim result As Integer = 0
        If Integer.TryParse(val, result) Then Return result
        Return -1
    End Function


End Class

End Namespace
