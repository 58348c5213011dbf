Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataStructRegular
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs

Namespace Semestres

''' <summary>
''' Planned and given lessons (PDAs) and absences of one moment of a class that is assessed by
''' configured moments (semesters). A line's teacher record for the moment (PrevistasDada, whose
''' Periodo holds the moment's id) gives its planned and given lessons; a line without one takes
''' the class's stored count for the moment (PrevistasSemestral). Where the class counts its
''' lessons by the summaries, the given lessons are its numbered summaries dated in the moment.
''' Absences are those dated in the moment, counted by type (TipoFaltaEnum).
''' </summary>
Public Class PDAService

    ''' <summary>
    ''' One entry per enrolment line of the student in the class; with total, a single entry that
    ''' adds them all up (PK_Disciplina 0). usaSumarios lets a class that counts by summaries take
    ''' its given lessons from them; comFaltas loads the absences.
    ''' </summary>
    Public Function DaPDAsEFaltasMatricula_Comum(pkMatricula As Integer, pkTurma As Integer, momento As OrganizacaoPeriodo, usaSumarios As Boolean, comFaltas As Boolean, total As Boolean) As List(Of DTOPDAFaltasAluno)
        Dim pdas = DaPDAs(pkTurma, pkMatricula, momento, usaSumarios, comFaltas)
        If total Then Return New List(Of DTOPDAFaltasAluno) From {Totaliza(pkMatricula, pdas)}
        Return pdas
    End Function

    ''' <summary>
    ''' Planned and given lessons of every enrolment line of the class in the moment, without
    ''' absences.
    ''' </summary>
    Public Function DaPDAsTurmaSemFaltas(pkTurma As Integer, momento As OrganizacaoPeriodo, usaSumarios As Boolean) As List(Of DTOPDAFaltasAluno)
        Return DaPDAs(pkTurma, 0, momento, usaSumarios, False)
    End Function

    ''' <summary>
    ''' The sum of a student's entries: lessons and every absence type.
    ''' </summary>
    Public Shared Function Totaliza(pkMatricula As Integer, pdas As IEnumerable(Of DTOPDAFaltasAluno)) As DTOPDAFaltasAluno
        Dim res As New DTOPDAFaltasAluno(pkMatricula, pdas.Sum(Function(x) x.AulasPrevistas), pdas.Sum(Function(x) x.AulasDadas),
                                         pdas.Sum(Function(x) x.FaltasJustificadas), pdas.Sum(Function(x) x.FaltasInjustificadas),
                                         pdas.Sum(Function(x) x.FaltasDisciplinares), 0, 0, 0, False)
        res.FaltasMaterial = pdas.Sum(Function(x) x.FaltasMaterial)
        res.FaltasTPC = pdas.Sum(Function(x) x.FaltasTPC)
        Return res
    End Function

    ''' <summary>
    ''' The entry of one line. Planned lessons: the teacher's record, else the class's count for
    ''' the moment. Given lessons: the summaries when counted (sumarios not Nothing), else the
    ''' teacher's record. faltas holds the line's absences by type.
    ''' </summary>
    Public Shared Function ConstroiPDA(pkMatricula As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, pkGrupo As Integer,
                                       registo As DALENSINOBASICO.PrevistasDada, previstasTurma As Integer, sumarios As Integer?,
                                       faltas As IDictionary(Of Integer, Integer)) As DTOPDAFaltasAluno
        Dim previstas As Integer = If(registo IsNot Nothing AndAlso registo.AulasPrevistasHasValue, registo.AulasPrevistas, previstasTurma)
        Dim dadas As Integer = If(sumarios.HasValue, sumarios.Value, If(registo Is Nothing, 0, registo.AulasDadas))
        Dim f = Function(t As TipoFaltaEnum) If(faltas Is Nothing, 0, faltas.Try(CInt(t), 0))

        Dim res As New DTOPDAFaltasAluno(pkMatricula, previstas, dadas, f(TipoFaltaEnum.FJ), f(TipoFaltaEnum.FI), f(TipoFaltaEnum.FD),
                                         pkDisciplina, pkOfertaTurno, pkGrupo, False)
        res.FaltasMaterial = f(TipoFaltaEnum.FM)
        res.FaltasTPC = f(TipoFaltaEnum.TPC)
        Return res
    End Function

    Private Function DaPDAs(pkTurma As Integer, pkMatricula As Integer, momento As OrganizacaoPeriodo, usaSumarios As Boolean, comFaltas As Boolean) As List(Of DTOPDAFaltasAluno)
        Dim res As New List(Of DTOPDAFaltasAluno)
        If momento Is Nothing Then Return res

        Dim q = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn,
                                          DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn,
                                          DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn).
            From(DALENSINOBASICO.LinhaMatricula.Schema).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma)
        If pkMatricula > 0 Then q = q.And(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(pkMatricula)
        Dim linhas = q.ExecuteDataSet().Tables(0)
        If linhas.Rows.Count = 0 Then Return res

        Dim idsLinhas = linhas.Distinct(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)
        Dim idsOfertas = linhas.Distinct(DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno)

        Dim registos = New DALENSINOBASICO.PrevistasDadaCollection().
            Where(DALENSINOBASICO.PrevistasDada.Columns.Fk_LinhaMatricula, SubSonic.Comparison.In, idsLinhas).
            Where(DALENSINOBASICO.PrevistasDada.Columns.Periodo, momento.Id).Load().
            GroupBy(Function(x) x.Fk_LinhaMatricula).ToDictionary(Function(g) g.Key, Function(g) g.First())
        Dim previstasTurma = DataAcessFactorys.PrevistasFactory.GetByDisciplinasAndMomento(idsOfertas, momento.Id).
            GroupBy(Function(x) x.IdOfertaTurno).ToDictionary(Function(g) g.Key, Function(g) g.First().Contagem)

        Dim sumarios As Dictionary(Of String, Integer) = Nothing
        If usaSumarios AndAlso ContaAulasPelosSumarios(pkTurma) Then
            sumarios = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.ProfessorSumario.Fk_OfertaTurnoColumn, "Fk_OfertaTurno"),
                                                 SubsonicExtensions.Group(DALENSINOBASICO.ProfessorSumario.Fk_DisciplinaColumn, "Fk_Disciplina"),
                                                 SubsonicExtensions.Count(DALENSINOBASICO.ProfessorSumario.Pk_ProfessorSumarioColumn, "NSumarios")).
                From(DALENSINOBASICO.ProfessorSumario.Schema).
                Where(DALENSINOBASICO.ProfessorSumario.Fk_TurmaColumn).IsEqualTo(pkTurma).
                And(DALENSINOBASICO.ProfessorSumario.Fk_OfertaTurnoColumn).In(idsOfertas).
                And(DALENSINOBASICO.ProfessorSumario.DataSumarioColumn).IsBetweenAnd(momento.Inicio.Date, momento.Fim.Date).
                AndExpression(DALENSINOBASICO.ProfessorSumario.SemNumeracaoColumn.QualifiedName).IsNull().
                Or(DALENSINOBASICO.ProfessorSumario.SemNumeracaoColumn).IsEqualTo(False).CloseExpression().
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) r.Try("Fk_OfertaTurno", 0) & "#" & r.Try("Fk_Disciplina", 0), Function(r) r.Try("NSumarios", 0))
        End If

        Dim faltas As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        If comFaltas Then
            Dim dtFaltas = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, "Fk_LinhaMatricula"),
                                                     SubsonicExtensions.Group(DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn, "Fk_TipoFalta"),
                                                     SubsonicExtensions.Count(DALENSINOBASICO.MatriculaFaltum.Pk_MatriculaFaltaColumn, "Faltas")).
                From(DALENSINOBASICO.MatriculaFaltum.Schema).
                Where(DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).In(idsLinhas).
                And(DALENSINOBASICO.MatriculaFaltum.DataFaltaColumn).IsBetweenAnd(momento.Inicio.Date, momento.Fim.Date).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dtFaltas.Rows
                Dim idLinha = r.Try("Fk_LinhaMatricula", 0)
                If Not faltas.ContainsKey(idLinha) Then faltas(idLinha) = New Dictionary(Of Integer, Integer)
                faltas(idLinha)(r.Try("Fk_TipoFalta", 0)) = r.Try("Faltas", 0)
            Next
        End If

        For Each r As DataRow In linhas.Rows
            Dim idLinha = r.Try(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
            Dim idOferta = r.Try(DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno, 0)
            Dim idDisciplina = r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim nSumarios As Integer? = Nothing
            If sumarios IsNot Nothing Then nSumarios = sumarios.Try(idOferta & "#" & idDisciplina, 0)

            res.Add(ConstroiPDA(r.Try(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula, 0), idDisciplina, idOferta,
                                r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                registos.Try(idLinha, Nothing), previstasTurma.Try(idOferta, 0), nSumarios, faltas.Try(idLinha, Nothing)))
        Next
        Return res
    End Function

    ''' <summary>
    ''' The school's setting (a missing one counts lessons by the summaries), replaced by the
    ''' class's own summary setting where it has one.
    ''' </summary>
    Private Function ContaAulasPelosSumarios(pkTurma As Integer) As Boolean
        Dim escola As Boolean? = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Configuracao.Columns.UsaSumarios).From(DALENSINOBASICO.Configuracao.Schema).ExecuteScalar(Of Boolean?)()
        Dim servico As New DadosExtraTurmaService
        Dim dadosExtra = servico.GetDadosExtraRaw(pkTurma)
        If servico.Exists(dadosExtra, IDadosExtraTurmaService.Key.SUMARIOS) Then
            Return servico.Get(Of ConfigTurmaSumario)(dadosExtra).CalculaAulasPelosSumarios
        End If
        Return If(escola, True)
    End Function

End Class

End Namespace
