Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' Stores a student's enrolment in the class, as EnsinoSecundario's GravaMatriculaAlunosSecundario
    ''' does for secondary: the student's enrolment in that class (a new one when there is none)
    ''' takes the line's order number (kept when manterNumeroOrdem and the enrolment exists), year,
    ''' situation and its date, enrolment date, guardian, flags and MISI id, the ASE and family
    ''' allowance steps with alteraAbonoEASE, and with matriculaNasDisciplinas a line in the first
    ''' shift of each offer of the class it has no line in yet. Returns the enrolment's id.
    ''' </summary>
    Public Function GravaMatriculaAlunos(pkTurma As Integer, aluno As DTOAlunosTurma, manterNumeroOrdem As Boolean, matriculaNasDisciplinas As Boolean,
                                         user As String, ip As String, alteraAbonoEASE As Boolean) As Integer
        ' The audit value built from the user and the ip is used for both the enrolment save and
        ' the batch save of its lines.
        Dim bd = BriteRix.DAL.UtilService.BuildBy(user, ip, 50)
        ' At most one enrolment is looked up per student and class. When none is found, a new
        ' Matricula is filled instead and nova records that it is being created here.
        Dim existente = DB.Select().From(Matricula.Schema).
            Where(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.FK_Aluno).
            And(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of Matricula)()
        Dim m = If(existente, New Matricula())
        Dim nova = m.IsNew

        m.Fk_Aluno = aluno.FK_Aluno
        m.Fk_Turma = pkTurma
        ' An existing enrolment keeps its order number only when manterNumeroOrdem is set. A new
        ' one always takes the line's number.
        If nova OrElse Not manterNumeroOrdem Then m.NumeroOrdemTurma = aluno.NumeroOrdemTurma
        ' A level of 0 falls back to the year in the class, so FK_Nivel 0 with FK_AnoNaTurma 7
        ' stores 7.
        m.Fk_Nivel = If(aluno.FK_Nivel <> 0, aluno.FK_Nivel, aluno.FK_AnoNaTurma)
        m.Fk_AnoNaTurma = aluno.FK_AnoNaTurma
        m.Fk_SituacaoDaMatricula = If(aluno.FK_SituacaoMatricula <> 0, aluno.FK_SituacaoMatricula, SituacaoMatricula.Matriculado)
        ' A DataSituacao that is not a date clears the stored situation date rather than keeping
        ' the old one.
        If IsDate(aluno.DataSituacao) Then
            m.DataSituacaoDaMatricula = CDate(aluno.DataSituacao)
        Else
            m.DataSituacaoDaMatriculaHasValue = False
        End If
        ' Only the date part is kept. A missing or invalid enrolment date becomes today.
        m.DataMatricula = If(IsDate(aluno.DataMatricula), CDate(aluno.DataMatricula).Date, Today)
        ' A guardian key of 0 leaves the enrolment's current guardian unchanged.
        If aluno.PK_EncEdc <> 0 Then m.Fk_EncarregadoEducacao = aluno.PK_EncEdc
        m.RepresentanteDosPais = aluno.RepresentanteDosPais
        m.AlunoComNEE = aluno.NEE
        m.AlunoPIEF = aluno.PIEF
        m.CurriculoAlternativo = aluno.CurriculoAlternativo
        m.AdmitidoExameCasosEspeciais = aluno.AdmitidoExameCasosEspeciais
        m.Cei = aluno.CEI
        m.ExportaAlunoMISI = aluno.ExportaAlunoMISI
        If aluno.TemComputador.HasValue Then m.TemComputador = aluno.TemComputador.Value
        If aluno.TemInternet.HasValue Then m.TemInternet = aluno.TemInternet.Value
        Dim idMisi As Integer
        ' The MISI id is written only when it parses to a non-zero integer, so "0", empty or
        ' non-numeric text keeps the stored id.
        If Integer.TryParse(If(aluno.IDMatriculaMISI, ""), idMisi) AndAlso idMisi <> 0 Then m.IDMatriculaMISI = idMisi
        If Not String.IsNullOrEmpty(aluno.Observ) Then m.Observacoes = aluno.Observ
        ' With alteraAbonoEASE, a missing ASE step is stored as empty text, but a family allowance
        ' that does not parse leaves the old step.
        If alteraAbonoEASE Then
            m.EscalaoAse = If(aluno.Ase, "")
            Dim abono As Integer
            If Integer.TryParse(If(aluno.Abono, ""), abono) Then m.EscalaoAbonoFamilia = abono
        End If
        ' The assessment exemption is reset only on creation, so an existing enrolment keeps its
        ' setting.
        If nova Then
            m.NaoSujeitoAvaliacao = False
            m.Fk_MotivoNaoSujeitoAvaliacao = 0
        End If
        ' The enrolment is saved before its lines are built, because a new one only has a
        ' Pk_Matricula after this save.
        m.Save(bd)

        If matriculaNasDisciplinas Then
            Dim ofertas = DB.Select(OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " Pk_OfertaTurno", OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " Fk_OfertaCurricular",
                                    OfertaTurno.NumeroColumn.QualifiedName & " Numero").
                From(OfertaTurno.Schema).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            ' These are the curricular offers in which the enrolment already has a line. Offers
            ' listed here are skipped, so repeated calls add no duplicates.
            Dim jaTem = DB.Select(OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " Fk_OfertaCurricular").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(m.Pk_Matricula).
                ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_OfertaCurricular").ToList()
            Dim linhas As New LinhaMatriculaCollection
            For Each porOferta In ofertas.GroupBy(Function(r) r.Try("Fk_OfertaCurricular", 0))
                If jaTem.Contains(porOferta.Key) Then Continue For
                ' The shift with the lowest Numero is chosen, so shifts numbered 2 and 1 give
                ' shift 1.
                Dim turno = porOferta.OrderBy(Function(r) r.Try("Numero", 0)).First()
                ' Each new line copies the enrolment's situation and the student's TransitaAno.
                Dim l As New LinhaMatricula With {.Fk_Matricula = m.Pk_Matricula, .Fk_OfertaTurno = turno.Try("Pk_OfertaTurno", 0),
                                                  .Fk_SituacaoMatricula = m.Fk_SituacaoDaMatricula, .TransitaAno = aluno.TransitaAno}
                If m.DataSituacaoDaMatriculaHasValue Then l.DataSituacao = m.DataSituacaoDaMatricula
                linhas.Add(l)
            Next
            ' All new lines are stored in one batch. With no missing offers, the collection is
            ' empty.
            linhas.BatchSave(bd)
        End If
        Return m.Pk_Matricula
    End Function

    ''' <summary>Stores the enrolments of the students in the class, with their lines (GravaMatriculaAlunos).</summary>
    Public Sub GravaListaMatriculaAlunos(pkTurma As Integer, alunos As List(Of DTOAlunosTurma), user As String, ip As String)
        For Each aluno In alunos
            ' In the bulk path, order numbers are always replaced, lines are always added, and the
            ' ASE and allowance steps are left untouched.
            GravaMatriculaAlunos(pkTurma, aluno, False, True, user, ip, False)
        Next
    End Sub

End Class

End Namespace
