' Builds, for each enrolment in a class offering, the grade of every curricular area (domain) and
' of the parameters under it, and writes such grades back as evaluations. Reading starts from a
' turma, discipline and option group (optionally a turno) or from offering ids, and handles each
' offering on its own. For each offering it loads areas and parameters from the curriculum and
' matches stored evaluations by student and by an area or parameter id kept in the Disciplina
' field. Writing resolves the turma, finds existing evaluations for the same moment and activity,
' and updates or creates one per parameter and one per domain.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace Mexico.Avaliacao
Public Class Parametro
    Implements IParametro

    ''' <summary>
    ''' Activity key under which domain evaluations are both listed and saved, so reads and writes
    ''' stay consistent only while both use this same value.
    ''' </summary>
    Friend Const ACTIVIDADE_DOMINIO = "102F33B8-F7E5-4E76-BFB4-F89335B5D619"
    ''' <summary>
    ''' Activity key for parameter evaluations; keeping it apart from the domain key lets an area
    ''' and a parameter with the same numeric id hold separate grades.
    ''' </summary>
    Friend Const ACTIVIDADE_PARAMETRO = "99FA964F-06CF-420F-AF0A-C2E0DC554F30"

    ''' <summary>
    ''' Read model with one entry per enrolment row. Its Dominios list holds every area of the
    ''' offering's curriculum, each with its parameters, whether graded or not.
    ''' </summary>
    Class DominioParametros
        Public Property MatrizCurricularId As Integer

        Public Property MatriculaId As Integer
        Public Property AlunoId As Integer
        Public Property Aluno As String
        Public Property Ordem As Integer
        Public Property Processo As Integer
        Public Property SituacaoId As Integer
        Public Property Situacao As String
        Public Property DataSituacao As Date
        ''' <summary>
        ''' Initialised so an instance built without Dominios exposes an empty list rather than
        ''' Nothing.
        ''' </summary>
        Public Property Dominios As List(Of Dominio) = New List(Of Dominio)
        Class Dominio
            Public Property Id As Integer
            Public Property Abreviatura As String
            Public Property Descricao As String
            Public Property Codigo As String
            ''' <summary>
            ''' Empty string when the student has no evaluation for this area.
            ''' </summary>
            Public Property Nota As String
            Public Property Ordem As Integer
            ''' <summary>
            ''' Copied from the stored evaluation, or 0 when there is none.
            ''' </summary>
            Public Property MinimoBase100 As Double
            Public Property MaximoBase100 As Double
            Public Property Positiva As Boolean
            Public Property Parametros As New List(Of Parametro)
            Class Parametro
                Public Property Id As Integer
                Public Property Descricao As String
                Public Property Nota As String
                Public Property Ordem As Integer
                Public Property MinimoBase100 As Double
                Public Property MaximoBase100 As Double
                Public Property Positiva As Boolean
            End Class
        End Class

    End Class
    ''' <summary>
    ''' Write-side input holding, per student, the grades to save. Only Id, Nota and the two Base100
    ''' bounds are sent for each domain and parameter.
    ''' </summary>
    Class AlunoDominiosParametros
        Public Property AlunoId As Integer
        Public Property Dominios As New List(Of Dominio)
        Class Dominio
            Public Property Id As Integer
            Public Property Nota As String
            Public Property MinimoBase100 As Double
            Public Property MaximoBase100 As Double
            Public Property Parametros As New List(Of Parametro)
            Class Parametro
                Public Property Id As Integer
                Public Property Nota As String
                Public Property MinimoBase100 As Double
                Public Property MaximoBase100 As Double
            End Class
        End Class
    End Class
    ''' <summary>
    ''' Pairs a parameter with its domain, a student, an enrolment and cIndex/rIndex. The
    ''' constructor fills all six properties from its arguments.
    ''' </summary>
    Class TagParametroDominio
        Property P As Parametro.DominioParametros.Dominio.Parametro
        Property D As Parametro.DominioParametros.Dominio
        Property IDAluno As Integer
        Property cIndex As Integer
        Property rIndex As Integer
        Property IDMatricula As Integer


        Public Sub New(P As Parametro.DominioParametros.Dominio.Parametro, D As Parametro.DominioParametros.Dominio, cIndex As Integer, rIndex As Integer, IDAluno As Integer, idMatricula As Integer)
            Me.IDAluno = IDAluno
            Me.P = P
            Me.D = D
            Me.cIndex = cIndex
            Me.rIndex = rIndex
            Me.IDMatricula = idMatricula
        End Sub
    End Class

    ''' <summary>
    ''' Resolves the offering ids that the turma service returns for this class, discipline and
    ''' option group, then concatenates the per-offering results. A student enrolled in two of those
    ''' offerings therefore appears twice.
    ''' </summary>
    Public Function GetAlunosDominiosParametros(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, momentoGuid As String) As List(Of DominioParametros) Implements IParametro.GetAlunosDominiosParametros
        Dim TSD = New TurmaService
        Dim ots = TSD.DaListaOfertaTurnoDisciplinaTurma(turmaId, disciplinaId, grupoOpcaoId)
        Return GetAlunosDominiosParametros(ots, momentoGuid)
    End Function
    ''' <summary>
    ''' Passes the offering key returned for the given turno to the overload that matches its type.
    ''' </summary>
    Public Function GetAlunosDominiosParametros(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, turno As Integer, momentoGuid As String) As List(Of DominioParametros) Implements IParametro.GetAlunosDominiosParametros
        Dim TSD = New TurmaService
        Dim ot = TSD.Get_PKOfertaTurno(turmaId, disciplinaId, grupoOpcaoId, turno)
        Return GetAlunosDominiosParametros(ot, momentoGuid)
    End Function
    ''' <summary>
    ''' Results keep the order of the given ids, and an empty sequence yields an empty list.
    ''' </summary>
    Public Function GetAlunosDominiosParametros(ofertasTurnoId As IEnumerable(Of Integer), momentoGuid As String) As List(Of DominioParametros) Implements IParametro.GetAlunosDominiosParametros
        Dim result As New List(Of DominioParametros)
        For Each ofertaTurnoId In ofertasTurnoId
            result.AddRange(GetAlunosDominiosParametros(ofertaTurnoId, momentoGuid))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds one DominioParametros per enrolment row in the offering. Evaluations are fetched once
    ''' for the whole turma and moment, then searched in memory for each student and each area or
    ''' parameter, so the loops make no further API calls.
    ''' </summary>
    Public Function GetAlunosDominiosParametros(ofertaTurnoId As Integer, momentoGuid As String) As List(Of DominioParametros) Implements IParametro.GetAlunosDominiosParametros
        Dim result As New List(Of DominioParametros)

        Dim ComSD = New CurriculosService
        Dim OT = New OfertaTurno(ofertaTurnoId)
        Dim o = New OfertaCurricular(OT.Fk_OfertaCurricular)
        Dim t = New Turma(o.Fk_Turma)
        ' Areas and parameters come from the offering's curriculum matrix for the turma's school
        ' year. Every student therefore gets the same area list, whatever has been graded.
        Dim areasParametros = ComSD.DaListaAreasParametrosDisciplinaCurriculo(o.Fk_MatrizCurricular, t.AnoLectivo)
        Dim parametros = ComSD.DaListaParametrosDisciplinaCurriculo(o.Fk_MatrizCurricular, t.AnoLectivo)
        ' Read path: the API receives an empty first argument, while the write path passes a value
        ' built from user and ip.
        Dim api = New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.InovarAprender)
        Dim avaliacoesDominio = api.ListarAvaliacoesDaTurmaMomentoActividade(o.Fk_Turma, momentoGuid, ACTIVIDADE_DOMINIO)
        Dim avaliacoesParametro = api.ListarAvaliacoesDaTurmaMomentoActividade(o.Fk_Turma, momentoGuid, ACTIVIDADE_PARAMETRO)

        ' Joins enrolments to their enrolment lines to list each matrícula with a line in this
        ' offering. Because every selected column comes from Matricula, DISTINCT collapses several
        ' lines of one enrolment into one row. The aliases are the names read below.
        Using alunos As DataTable = DB.Select("DISTINCT " & Matricula.Pk_MatriculaColumn.QualifiedName & " MatriculaId", _
                                              Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId", _
                                              Matricula.NumeroOrdemTurmaColumn.QualifiedName & " Ordem", _
                                              Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " SituacaoId", _
                                              Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacao").From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(LinhaMatricula.Columns.Fk_OfertaTurno).IsEqualTo(ofertaTurnoId).ExecuteDataSet.Tables(0)
            ' Identities and situations are loaded in bulk for the distinct ids, then looked up
            ' for each row.
            Dim aidentificacaoSD = UtilService.DaIdentAlunos(alunos.Distinct("AlunoId"))
            Dim hSituacao = UtilService.HashSituacao(alunos.Distinct("SituacaoId"))
            For Each r As DataRow In alunos.Rows
                ' Comparisons below use CStr(idAluno), so a stored evaluation matches only if its
                ' Aluno holds the student id in that string form.
                Dim idAluno = r.Try("AlunoId", 0)
                Dim dominios As New List(Of DominioParametros.Dominio)
                For Each ar In areasParametros
                    Dim a = ar
                    ' Here Disciplina carries the area id rather than a discipline. If several
                    ' evaluations match, FirstOrDefault takes the first.
                    Dim ava = avaliacoesDominio.FirstOrDefault(Function(x) x.Aluno = CStr(idAluno) AndAlso x.Disciplina = CStr(a.Pk_AreaParametroCurriculoDisciplina))
                    ' These defaults stand for an ungraded area: an empty grade, both bounds 0,
                    ' and not positive.
                    Dim notaDominio As String = ""
                    Dim minimoValor As Double = 0
                    Dim maximoValor As Double = 0
                    Dim notaPositiva As Boolean = False
                    If ava IsNot Nothing Then
                        notaDominio = ava.NotaValor
                        minimoValor = ava.MinimoBase100
                        maximoValor = ava.MaximoBase100
                        notaPositiva = ava.NotaPositiva
                    End If
                    Dim ParametrosDominio As New List(Of DominioParametros.Dominio.Parametro)
                    ' Only parameters whose area key equals this area's key are attached. An area
                    ' with none gets an empty Parametros list.
                    For Each par In parametros.Where(Function(x) x.FK_AreaParametroCurriculoDisciplina = a.Pk_AreaParametroCurriculoDisciplina)
                        Dim p = par
                        ' Searched only in the parameter-activity list, so an area id equal to
                        ' this parameter id cannot be picked up by mistake.
                        Dim avalia = avaliacoesParametro.FirstOrDefault(Function(x) x.Aluno = CStr(idAluno) AndAlso x.Disciplina = CStr(p.PK_ParametroCurriculoDisciplina))
                        Dim notaParametro As String = ""
                        Dim minimoValorp As Double = 0
                        Dim maximoValorp As Double = 0
                        Dim notaPositivap As Boolean = False
                        If avalia IsNot Nothing Then
                            notaParametro = avalia.NotaValor
                            minimoValorp = avalia.MinimoBase100
                            maximoValorp = avalia.MaximoBase100
                            notaPositivap = avalia.NotaPositiva
                        End If
                        ParametrosDominio.Add(New DominioParametros.Dominio.Parametro With {.Descricao = p.Parametro, _
                                                                                            .Id = p.PK_ParametroCurriculoDisciplina, _
                                                                                            .MaximoBase100 = maximoValorp, _
                                                                                            .MinimoBase100 = minimoValorp, _
                                                                                            .Nota = notaParametro, _
                                                                                            .Ordem = p.OrdemParametro, _
                                                                                            .Positiva = notaPositivap})
                    Next
                    ' The domain is built after its parameters, taking the list just filled along
                    ' with the area's own grade and bounds.
                    dominios.Add(New DominioParametros.Dominio With {.Abreviatura = ar.AbreviaturaArea, _
                                                                     .Codigo = ar.Codigo, _
                                                                     .Descricao = ar.DescricaoArea, _
                                                                     .Id = ar.Pk_AreaParametroCurriculoDisciplina, _
                                                                     .MaximoBase100 = maximoValor, _
                                                                     .MinimoBase100 = minimoValor, _
                                                                     .Nota = notaDominio, _
                                                                     .Ordem = ar.OrdemArea, _
                                                                     .Parametros = ParametrosDominio, _
                                                                     .Positiva = notaPositiva})
                Next
                Dim ia As Integer = r.Try("SituacaoId", 0)
                ' Unknown students or situations fall back to new empty objects. Nome,
                ' NumeroProcesso and Abreviatura then take those objects' defaults instead of
                ' failing.
                Dim iaSD = aidentificacaoSD.Try(idAluno, New InovarDal.DALIDENT.IdentAluno())
                Dim sSD = hSituacao.Try(ia, New InovarDal.DALMISI.SituacaoMatricula())
                ' DataSituacao falls back to the fixed date built here when the row has none, and
                ' MatrizCurricularId is the same for every entry of this offering.
                result.Add(New DominioParametros With {.Aluno = iaSD.Nome, _
                                                       .AlunoId = idAluno, _
                                                       .DataSituacao = r.Try(Of Date)("DataSituacao", New Date(1900, 1, 1)), _
                                                       .Dominios = dominios, _
                                                       .MatriculaId = r.Try("MatriculaId", 0), _
                                                       .Ordem = r.Try("Ordem", 0), _
                                                       .Processo = iaSD.NumeroProcesso, _
                                                       .Situacao = sSD.Abreviatura, _
                                                       .SituacaoId = ia, _
                                                       .MatrizCurricularId = o.Fk_MatrizCurricular})
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Resolves the turma that owns the offering and delegates. Evaluations are keyed by turma, so
    ''' the lookup covers the whole turma, not just this offering.
    ''' </summary>
    Public Sub SetNotasDominiosParametrosPorOferta(ofertaTurnoId As Integer, professorId As Integer, momentoGuid As String, alunos As IEnumerable(Of AlunoDominiosParametros), user As String, ip As String) Implements IParametro.SetNotasDominiosParametrosPorOferta
        Dim OT = New OfertaTurno(ofertaTurnoId)
        Dim O = New OfertaCurricular(OT.Fk_OfertaCurricular)
        SetNotasDominiosParametros(O.Fk_Turma, professorId, momentoGuid, alunos, user, ip)
    End Sub

    ''' <summary>
    ''' Saves every supplied grade. For each student, each parameter of each domain is saved first,
    ''' then the domain itself. Existing evaluations for the same student, id, activity, turma and
    ''' moment are updated in place. Missing ones are created with the turma's year and school year
    ''' and the given professor. The same Nota is written as both value and description, and an
    ''' empty Nota is still saved.
    ''' </summary>
    Public Sub SetNotasDominiosParametros(turmaId As Integer, professorId As Integer, momentoGuid As String, alunos As IEnumerable(Of AlunoDominiosParametros), user As String, ip As String) Implements IParametro.SetNotasDominiosParametros
        ' Unlike the read path, the API here receives a value built from the caller's user and ip.
        Dim api = New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 50), MilaLia.Core.Shared.AppItem.InovarAprender)
        ' Both lists are loaded once before the loops, and evaluations created during this call
        ' are not added to them. A student and id pair repeated in the input therefore builds a
        ' new Avaliacao object each time.
        Dim avaliacoesDominio = api.ListarAvaliacoesDaTurmaMomentoActividade(turmaId, momentoGuid, ACTIVIDADE_DOMINIO)
        Dim avaliacoesParametro = api.ListarAvaliacoesDaTurmaMomentoActividade(turmaId, momentoGuid, ACTIVIDADE_PARAMETRO)
        Dim T = New Turma(turmaId)

        For Each aluno In alunos
            For Each Dominio In aluno.Dominios
                For Each param In Dominio.Parametros
                    Dim avaliaParametro = avaliacoesParametro.FirstOrDefault(Function(x) x.Aluno = CStr(aluno.AlunoId) AndAlso x.Disciplina = CStr(param.Id))
                    ' Disciplina carries the parameter id, matching how the read path looks it up.
                    If (avaliaParametro Is Nothing) Then avaliaParametro = New MilaLia.Avaliacoes.V3.Avaliacao With {.Actividade = ACTIVIDADE_PARAMETRO, .Aluno = aluno.AlunoId, .Ano = T.Fk_Ano, .AnoLectivo = T.AnoLectivo, .Disciplina = param.Id, .Momento = momentoGuid, .Professor = professorId, .Turma = turmaId, .AplicacaoOrigem = MilaLia.Core.Shared.AppItem.InovarAprender}
                    avaliaParametro.MaximoBase100 = param.MaximoBase100
                    avaliaParametro.MinimoBase100 = param.MinimoBase100
                    avaliaParametro.NotaDescricao = param.Nota
                    avaliaParametro.NotaValor = param.Nota
                    api.GravarAvaliacao(avaliaParametro)
                Next
                ' Looked up after the parameter loop, so a domain is saved only once all of its
                ' parameters have been saved.
                Dim avalia = avaliacoesDominio.FirstOrDefault(Function(x) x.Aluno = CStr(aluno.AlunoId) AndAlso x.Disciplina = CStr(Dominio.Id))
                ' A new domain evaluation mirrors the parameter case but uses the domain activity
                ' key and the domain id as Disciplina.
                If (avalia Is Nothing) Then avalia = New MilaLia.Avaliacoes.V3.Avaliacao With {.Actividade = ACTIVIDADE_DOMINIO, .Aluno = aluno.AlunoId, .Ano = T.Fk_Ano, .AnoLectivo = T.AnoLectivo, .Disciplina = Dominio.Id, .Momento = momentoGuid, .Professor = professorId, .Turma = turmaId, .AplicacaoOrigem = MilaLia.Core.Shared.AppItem.InovarAprender}
                avalia.MaximoBase100 = Dominio.MaximoBase100
                avalia.MinimoBase100 = Dominio.MinimoBase100
                avalia.NotaDescricao = Dominio.Nota
                avalia.NotaValor = Dominio.Nota
                api.GravarAvaliacao(avalia)
            Next
        Next
    End Sub
End Class

End Namespace
