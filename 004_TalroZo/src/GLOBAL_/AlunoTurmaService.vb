' Finds each student's class and enrollment for one school year across the basic, professional,
' recurrent and EFA tracks, returning one TurmaAluno per student id. GetTurmasAlunos queries each
' track per batch of ids with columns aliased to shared names, so every result merges into one
' DataTable. It then resolves school-year names for all year ids found and groups rows by student.
' The row with the latest enrollment date wins and is turned into a TurmaAluno. GetTurmaAluno
' wraps this for a single student and falls back to an empty record.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Public Class AlunoTurmaService

        ''' <summary>
        ''' Result record for one student: the class with its year (Ano, IdAno), the student's own
        ''' year (AnoAluno, IdAnoAluno), and the track that produced the row (Aplicacao).
        ''' </summary>
        Public Class TurmaAluno
            Public Property Aplicacao As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.EnsinoBasico
            Public Property IdAno As Integer = 0
            Public Property Ano As String = ""
            Public Property IdTurma As Integer = 0
            Public Property Turma As String = ""
            Public Property IdAluno As Integer
            Public Property IdMatricula As Integer
            Public Property IdAnoAluno As Integer
            Public Property AnoAluno As String
            Public Property NivelEnsino As String
            Public Property IdEscola As Integer
            Public Property IdEncarregadoEducacao As Integer

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Builds the "no class found" value: every id is 0, every text is empty and the track
            ''' is EnsinoBasico.
            ''' </summary>
            Public Sub New(idAluno As Integer)
                Me.New(idAluno, 0, "", 0, "", 0, "", "", 0, MilaLia.Core.Shared.AppItem.EnsinoBasico, 0, 0)
            End Sub

            Public Sub New(idAluno As Integer, idAno As Integer, ano As String, idTurma As Integer, turma As String, idAnoAluno As Integer, anoAluno As String, nivelEnsino As String, idEscola As Integer, aplicacao As MilaLia.Core.Shared.AppItem, idMatricula As Integer, idEncarregadoEducacao As Integer)
                Me.IdAluno = idAluno
                Me.IdAnoAluno = idAnoAluno
                Me.AnoAluno = anoAluno
                Me.NivelEnsino = nivelEnsino
                Me.IdEscola = idEscola
                Me.IdMatricula = idMatricula
                Me.Aplicacao = aplicacao
                Me.IdAno = idAno
                Me.Ano = ano
                Me.IdTurma = idTurma
                Me.Turma = turma
                Me.IdEncarregadoEducacao = idEncarregadoEducacao
            End Sub

            ''' <summary>
            ''' Joins Ano and Turma with the separator, e.g. Ano "7º" and Turma "B" give "7º B". An
            ''' empty Ano still leaves the separator in front, giving " B".
            ''' </summary>
            Public Function GetNomeTurmaComAno(Optional separator As String = " ") As String
                Return String.Join(separator, {Me.Ano, Me.Turma})
            End Function

        End Class

        ''' <summary>
        ''' Passes all flags as False, so recurrent and EFA rows are never read here, but
        ''' professional rows still are when that subsystem exists. With one id the dictionary holds
        ''' at most one entry, so First is that student.
        ''' </summary>
        Public Shared Function GetTurmaAluno(idAluno As Integer, anoLetivo As Integer) As TurmaAluno
            Dim turmas = AlunoTurmaService.GetTurmasAlunos({idAluno}.ToList(), anoLetivo, False, False, False)
            If Not turmas.Any() Then
                Return New TurmaAluno(idAluno)
            End If

            Return turmas.First.Value
        End Function

        ''' <summary>
        ''' Returns a dictionary keyed by student id. Null or empty input returns an empty
        ''' dictionary without touching the database.
        ''' </summary>
        Public Shared Function GetTurmasAlunos(idsAlunos As IEnumerable(Of Integer), anoLetivo As Integer, Optional apenasMatriculados As Boolean = False, Optional incluirRecorrente As Boolean = False, Optional incluirEFA As Boolean = False) As Dictionary(Of Integer, TurmaAluno)
            Dim result As New Dictionary(Of Integer, TurmaAluno)()

            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then
                Return result
            End If

            ' Collects rows from every track and every batch. The shared aliases (FK_Aluno,
            ' FK_Ano, FK_Nivel, PK_Matricula, DataMatricula, FK_EncEdu, PK_Turma, Designacao,
            ' FK_Escola, Aplicacao) let Merge line the sources up as one set of columns.
            Dim table = New DataTable

            ' Each batch returned here is queried separately, and every query below puts only the
            ' current batch l in its IN clause.
            Dim lists = New UtilService().GetSplittedList(idsAlunos, 2000)

            For Each l In lists
                ' In the basic track FK_Ano is the class's year and FK_Nivel is the year stored on
                ' the enrollment itself; these later become IdAno and IdAnoAluno. The constant
                ' Aplicacao column tags these rows for the branch choice further down.
                Dim qEB As SubSonic.SqlQuery = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " FK_Aluno", InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel + " FK_Nivel", InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula + " PK_Matricula", InovarDal.DALENSINOBASICO.Matricula.Columns.DataMatricula + " DataMatricula", InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao + " FK_EncEdu", InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma + " PK_Turma", InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano + " FK_Ano", InovarDal.DALENSINOBASICO.Turma.Columns.Designacao + " Designacao", InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola + " FK_Escola", " 2 as Aplicacao")
                qEB = qEB.From(InovarDal.DALENSINOBASICO.Matricula.Schema)
                qEB = qEB.InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn)
                qEB = qEB.Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(l)
                qEB = qEB.And(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)

                If apenasMatriculados Then
                    ' Only when apenasMatriculados is set, enrollments whose situation is one of
                    ' these codes are dropped.
                    qEB = qEB.And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(2, 3, 10, 11)
                End If

                Dim dtEB = qEB.ExecuteDataSet().Tables(0)

                table.Merge(dtEB)

                ' This track is not controlled by a flag: it runs whenever the subsystem reports
                ' it, including for GetTurmaAluno.
                If SubSistema.TemProfissional(False) Then
                    ' Every column is grouped except DataMatricula, which takes Max. This
                    ' collapses the several enrollment lines an enrollment has through different
                    ' offered shifts into one row. FK_Nivel reuses the class's Fk_Ano, so for this
                    ' track IdAnoAluno always equals IdAno.
                    Dim qEP As SubSonic.SqlQuery = BriteRix.DAL.DB.Select(BriteRix.DAL.Matricula.Fk_AlunoColumn.Group("FK_Aluno") _
                                                                  , BriteRix.DAL.Turma.Fk_AnoColumn.Group("FK_Ano") _
                                                                  , BriteRix.DAL.Turma.Fk_AnoColumn.Group("FK_Nivel") _
                                                                  , BriteRix.DAL.Matricula.Pk_MatriculaColumn.Group("PK_Matricula") _
                                                                  , BriteRix.DAL.Matricula.DataMatriculaColumn.Max("DataMatricula") _
                                                                  , BriteRix.DAL.Matricula.EncarregadoEducacaoColumn.Group("FK_EncEdu") _
                                                                  , BriteRix.DAL.Turma.Pk_TurmaColumn.Group("PK_Turma") _
                                                                  , BriteRix.DAL.Turma.DesignacaoColumn.Group("Designacao") _
                                                                  , BriteRix.DAL.Turma.Fk_EscolaAgrupamentoColumn.Group("FK_Escola") _
                                                                  , New SubSonic.Aggregate(CInt(MilaLia.Core.Shared.AppItem.EnsinoProfissional).ToString(), "Aplicacao", SubSonic.AggregateFunction.Max) _
                                                                  )
                    ' The join path runs from shift offering to curricular offering, then to
                    ' enrollment line, enrollment and class. Only students with at least one
                    ' enrollment line in a class of this school year appear.
                    qEP = qEP.From(BriteRix.DAL.OfertaTurno.Schema)
                    qEP = qEP.InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn)
                    qEP = qEP.InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn)
                    qEP = qEP.InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn)
                    qEP = qEP.InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn)
                    qEP = qEP.Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
                    qEP = qEP.And(BriteRix.DAL.Matricula.Columns.Fk_Aluno).In(l)

                    If apenasMatriculados Then
                        ' Uses this track's own situation codes, read from the enrollment line
                        ' rather than the enrollment.
                        qEP = qEP.And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(2, 3, 5, 7)
                    End If

                    Dim dtEP = qEP.ExecuteDataSet().Tables(0)

                    table.Merge(dtEP)
                End If

                If incluirRecorrente AndAlso SubSistema.TemRecorrente Then
                    ' Same grouping as the professional query. FK_Escola is a constant 1 here
                    ' instead of a column.
                    Dim qR As SubSonic.SqlQuery = InovarRecorrenteDAL.DAL.DB.Select(InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.Group("FK_Aluno") _
                                                               , InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.Group("FK_Ano") _
                                                               , InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.Group("FK_Nivel") _
                                                               , InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn.Group("PK_Matricula") _
                                                               , InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.Max("DataMatricula") _
                                                               , InovarRecorrenteDAL.DAL.Matricula.EncarregadoEducacaoColumn.Group("FK_EncEdu") _
                                                               , InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.Group("PK_Turma") _
                                                               , InovarRecorrenteDAL.DAL.Turma.DesignacaoColumn.Group("Designacao") _
                                                               , New SubSonic.Aggregate("1", "FK_Escola", SubSonic.AggregateFunction.Max) _
                                                               , New SubSonic.Aggregate(CInt(MilaLia.Core.Shared.AppItem.EnsinoRecorrente).ToString(), "Aplicacao", SubSonic.AggregateFunction.Max) _
                                                               )
                    qR = qR.From(InovarRecorrenteDAL.DAL.OfertaTurno.Schema)
                    qR = qR.InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn)
                    qR = qR.InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn)
                    qR = qR.InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn)
                    qR = qR.InnerJoin(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn)
                    qR = qR.Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
                    qR = qR.And(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).In(l)
                    ' Unlike the other tracks, this filter on situation 6 or 7 applies every time,
                    ' whatever apenasMatriculados says.
                    qR = qR.And(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(6, 7)

                    Dim dtR = qR.ExecuteDataSet().Tables(0)

                    table.Merge(dtR)
                End If

                If incluirEFA AndAlso SubSistema.TemEfa() Then
                    ' The placeholder 9999 fills FK_Ano and FK_Nivel because this track has no
                    ' curricular year. The EFA branch below never looks it up. The ids are
                    ' integers, so they go into the SQL text as a comma list. This track has no
                    ' school-year column, so a class counts when its dates overlap the year's.
                    Dim anoEfa As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLetivo)
                    Dim sqlEfa As String = $"select m.IdAluno FK_Aluno, 9999 FK_Ano, 9999 FK_Nivel, m.Id PK_Matricula, m.DataMatricula DataMatricula, 
m.IdEncarregadoEduc FK_EncEdu, t.Id PK_Turma, t.Designacao Designacao, t.IdEscola FK_Escola, 8 Aplicacao
from EFA_Matricula m
join EFA_Turma t on m.IdTurma = t.Id
where m.IdAluno in ({l.ToCsv()}) and t.Fim >= @dataIni and t.Inicio <= @dataFim"

                    ' The year's bounds run from P1DataInicio to P3DataFim of the AnoLectivo
                    ' loaded above. Times are cut off with .Date, so the overlap test works on
                    ' whole days.
                    Dim dtEFA = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EFA, sqlEfa, MilaLia.Core.SQL.Parameter("dataIni", anoEfa.P1DataInicio.Date), MilaLia.Core.SQL.Parameter("dataFim", anoEfa.P3DataFim.Date))
                    table.Merge(dtEFA)
                End If
            Next

            ' No rows from any track means an empty dictionary, and no name lookup is done.
            If table.Rows.Count() = 0 Then
                Return result
            End If

            '-- Obter todos os AnosEscolares
            Dim idsAnosEscolares As New List(Of Integer)

            ' Gathers distinct ids from both FK_Ano and FK_Nivel so one lookup can name both the
            ' class year and the student year. Missing values add 0, and EFA rows add their
            ' placeholder.
            For Each row As DataRow In table.Rows
                Dim idAno = row.Try("FK_Ano", 0)
                Dim idNivelEnsino = row.Try(Of Integer)("Fk_Nivel", 0)

                If Not idsAnosEscolares.Contains(idAno) Then
                    idsAnosEscolares.Add(idAno)
                End If

                If Not idsAnosEscolares.Contains(idNivelEnsino) Then
                    idsAnosEscolares.Add(idNivelEnsino)
                End If
            Next

            ' Maps each year id to its school-year entry. The branches below read names from this
            ' map.
            Dim anosEscolares = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(idsAnosEscolares)

            ' Groups merged rows by student, so a student with rows in several tracks or several
            ' enrollments gets one group.
            For Each grupo In From row In table Group By idAluno = row.Try(Of Integer)(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0) Into Group
                ' The latest enrollment date wins, and rows without a date sort last as
                ' Date.MinValue. For example, a basic row enrolled earlier and a professional row
                ' enrolled later give the professional class. OrderByDescending is stable, so on
                ' equal dates the row merged first wins: basic, then professional, recurrent and
                ' EFA within a batch.
                Dim row = grupo.Group.OrderByDescending(Function(r) r.Try(Of Date)(InovarDal.DALENSINOBASICO.Matricula.Columns.DataMatricula, Date.MinValue)).First
                Dim idAno = row.Try(Of Integer)("FK_Ano", 0)
                Dim idAnoAluno = row.Try(Of Integer)("Fk_Nivel", 0)
                Dim idAluno2 = row.Try(Of Integer)("FK_Aluno", 0)

                ' The track tag picks how names are built. A row without it is treated as
                ' EnsinoBasico.
                Dim aplicacao = row.Try(Of MilaLia.Core.Shared.AppItem)("Aplicacao", MilaLia.Core.Shared.AppItem.EnsinoBasico)

                Dim anoTurma = ""
                Dim nomeAno = ""
                Dim anoAluno = ""
                If aplicacao = MilaLia.Core.Shared.AppItem.EnsinoProfissional Then
                    ' The professional name comes from the curricular-year description, and the
                    ' student's year is copied from it because FK_Nivel equals FK_Ano for this
                    ' track.
                    anoTurma = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(idAno, False)
                    anoAluno = anoTurma
                    nomeAno = "Ensino Profissional"
                ElseIf aplicacao = MilaLia.Core.Shared.AppItem.EnsinoRecorrente Then
                    ' Reads the map entry for idAno directly, with no ContainsKey check as in the
                    ' basic branch.
                    anoTurma = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idAno, anoLetivo, anosEscolares(idAno))
                    anoAluno = anoTurma
                    nomeAno = "Ensino Recorrente"
                ElseIf aplicacao = MilaLia.Core.Shared.AppItem.EFA Then
                    anoTurma = "EFA"
                    anoAluno = "EFA"
                    nomeAno = "EFA"
                Else
                    ' Basic rows get names only for ids present in the map; otherwise Ano,
                    ' AnoAluno and NivelEnsino stay empty strings.
                    If anosEscolares.ContainsKey(idAno) Then
                        anoTurma = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idAno, anoLetivo, anosEscolares(idAno))
                        nomeAno = anosEscolares(idAno).NomeExtensoParaTurma
                    End If
                    If anosEscolares.ContainsKey(idAnoAluno) Then
                        anoAluno = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(anosEscolares(idAnoAluno))
                    End If
                End If

                ' nomeAno goes into the NivelEnsino property, and the short class-year name goes
                ' into Ano. Assigning by key means each student id holds exactly the one chosen
                ' row.
                result(idAluno2) = New TurmaAluno(idAluno2, idAno, anoTurma, row.Try(Of Integer)("Pk_Turma", 0), row.Try("Designacao"), idAnoAluno, anoAluno, nomeAno, row.Try(Of Integer)("Fk_Escola", 0), aplicacao, row.Try(Of Integer)("PK_Matricula", 0), row.Try(Of Integer)("FK_EncEdu", 0))
            Next

            Return result
        End Function
    End Class
End Namespace
