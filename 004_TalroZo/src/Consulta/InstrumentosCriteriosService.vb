' Builds the list of graded assessments shown for one student enrolment, choosing one of three
' sources. GetNotas checks, in order, whether a professional-teaching institution uses assessment
' objectives (the Sybenia path), whether the class has version-2 criteria configured
' (GetNotasCriteriosV2), and otherwise falls back to assessments loaded through TestesLoader. Each
' path maps its rows to the nested Nota class. Each path also marks a row positive by matching its
' grade text against the mentions from GetQualitativa, attaches score bands from
' Escalas.GetEscalas, and returns the list newest first.
Imports i9.Services
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.[Shared]

Namespace Consulta

    Public Class InstrumentosCriteriosService

        ''' <summary>
        ''' Public entry point that picks the grade source for the enrolment and returns the rows
        ''' sorted by date descending.
        ''' </summary>
        Public Shared Function GetNotas(matriculaId As Int32, tipoEnsino As Enumeracoes.TiposEnsino) As List(Of Nota)

            ' The objectives check runs before the criteria check, so a professional institution
            ' with objectives enabled never reaches the version-2 criteria, even if they are
            ' configured.
            If tipoEnsino = Enumeracoes.TiposEnsino.Profissional Then
                'Verifica se a instituição usa objetivos de avaliação
                Dim config As New BriteRix.DAL.Configuracao(1)
                If config.UsaObjetivosDeAvaliacao Then
                    Return GetNotasSybenia(matriculaId)
                End If
            End If

            Dim ms As New MatriculaService
            Dim tl As New TestesLoader
            ' Only Profissional maps to its own app, and every other teaching type is treated as
            ' ElementarEBasico for both the criteria check and the session load.
            Dim app As AppItem = If(tipoEnsino = Enumeracoes.TiposEnsino.Profissional, AppItem.Profissional, AppItem.ElementarEBasico)

            Dim studentDetail = ms.GetStudentDetails(matriculaId, tipoEnsino)

            ' The check uses the student's school year, class and app. When it passes, the whole
            ' result comes from GetNotasCriteriosV2 and the session loader below is never called.
            If (CriteriosV2.Service.TemCriteriosConfiguradosVerificaSemestres(studentDetail.AnoLectivo, studentDetail.TurmaId, app) = True) Then
                Return GetNotasCriteriosV2(matriculaId, tipoEnsino)
            Else

                Dim avals = tl.LoadFromSessionFor(matriculaId, app)

                Dim qualitativas = GetQualitativa(studentDetail.TurmaId, app)

                Dim list As New List(Of Nota)

                For Each itm In avals

                    Dim it As InstrumentoDeAvaliacao = itm
                    Dim isPositiva As Boolean = False

                    ' The mention is matched by plain equality with the grade text. When nothing
                    ' matches, Positiva stays False and PositivaDefinida is False, so callers can
                    ' tell "not positive" apart from "no mention defined".
                    Dim avaQ = (From aq In qualitativas Where aq.Mencao = it.Nota).FirstOrDefault
                    If (Not avaQ Is Nothing) Then
                        isPositiva = avaQ.Positiva
                    End If

                    list.Add(New Nota() With {
                             .Id = it.ID,
                             .Data = it.Data,
                             .Disciplina = it.NomeDisciplina,
                             .SiglaDisciplina = it.SiglaDisciplina,
                             .Instrumento = it.Descricao,
                             .Avaliacao = it.Nota,
                             .ValorAvaliacao = it.NotaValor,
                             .TipoAvaliacao = it.TipoAvaliacao,
                             .TipoAvaliacaoId = it.IDTipoAvaliacao,
                             .Positiva = isPositiva,
                             .PositivaDefinida = (avaQ IsNot Nothing),
                             .Modulo = it.Modulo,
                             .Escalas = Escalas.GetEscalas(it.IDTipoAvaliacao, it.NotasZeroVinte),
                             .AvaliacaoDescritiva = it.NotaDescritiva,
                             .Obs = If(String.IsNullOrEmpty(it.Observacao), "", it.Observacao),
                             .Dominio = it.Dominio
                             })
                Next

                ' Rows are built in loader order and only sorted here, so the newest assessment
                ' comes first.
                Return (From k In list Order By k.Data Descending).ToList
            End If

        End Function

        ''' <summary>
        ''' Groups the student's criterion grades into one Nota per date, discipline, group, type,
        ''' instrument and module. Each Nota carries one NotaCriterioV2 per graded criterion, and
        ''' the class average comes from the same criterion on that day.
        ''' </summary>
        Private Shared Function GetNotasCriteriosV2(matriculaId As Int32, tipoEnsino As Enumeracoes.TiposEnsino) As List(Of Nota)

            Dim ms As New MatriculaService
            Dim app As AppItem = If(tipoEnsino = Enumeracoes.TiposEnsino.Profissional, AppItem.Profissional, AppItem.ElementarEBasico)

            Dim studentDetail = ms.GetStudentDetails(matriculaId, tipoEnsino)

            ' Any exception here, including a missing criterion, subdomain or teaching level, is
            ' passed on to the caller, so a failure is not mistaken for a student with no grades.
            Try

                ' The course id comes from the class curriculum for ElementarEBasico and from the
                ' class's course offer for Profissional. It is then used to load the criteria,
                ' domains and disciplines.
                Dim cursoId As Int32 = 0
                If (app = AppItem.ElementarEBasico) Then
                    cursoId = New EnsinoBasico.CurriculosService().DaCursoDaTurma(studentDetail.TurmaId).PK_Curso
                Else
                    cursoId = New BriteRix.DAL.Turma(studentDetail.TurmaId).NumeroOfertaCurso
                End If

                Dim avals = GalmelioDal.DataAcessFactorys.CriteriosV2Factory.GetAvaliacoesDoAluno(studentDetail.TurmaId, studentDetail.AlunoId)

                ' An early return when the student has no grades, before any of the lookups below
                ' are loaded.
                If (Not avals.Any) Then Return New List(Of Nota)

                ' Instruments are fetched only for the ids actually used, with duplicates removed
                ' first.
                Dim listaIdsInstrumentos As List(Of Integer) = avals.Select(Function(x) x.IdInstrumento).Distinct().ToList()
                Dim instrumentos As List(Of GalmelioDal.IdentOrmModel.CriteriosAvalV2Instrumentos) = GalmelioDal.DataAcessFactorys.CriteriosV2Factory.GetInstrumentosByIds(listaIdsInstrumentos)
                ' Grouping before ToDictionary keeps the first row per id, so a repeated id cannot
                ' make ToDictionary throw on a duplicate key.
                Dim instrumentosDict As Dictionary(Of Int32, GalmelioDal.IdentOrmModel.CriteriosAvalV2Instrumentos) = instrumentos.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First())

                ' Criteria, subdomains and domains are loaded once per call into dictionaries, so
                ' the loop below reads them in memory instead of querying per grade.
                Dim criterios = GalmelioDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(cursoId, studentDetail.AnoLectivo, app)
                Dim criteriosDict As Dictionary(Of Int32, GalmelioDal.IdentOrmModel.CriteriosAvalV2) = criterios.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First())

                Dim subdominios = GalmelioDal.DataAcessFactorys.CriteriosV2Factory.GetSubdominios
                Dim subdominiosDict As Dictionary(Of Int32, GalmelioDal.IdentOrmModel.SubDominios) = subdominios.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First())

                Dim dominios As Dictionary(Of Int32, String) = CriteriosDeAvaliacao.DominiosHelper.GetDominios(cursoId, studentDetail.AnoLectivo, app)

                Dim criteriosDisciplinas As List(Of GalmelioDal.IdentOrmModel.CriteriosSemestre.AnosCriteriosAvaliacaoSemestres) = CriteriosV2.Service.GetDisciplinasParaCriterios(cursoId, studentDetail.AnoLectivo, 0, app, False)

                ' Only the first teaching level of the class is used. It decides whether type-6
                ' grades are shown on a 0–20 scale.
                Dim nivelEnsino = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(studentDetail.TurmaId, app).FirstOrDefault()

                ' If the class has no teaching level, nivelEnsino is Nothing, this line throws and
                ' the exception reaches the caller.
                Dim taZeroVinte As Boolean = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Any(Function(x) x.Codigo = nivelEnsino.Codigo)

                ' The same mention list as in the other paths is used, and it is matched against
                ' the chosen grade text.
                Dim qualitativas = GetQualitativa(studentDetail.TurmaId, app)

                Dim list As New List(Of Nota)

                ' VB anonymous types compare by their Key properties, so Distinct leaves one entry
                ' per combination of the six keys. All criterion rows sharing that combination
                ' become a single Nota.
                For Each itm In (From d In avals Select New With {Key .Data = d.Data, Key .IdDisciplina = d.IdDisciplina, Key .IdGrupo = d.IdGrupo, Key .IdTipo = d.IdTipo, Key .IdInstrumento = d.IdInstrumento, Key .IdModulo = d.IdModulo}).Distinct()


                    ' Finds the criteria-enabled discipline matching the discipline, option group
                    ' and discipline type, and supplies the discipline name.
                    Dim semestreCriteriv = criteriosDisciplinas.FirstOrDefault(Function(dsa) dsa.IDDisciplina = itm.IdDisciplina AndAlso dsa.IDGrupoOpcaoDisciplinar = itm.IdGrupo AndAlso dsa.IDTipoDisciplina = itm.IdTipo)

                    ' Grades for a discipline combination without criteria configured for this
                    ' course and year are left out of the result.
                    If (semestreCriteriv Is Nothing) Then Continue For

                    ' The instrument may be absent. The Nota then gets an empty instrument name.
                    Dim instrumento = instrumentosDict.Try(itm.IdInstrumento, Nothing)

                    Dim moduloStr As String = ""
                    ' A module id of zero or less leaves the module text empty. Otherwise one
                    ' entity is constructed per row from the table matching the app: Descricao for
                    ' ElementarEBasico, Designacao for Profissional.
                    If (itm.IdModulo > 0) Then
                        If (app = AppItem.ElementarEBasico) Then
                            Dim _modulo As New GalmelioDal.DALENSINOBASICO.MatrizModuloVocacional(itm.IdModulo)
                            moduloStr = _modulo.Descricao
                        ElseIf (app = AppItem.Profissional) Then
                            Dim _modulo As New BriteRix.DAL.ModuloCurricular(itm.IdModulo)
                            moduloStr = _modulo.Designacao
                        End If
                    End If

                    ' Collects every grade row for this key, normally one row per criterion. Each
                    ' row becomes a NotaCriterioV2 below.
                    Dim grps As List(Of GalmelioDal.IdentOrmModel.CriteriosAvalV2Avaliacao) = avals.FindAll(Function(x) x.Data = itm.Data AndAlso x.IdDisciplina = itm.IdDisciplina AndAlso x.IdGrupo = itm.IdGrupo AndAlso x.IdTipo = itm.IdTipo AndAlso x.IdInstrumento = itm.IdInstrumento AndAlso x.IdModulo = itm.IdModulo)

                    ' The first row supplies the scale type, the publish flag and the observations
                    ' for the whole Nota.
                    Dim primeiraAval = grps.FirstOrDefault()

                    ' Loads the whole class's grades for that day, discipline, group, type and
                    ' module. These grades feed the per-criterion average, and the call is made
                    ' once per key.
                    Dim avaliacoesDoInsrumento = GalmelioDal.DataAcessFactorys.CriteriosV2Factory.GetAvaliacoesDoDia(studentDetail.TurmaId, app, itm.IdDisciplina, itm.IdGrupo, itm.IdTipo, itm.IdModulo, itm.Data)

                    Dim notasCriteriosList As New List(Of NotaCriterioV2)

                    For Each avaliacao As GalmelioDal.IdentOrmModel.CriteriosAvalV2Avaliacao In grps

                        Dim criterio = criteriosDict.Try(avaliacao.IdCriteriosAvalV2, Nothing)
                        ' Both criterio and subdominio are dereferenced without a check, so an
                        ' unknown id throws and the exception reaches the caller.
                        Dim subdominio = subdominiosDict.Try(criterio.IDSubDominio, Nothing)
                        ' A criterion whose domain is not in the course's domain map is labelled
                        ' "SD".
                        Dim dominio = If(dominios.ContainsKey(criterio.IDDominio), dominios(criterio.IDDominio), "SD")
                        Dim media As Double = 0.0

                        ' An average is computed only for the Percentagem, Pontos and
                        ' Classificacao types. For other types media stays 0, which shows as
                        ' blank.
                        If ({TipoAvaliacaoInstrumentos.Percentagem.ID, TipoAvaliacaoInstrumentos.Pontos.ID, TipoAvaliacaoInstrumentos.Classificacao.ID}.Contains(avaliacao.IdTipoAvaliacao)) Then
                            Dim grupoList = avaliacoesDoInsrumento.FindAll(Function(x) x.IdCriteriosAvalV2 = avaliacao.IdCriteriosAvalV2)
                            ' CDouble converts each grade text before averaging. For example, 14,
                            ' 15 and 15 average to 14.666… and round away from zero to 14.67.
                            ' Average throws on an empty list, so this relies on the day's grades
                            ' including this criterion.
                            media = Math.Round(grupoList.Average(Function(x) EnsinoBasico.UtilService.CDouble(x.Nota)), 2, MidpointRounding.AwayFromZero)
                        End If

                        ' The suffix from GetTipoAvaliacaoCriterioV2 is appended to both the grade
                        ' and the average, e.g. "14.67%" (the decimal separator follows the
                        ' current culture). An average of exactly 0 shows as an empty string, and
                        ' the label has the form "domain / subdomain designation".
                        notasCriteriosList.Add(New NotaCriterioV2() With {.Media = If(media = 0, "", media.ToString() & GetTipoAvaliacaoCriterioV2(avaliacao.IdTipoAvaliacao)), .Nota = avaliacao.Nota & GetTipoAvaliacaoCriterioV2(avaliacao.IdTipoAvaliacao), .Subdominio = dominio & " / " & subdominio.Designacao})
                    Next

                    ' Picks the criterion row with the lowest NotaBase100, taking the first row on
                    ' a tie. For example, rows at 60 and 45 give the 45 row, whose grade becomes
                    ' the headline for the whole Nota.
                    Dim avaliacao1 = (From d In grps Where d.NotaBase100 = grps.Min(Function(f) f.NotaBase100)).FirstOrDefault()

                    Dim AvaliacaoQualitativa = ""

                    ' Only type 6 gets a qualitative number. On a 0–20 level the base-100 value is
                    ' divided by 5, so 75 becomes "15"; otherwise "75" is kept.
                    If (avaliacao1.IdTipoAvaliacao = 6) Then
                        AvaliacaoQualitativa = If(taZeroVinte, (avaliacao1.NotaBase100 / 5).ToString(), avaliacao1.NotaBase100.ToString())
                    End If

                    Dim isPositiva As Boolean = False
                    Dim avaQ = (From aq In qualitativas Where aq.Mencao = avaliacao1.Nota).FirstOrDefault()
                    If (Not avaQ Is Nothing) Then
                        isPositiva = avaQ.Positiva
                    End If

                    ' Id is always 0 here because the row aggregates several criterion grades.
                    ' Disciplina and SiglaDisciplina both take the criteria discipline name.
                    Dim nota As New Nota() With {
                        .Id = 0,
                        .Data = itm.Data,
                        .Disciplina = semestreCriteriv.Disciplina,
                        .SiglaDisciplina = semestreCriteriv.Disciplina,
                        .Instrumento = If(instrumento IsNot Nothing, instrumento.Instrumento, ""),
                        .Avaliacao = avaliacao1.Nota,
                        .ValorAvaliacao = avaliacao1.Nota,
                        .TipoAvaliacao = "",
                        .TipoAvaliacaoId = avaliacao1.IdTipoAvaliacao,
                        .Positiva = isPositiva,
                        .PositivaDefinida = (avaQ IsNot Nothing),
                        .Modulo = moduloStr,
                        .Escalas = Escalas.GetEscalas(primeiraAval.IdTipoAvaliacao, taZeroVinte),
                        .AvaliacaoDescritiva = avaliacao1.Nota,
                        .NotasCriteriosV2 = notasCriteriosList,
                        .NotaCritV2_Qualitativa = AvaliacaoQualitativa
                    }
                    ' Observations are copied only when the first row is published and has
                    ' non-blank text. Otherwise Obs stays Nothing, unlike the session path, which
                    ' stores "".
                    If (primeiraAval.Publicar AndAlso Not String.IsNullOrWhiteSpace(primeiraAval.Observacoes)) Then
                        nota.Obs = primeiraAval.Observacoes
                    End If

                    list.Add(nota)
                Next

                Return (From k In list Order By k.Data Descending).ToList


            Catch ex As Exception
                Throw
            End Try

            Return New List(Of Nota)

        End Function

        ''' <summary>
        ''' Reads the professional-teaching assessments with objectives and fills the same Nota
        ''' shape as the session path. It also fills the objective, percentage and final-grade
        ''' fields.
        ''' </summary>
        Private Shared Function GetNotasSybenia(matriculaId As Int32) As List(Of Nota)

            Dim ms As New MatriculaService
            Dim tl As New TestesLoader
            Dim app As AppItem = AppItem.Profissional

            Dim avals As List(Of InstrumentoDeAvaliacaoSybenia)
            Dim studentDetail = ms.GetStudentDetails(matriculaId, Enumeracoes.TiposEnsino.Profissional)
            avals = tl.LoadFromSessionForSybenia(matriculaId)

            Dim qualitativas = GetQualitativa(studentDetail.TurmaId, app)

            Dim list As New List(Of Nota)

            For Each itm In avals

                Dim it As InstrumentoDeAvaliacaoSybenia = itm
                Dim isPositiva As Boolean = False

                Dim avaQ = (From aq In qualitativas Where aq.Mencao = it.Nota).FirstOrDefault
                If (Not avaQ Is Nothing) Then
                    isPositiva = avaQ.Positiva
                End If

                ' The percentage text has "." replaced with ",", so a value formatted as "12.5" is
                ' shown as "12,5".
                list.Add(New Nota() With {
                         .Id = it.ID,
                         .Data = it.Data,
                         .Disciplina = it.NomeDisciplina,
                         .SiglaDisciplina = it.SiglaDisciplina,
                         .Instrumento = it.Descricao,
                         .Avaliacao = it.Nota,
                         .ValorAvaliacao = it.NotaValor,
                         .TipoAvaliacao = it.TipoAvaliacao,
                         .TipoAvaliacaoId = it.IDTipoAvaliacao,
                         .Positiva = isPositiva,
                         .PositivaDefinida = (avaQ IsNot Nothing),
                         .Modulo = it.Modulo,
                         .Escalas = Escalas.GetEscalas(it.IDTipoAvaliacao, it.NotasZeroVinte),
                         .ObjetivoSybenia = it.Objetivo,
                         .PercentagemSybenia = it.Percentagem.ToString.Replace(".", ","),
                         .NotaFinalSybenia = it.NotaFinal
                         })
            Next

            Return (From k In list Order By k.Data Descending).ToList

        End Function

        ''' <summary>
        ''' Returns the positive/negative mentions for the class's first teaching level.
        ''' Parameterised mentions, with their grade ranges, take priority, and the course-level
        ''' configuration is the fallback.
        ''' </summary>
        Public Shared Function GetQualitativa(turmaId As Int32, app As AppItem) As List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)

            'Obtém as menções do Nível de Ensino da turma
            Dim nivel = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(turmaId, app).FirstOrDefault()

            'Se não existir, sai
            If (nivel Is Nothing) Then Return New List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)

            'Se tiver, lê as menções parametrizadas
            Dim qualitativas = MencoesInstrumentosDeAvaliacao.Get(nivel)

            'Se não existir menções, lê as menções da configuração curso
            If (qualitativas Is Nothing OrElse qualitativas.Count = 0) Then
                ' The fallback reads the teaching level id through a separate lookup from the one
                ' used above.
                Dim nivelInst As Int32 = InstrumentosDeAvaliacao.GetIDNivelEnsinoTurma(turmaId, app)
                Return GetQualitativaCurso(nivelInst)
            Else
                Dim us As New GLOBAL_.UtilService
                Return (From ins In qualitativas Select New InstrumentosDeAvaliacao.AvaliacaoQualitativa() With {
                        .Mencao = ins.Valor,
                        .DescricaoMensao = ins.Descricao,
                        .Ordem = ins.Ordem,
                        .Notas = us.ForXtoY(Convert.ToInt32(ins.Inicio), Convert.ToInt32(ins.Fim)),
                        .Positiva = ins.Positiva
                        }).ToList
            End If

        End Function

        ''' <summary>
        ''' Maps the course-level mention configuration to AvaliacaoQualitativa. Mentions built here
        ''' have no Notas range, unlike the parameterised ones.
        ''' </summary>
        Public Shared Function GetQualitativaCurso(nivelEnsinoId As Int32) As List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)

            Dim list = InstrumentosDeAvaliacao.DaAvaliacaoQualitativaCurso(1, nivelEnsinoId, False)

            Return (From q In list Select New InstrumentosDeAvaliacao.AvaliacaoQualitativa() With {
                                .Mencao = q.Mencao,
                                .DescricaoMensao = q.DescricaoMensao,
                                .Positiva = q.Positiva,
                                .Ordem = q.Ordem}).ToList

        End Function

        ''' <summary>
        ''' Returns the unit suffix used in criterion grades and averages: "%" for Percentagem, "p"
        ''' for Pontos, "v" for Classificacao. Every other type gets an empty string.
        ''' </summary>
        Private Shared Function GetTipoAvaliacaoCriterioV2(idTipo As Int32) As String

            If (idTipo = TipoAvaliacaoInstrumentos.Percentagem.ID) Then Return "%"
            If (idTipo = TipoAvaliacaoInstrumentos.Pontos.ID) Then Return "p"
            If (idTipo = TipoAvaliacaoInstrumentos.Classificacao.ID) Then Return "v"

            Return ""

        End Function

        ''' <summary>
        ''' Row model shared by the three paths. The common fields are filled by all of them, the
        ''' Sybenia fields only by GetNotasSybenia, and the criteria fields only by
        ''' GetNotasCriteriosV2.
        ''' </summary>
        Public Class Nota

            Public Property Id As Integer
            Public Property Data As Date
            Public Property Disciplina As String
            Public Property SiglaDisciplina As String
            Public Property DisciplinaId As String
            Public Property Instrumento As String
            Public Property Avaliacao As String
            Public Property ValorAvaliacao As String
            Public Property AvaliacaoDescritiva As String
            Public Property TipoAvaliacao As String
            Public Property TipoAvaliacaoId As Integer
            Public Property Positiva As Boolean
            Public Property PositivaDefinida As Boolean
            Public Property Escalas As List(Of Escalas.Escala)
            Public Property Modulo As String
            Public Property Dominio As String

            Public Property Obs As String

            ''' <summary>
            ''' Formats Data as zero-padded day, month and year for display.
            ''' </summary>
            Public ReadOnly Property DataPrettyPrint() As String
                Get
                    Return To_ddmmyyyy_ZeroPadded(Data)
                End Get
            End Property

            ''' <summary>
            ''' Returns only the month number (1–12) of Data, with no year, so rows from different
            ''' years share a value.
            ''' </summary>
            Public ReadOnly Property DataMesPrettyPrint() As Integer
                Get
                    Return Data.Month
                End Get
            End Property

            'Sybenia

            Public Property ObjetivoSybenia As String
            Public Property PercentagemSybenia As String
            Public Property NotaFinalSybenia As Double


            ''' <summary>
            ''' One entry per criterion graded under this Nota, in the order of the grouped rows.
            ''' </summary>
            Public Property NotasCriteriosV2 As List(Of NotaCriterioV2)
            ''' <summary>
            ''' Holds a value only for type-6 headline grades; otherwise it is an empty string.
            ''' </summary>
            Public Property NotaCritV2_Qualitativa As String


        End Class

        ''' <summary>
        ''' Per-criterion line of a criteria Nota. Nota and Media are display strings that already
        ''' include the unit suffix.
        ''' </summary>
        Public Class NotaCriterioV2

            Public Property Nota As String
            Public Property Media As String
            Public Property Subdominio As String

        End Class

        Public Class Escalas

            Public Class Escala

                Public Property Minimo As Double
                Public Property Maximo As Double
                Public Property Ordem As Integer

            End Class

            ''' <summary>
            ''' Returns three ordered score bands for the grade scale. Type 2, and type 6 on a 0–20
            ''' level, get 0–9, 10–13 and 14–20. Type 3, and type 6 otherwise, get 0–49, 50–69 and
            ''' 70–100. Type 4 gets 0–99, 100–139 and 140–200. Any other type gets an empty list.
            ''' </summary>
            Public Shared Function GetEscalas(tipoAvaliacaoId As Integer, zeroVinte As Boolean) As List(Of Escalas.Escala)

                If (tipoAvaliacaoId = 2 OrElse (tipoAvaliacaoId = 6 AndAlso zeroVinte)) Then
                    Return ({New Escalas.Escala() With {.Ordem = 1, .Minimo = 0, .Maximo = 9},
                             New Escalas.Escala() With {.Ordem = 2, .Minimo = 10, .Maximo = 13},
                             New Escalas.Escala() With {.Ordem = 3, .Minimo = 14, .Maximo = 20}}).ToList()
                ElseIf (tipoAvaliacaoId = 3 OrElse (tipoAvaliacaoId = 6 AndAlso Not zeroVinte)) Then
                    Return ({New Escalas.Escala() With {.Ordem = 1, .Minimo = 0, .Maximo = 49},
                             New Escalas.Escala() With {.Ordem = 2, .Minimo = 50, .Maximo = 69},
                             New Escalas.Escala() With {.Ordem = 3, .Minimo = 70, .Maximo = 100}}).ToList()
                ElseIf (tipoAvaliacaoId = 4) Then
                    Return ({New Escalas.Escala() With {.Ordem = 1, .Minimo = 0, .Maximo = 99},
                             New Escalas.Escala() With {.Ordem = 2, .Minimo = 100, .Maximo = 139},
                             New Escalas.Escala() With {.Ordem = 3, .Minimo = 140, .Maximo = 200}}).ToList()
                Else
                    Return New List(Of Escalas.Escala)
                End If

            End Function

        End Class


    End Class

End Namespace
