Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared
Imports ServiceStack.Text

Namespace Semestres
Partial Public Class AvaliacaoService

    ''' <summary>
    ''' The kinds of absence record (D_TipoFalta keys) the period totals split: MaisTarde the
    ''' unjustified (1, FI), Normal the justified (4, FJ), E_Nota the disciplinary (3, FD), as
    ''' GetFaltasTurmaPorPeriodo hands them to TotaisFaltasFinal and the EB013 sheets count them.
    ''' </summary>
    Private Enum FaltaRecordType
        MaisTarde = 1
        E_Nota = 3
        Normal = 4
    End Enum

    Partial Private Class TotaisFaltas
        ''' <summary>The day of the absence, without its time.</summary>
        Public ReadOnly Property Data As Date
            Get
                Return DataFalta.Date
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The absences of the class's enrolment lines between the two dates (both inclusive), one
    ''' entry per enrolment, subject, option group, day and type, optionally of one enrolment or one
    ''' subject only; soFIeFJ keeps the unjustified and justified ones only.
    ''' </summary>
    Private Shared Function GetTotaisFaltas(pkTurma As Integer, dataInicio As Date, dataTermo As Date, idMatricula As Integer?, idDisciplina As Integer?, soFIeFJ As Boolean) As List(Of TotaisFaltas)
        Dim q = DB.Select(MatriculaFaltum.Fk_TipoFaltaColumn.Count("Faltas"),
                          MatriculaFaltum.Fk_TipoFaltaColumn.Group("Fk_TipoFalta"),
                          LinhaMatricula.Fk_MatriculaColumn.Group("Fk_Matricula"),
                          MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                          MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                          MatriculaFaltum.DataFaltaColumn.Group("DataFalta")).
            From(MatriculaFaltum.Schema).
            InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
            And(MatriculaFaltum.DataFaltaColumn).IsGreaterThanOrEqualTo(dataInicio.Date).
            And(MatriculaFaltum.DataFaltaColumn).IsLessThan(dataTermo.Date.AddDays(1))
        If idMatricula.HasValue Then q.And(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(idMatricula.Value)
        If idDisciplina.HasValue Then q.And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina.Value)
        If soFIeFJ Then q.And(MatriculaFaltum.Fk_TipoFaltaColumn).In(CInt(FaltaRecordType.MaisTarde), CInt(FaltaRecordType.Normal))

        Dim res As New List(Of TotaisFaltas)
        For Each row As DataRow In q.ExecuteDataSet().Tables(0).Rows
            res.Add(New TotaisFaltas(row.Try("Fk_Matricula", 0), row.Try("Fk_Disciplina", 0), row.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                     row.Try(Of Date)("DataFalta", Date.MinValue), row.Try("Fk_TipoFalta", 0), row.Try("Faltas", 0)))
        Next
        Return res
    End Function

    ''' <summary>
    ''' The subject type (the secondary correspondence of the class's curricular matrix row) of the
    ''' subject and option group in the class; 0 when the row has no type.
    ''' </summary>
    Public Shared Function GetIdTipoDisciplina(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer) As Integer
        Dim dt = DB.Select(CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Fk_TipoDisciplina").
            From(OfertaCurricular.Schema).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).
            And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina).
            And(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn).IsEqualTo(idGrupo).
            ExecuteDataSet().Tables(0)
        If dt.Rows.Count = 0 Then Return 0
        Return dt.Rows(0).Try("Fk_TipoDisciplina", 0)
    End Function

    ''' <summary>
    ''' The grade of one moment from the student's assessments of one subject: the grade given at the
    ''' moment and, when one was given, the alinea (its value and description from the alineas
    ''' passed; an alinea not among them keeps only its id). An alinea with no grade stands as the grade.
    ''' </summary>
    Private Shared Function GetDTONotasFaltasMomento(momento As OrganizacaoPeriodo, avs As List(Of MilaLia.Avaliacoes.V3.Avaliacao),
                                                     alineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea)) As DTONotasFaltasMomento
        Dim res As New DTONotasFaltasMomento(momento)
        Dim idMomento = momento.Id.ToString
        Dim av = avs.FirstOrDefault(Function(x) x.Momento = idMomento AndAlso x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString)
        Dim avA = avs.FirstOrDefault(Function(x) x.Momento = idMomento AndAlso x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString)

        If av IsNot Nothing Then
            res.Nota = If(av.NotaValor, "")
            res.NotaDescricao = If(av.NotaDescricao, "")
            res.NotaFantasia = If(av.NotaFantasia, "")
            res.NotaPositiva = av.NotaPositiva
        End If

        If avA IsNot Nothing Then
            res.IdAlinea = EnsinoBasico.UtilService.CInteger(avA.NotaValor)
            If res.IdAlinea > 0 AndAlso alineas.ContainsKey(res.IdAlinea) Then
                res.AlineaValor = alineas(res.IdAlinea).Valor
                res.AlineaDescricao = alineas(res.IdAlinea).Descricao
                If res.Nota = "" Then
                    res.Nota = res.AlineaValor
                    res.NotaDescricao = res.AlineaDescricao
                End If
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' The student's assessments (grades and alineas) in the class at the given moments, those of
    ''' the enrolment or of none, as the V3 assessments store holds them for this application.
    ''' </summary>
    Private Shared Function ListarAvaliacoesDoAluno(idTurma As Integer, idAluno As Integer, idMatricula As Integer, periodos As IEnumerable(Of OrganizacaoPeriodo),
                                                    user As String, ip As String) As List(Of MilaLia.Avaliacoes.V3.Avaliacao)
        Dim momentos = periodos.Where(Function(x) x IsNot Nothing).Select(Function(x) x.Id.ToString).ToList
        If momentos.Count = 0 Then Return New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
        Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), AppItem.Inovar)
        Dim tipos = {TiposDeAvaliacaoAPI.Avaliacao.ToString, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}.ToList
        Dim avs = api.ListarAvaliacoesDoAlunoTurmaMomentosAtividades(idTurma.ToString, idAluno.ToString, momentos, tipos)
        Return avs.Where(Function(x) String.IsNullOrWhiteSpace(x.Matricula) OrElse x.Matricula = idMatricula.ToString).ToList
    End Function

    ''' <summary>The assessments of one subject (by its discipline, option group and type) among the student's.</summary>
    Private Shared Function FiltraDisciplina(avs As List(Of MilaLia.Avaliacoes.V3.Avaliacao), idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As List(Of MilaLia.Avaliacoes.V3.Avaliacao)
        Dim discJson = New DTODisciplina(idDisciplina, idGrupo, idTipo).ToJson
        Return avs.Where(Function(x)
                             If x.Disciplina = discJson Then Return True
                             If String.IsNullOrWhiteSpace(x.Disciplina) OrElse Not x.Disciplina.TrimStart.StartsWith("{") Then Return False
                             Return x.Disciplina.FromJson(Of DTODisciplina)().IsEqual(idDisciplina, idGrupo, idTipo)
                         End Function).ToList
    End Function

    ''' <summary>The alineas the assessments name, by id.</summary>
    Private Shared Function HashAlineas(avs As IEnumerable(Of MilaLia.Avaliacoes.V3.Avaliacao)) As Dictionary(Of Integer, TabelaAvaliacaoAlinea)
        Dim ids = avs.Where(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString).
            Select(Function(x) EnsinoBasico.UtilService.CInteger(x.NotaValor)).Where(Function(x) x > 0).Distinct.ToList
        If ids.Count = 0 Then Return New Dictionary(Of Integer, TabelaAvaliacaoAlinea)
        Return EnsinoBasico.UtilService.HashAvaliacaoAlineas(ids)
    End Function

    ''' <summary>
    ''' The student's grade in one subject at each of the periods given (a period that is Nothing is
    ''' skipped), in the periods' order.
    ''' </summary>
    Public Shared Function GetAvaliacoesDosMomentosDaDisciplina(idMatricula As Integer, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer,
                                                                periodos As List(Of OrganizacaoPeriodo), user As String, ip As String) As List(Of DTONotasFaltasMomento)
        Dim res As New List(Of DTONotasFaltasMomento)
        Dim matricula As New Matricula(idMatricula)
        Dim avs = FiltraDisciplina(ListarAvaliacoesDoAluno(idTurma, matricula.Fk_Aluno, idMatricula, periodos, user, ip), idDisciplina, idGrupo, idTipoDisciplina)
        Dim alineas = HashAlineas(avs)
        For Each periodo In periodos.Where(Function(x) x IsNot Nothing)
            res.Add(GetDTONotasFaltasMomento(periodo, avs, alineas))
        Next
        Return res
    End Function

    ''' <summary>
    ''' The enrolment's subjects in the class (the secondary ones, with their CIF, exam and final
    ''' grades, at the secondary level 5), each with its grade at every period given; outside
    ''' secondary the final and exam grades are worked out from the last period as at closure. With
    ''' comFaltas the period's absences (FI, FJ, FD) are filled in as GetFaltasTurmaPorPeriodo totals them.
    ''' </summary>
    Public Shared Function GetAvaliacoesPorAluno(anoLectivo As Integer, idNivelEnsino As Integer, acores As Boolean, idTurma As Integer, idAluno As Integer, idMatricula As Integer,
                                                 periodos As List(Of OrganizacaoPeriodo), comFaltas As Boolean, comEnsinoArticulado As Boolean, user As String, ip As String,
                                                 verificarSituacao As Boolean, totaisAcumulados As Boolean) As List(Of DTOAlunoNotasFaltasDisciplina)
        Dim isSecundario = idNivelEnsino = 5
        Dim disciplinas = If(isSecundario, GetDisciplinasSecundario(idMatricula, idAluno, idTurma),
                             GetDisciplinas(idAluno, idMatricula, idTurma, anoLectivo, comEnsinoArticulado, verificarSituacao))
        Dim periodosValidos = periodos.Where(Function(x) x IsNot Nothing).ToList

        Dim avsAluno = ListarAvaliacoesDoAluno(idTurma, idAluno, idMatricula, periodosValidos, user, ip)
        Dim alineas = HashAlineas(avsAluno)

        Dim faltas As New List(Of TotaisFaltasFinal)
        If comFaltas AndAlso periodosValidos.Count > 0 Then
            faltas = GetFaltasTurmaPorPeriodo(idTurma, idMatricula, Nothing, periodosValidos, False, totaisAcumulados)
        End If

        For Each disciplina In disciplinas
            Dim avs = FiltraDisciplina(avsAluno, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar, disciplina.IDTipoDisciplina)
            For Each periodo In periodosValidos
                Dim momento = GetDTONotasFaltasMomento(periodo, avs, alineas)
                ' A class that records absences by the day totals them with subject 0.
                Dim totais = faltas.FirstOrDefault(Function(x) x.IdPeriodo = periodo.Id AndAlso x.IdMatricula = idMatricula AndAlso
                                                       (x.IdDisciplina = 0 OrElse (x.IdDisciplina = disciplina.PK_Disciplina AndAlso x.IdGrupoOpcao = disciplina.FK_GrupoOpcaoDisciplinar)))
                If totais IsNot Nothing Then
                    momento.FI = totais.FI
                    momento.FJ = totais.FJ
                    momento.FD = totais.FD
                End If
                disciplina.Avaliacoes.Add(momento)
            Next
            If Not isSecundario Then
                UpdateNotaFinalENotaExame(disciplina, anoLectivo, acores, disciplina.PK_Disciplina, idNivelEnsino)
            End If
        Next

        Return disciplinas
    End Function

    ''' <summary>
    ''' Fills the subject's exam grades (the levels of the student's exam in the school year, first
    ''' and second call) and its final grade, which the exam service works out from the last period's
    ''' grade and the exams, as at the year's closure.
    ''' </summary>
    Private Shared Sub UpdateNotaFinalENotaExame(n As DTOAlunoNotasFaltasDisciplina, anoLectivo As Integer, acores As Boolean, idDisciplina As Integer, idNivelEnsino As Integer)
        Dim exame1 = EnsinoBasico.ExamesService.GetScores(n.PK_Aluno, idDisciplina, anoLectivo, 1)
        Dim exame2 = EnsinoBasico.ExamesService.GetScores(n.PK_Aluno, idDisciplina, anoLectivo, 2)
        n.NotaExame = exame1.Item1
        n.NotaExameFaseDois = exame2.Item1
        n.NotaFinal = GetFinalScoreByLinhaMatricula(n.NotaExame, n.NotaExameFaseDois, acores, idNivelEnsino, n.Externo, n.PK_Aluno, idDisciplina, anoLectivo,
                                                    n.CEI, n.PIEF, n.NEE, n.CurriculoAlternativo, n.AdmitidoExameCasosEspeciais, n.Avaliacoes)
    End Sub

End Class
End Namespace
