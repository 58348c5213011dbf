' Gathers per-class (turma) enrolment data for several screens and writes discipline situations
' back. The reading methods query enrolments of one class, look up student identities and
' guardians by id through UtilService dictionaries, and build DTOs. When a lookup misses, they
' fall back to a new empty entity. GravaSituacoesDisciplinas takes line keys and situation codes
' like the ones DaListaSituacoesDisciplinasBasico returns, saves each LinhaMatricula, and then
' passes the saved key to MatriculaService. The methods share no state; each one creates its own
' service instances.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports InovarDal.DALIDENT
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.EnsinoBasico.Vocacional
Imports System.ServiceModel
Imports TalroZo.EnsinoBasico.Assiduidades.DTO.Pautas
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout
    ''' <summary>
    ''' Builds one entry per enrolment, each holding an entry for every discipline offered to the
    ''' class in shift 1. A discipline with no matching enrolment line still appears, with line key
    ''' 0, situation 0 and an empty date.
    ''' </summary>
    Public Function DaListaSituacoesDisciplinasBasico(pkTurma As Integer, usaProcesso As Boolean, incluiSecundario As Boolean) As List(Of DTOAlunoParaSituacaoDisciplina)
        Dim lListaAlunos As New List(Of DTOAlunoParaSituacaoDisciplina)

        Dim uService As New TalroZo.GLOBAL_.UtilService
        ' The class key goes in as parameter @pkTurma. Unless incluiSecundario is set, enrolments
        ' whose Fk_AnoNaTurma is 14, 15 or 16 are left out.
        Dim sqlWhere As String = " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma "
        If Not incluiSecundario Then
            sqlWhere &= " AND " & Matricula.Columns.Fk_AnoNaTurma & " NOT IN (14, 15, 16)"
        End If
        ' Returns one row per enrolment line. Because the joins are left joins, an enrolment with
        ' no lines still yields one row with null line columns, so all its disciplines come out
        ' empty.
        Dim alunos = SQL.Q(Basico, DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                        Matricula.Columns.Pk_Matricula & " Pk_Matricula",
                                        Matricula.Columns.NumeroOrdemTurma & " OrdemTurma",
                                        MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                        LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula",
                                        LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                       LinhaMatricula.Columns.DataSituacao & " DataSituacao",
                                       OfertaTurno.Columns.Numero & " NumeroTurno") _
                         .From(Matricula.Schema) _
                         .LeftOuterJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                         .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                         .LeftOuterJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .LeftOuterJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement() & sqlWhere, Parameter(Of Integer)("pkTurma", pkTurma))
        ' Dictionary of student identities keyed by student id, built from the distinct Fk_Aluno
        ' values of the rows.
        Dim idents = UtilService.DaIdentAlunos(alunos.Distinct("Fk_Aluno"))

        ' Discipline columns for the class, restricted to shift number 1 so each discipline and
        ' option group pair is listed once. Ordering by MatrizCurricular.Ordem fixes the order of
        ' every student's discipline list.
        Dim disciplinas = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                            Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                            Disciplina.Columns.NomeReduzido & " NomeReduzido",
                                                OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                    MatrizCurricular.Columns.Ordem) _
                               .From(OfertaCurricular.Schema) _
                               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                               .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                               .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                .And(OfertaTurno.Columns.Numero).IsEqualTo(1) _
                               .OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        ' The loop variable holds the enrolment key (Pk_Matricula). It is passed to each DTO as
        ' the enrolment reference.
        For Each nOrdem In alunos.Distinct("Pk_Matricula")
            Dim disciplinasAluno As New List(Of DTODisciplinaParaSituacaoDisciplina)
            ' DataTable.Select picks this enrolment's rows. The key came from the same table, so
            ' the set always has at least one row and First() finds one.
            Dim turnoDisciplinas As DataRow() = alunos.Select("Pk_Matricula = " & nOrdem)
            ' A student missing from the dictionary becomes a new empty IdentAluno, so name and
            ' numbers take its default values.
            Dim aluno = idents.Try(turnoDisciplinas.First().Try("Fk_Aluno", 0), New IdentAluno)


            For Each d As DataRow In disciplinas.Rows
                Dim pkDisciplina As Integer = d.Try("Pk_Disciplina", 0)
                Dim nomeExtenso As String = d.Try("NomeExtenso")
                Dim nomeReduzido As String = d.Try("NomeReduzido")
                Dim pkOfertaTurno As Integer = d.Try("Pk_OfertaTurno", 0)
                Dim fkGrupoOpcao As Integer = d.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim grupoOpcao As String = ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcao, False)
                ' Matches on both discipline and option group, so the same discipline in two
                ' groups stays separate. The matched line may be in any shift, and its shift
                ' number is reported through NumeroTurno.
                Dim pD = turnoDisciplinas.FirstOrDefault(Function(t) t.Try("Fk_Disciplina", 0) = pkDisciplina AndAlso t.Try("Fk_GrupoOpcaoDisciplinar", 0) = fkGrupoOpcao)
                Dim pkLinhaMatricula As Integer = 0
                Dim situacao As Integer = 0
                Dim dataSituacao As String = ""
                Dim numeroTurno As Integer = 0

                If pD IsNot Nothing Then
                    numeroTurno = pD.Try("NumeroTurno", 0)
                    pkLinhaMatricula = pD.Try("Pk_LinhaMatricula", 0)
                    situacao = pD.Try("Fk_SituacaoMatricula", 0)
                    ' A null date falls back to the 1900 default. The text is filled only when
                    ' uService.EData accepts the value; otherwise it stays empty.
                    Dim dataSit As Date = pD.Try("DataSituacao", #1/1/1900#)
                    If uService.EData(dataSit) Then
                        dataSituacao = dataSit.To_ddmmyyyy_ZeroPadded()
                    End If
                End If
                disciplinasAluno.Add(New DTODisciplinaParaSituacaoDisciplina(pkDisciplina, nomeExtenso & grupoOpcao, pkLinhaMatricula, situacao, dataSituacao, pkOfertaTurno, nOrdem, fkGrupoOpcao, nomeReduzido & grupoOpcao) With {.NumeroTurno = numeroTurno})
            Next
            ' usaProcesso chooses the number shown for the student: the process number from the
            ' identity, or the class order number from the enrolment row.
            lListaAlunos.Add(New DTOAlunoParaSituacaoDisciplina(If(usaProcesso, aluno.NumeroProcesso, turnoDisciplinas.First.Try("OrdemTurma", 0)), aluno.Nome, aluno.Pk_IdentAluno, disciplinasAluno, nOrdem))
        Next
        Return lListaAlunos
    End Function

    ''' <summary>
    ''' Saves each DTO's situation and date to its enrolment line. It creates the line when its key
    ''' loads no record. Note that it changes FK_Situacao on the caller's DTOs.
    ''' </summary>
    Public Sub GravaSituacoesDisciplinas(alunos As List(Of DTOLinhaMatriculaParaSituacaoDisciplina), user As String, ip As String)
        ' Situations 1 and 5 are kept as sent. Any other code is replaced according to whether a
        ' date was given.
        Dim situacoesDatasObrigatorias() As Integer = {1, 5}
        Dim uService As New GLOBAL_.UtilService
        Dim mService As New TalroZo.EnsinoBasico.Vocacional.MatriculaService()
        Dim log As New LogService(user, ip)
        ' Enrolment keys are processed in groups from GetSplittedList with size 2000, which keeps
        ' each IN list bounded.
        For Each lstData In uService.GetSplittedList(alunos.Select(Function(x) x.FK_Matricula).Distinct(), 2000)
            ' Existing lines of these enrolments whose TransitaAno is non-zero. A new line
            ' inherits TransitaAno = True when its enrolment has at least one of these.
            Dim lstLinhas = DB.Select.From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Fk_Matricula).In(lstData).And(LinhaMatricula.Columns.TransitaAno).IsNotEqualTo(0).ExecuteAsCollection(Of LinhaMatriculaCollection)
            For Each al In alunos.Where(Function(x) lstData.Contains(x.FK_Matricula))
                ' Loads the line by key. With key 0 or an unknown key, IsNew is true and the offer
                ' and enrolment are taken from the DTO.
                Dim dbo As New LinhaMatricula(al.PK_LinhaMatricula)
                ' Registers the line with the log under the fixed identifier before any field is
                ' changed.
                log.SetLog(Of LinhaMatricula)("51C9B061-5B5C-44D1-B4D3-2C3E374758E7", dbo)
                If dbo.IsNew Then
                    dbo.Fk_OfertaTurno = al.FK_OfertaTurno
                    dbo.Fk_Matricula = al.FK_Matricula
                    dbo.TransitaAno = lstLinhas.Where(Function(x) x.Fk_Matricula = al.FK_Matricula).Count > 0
                End If

                ' Example: situation 3 with a parseable date is saved as 5 with that date.
                ' Situation 3 with an unparseable or empty date is saved as 1, with the date
                ' cleared.
                If IsDate(al.DataSituacao) Then
                    dbo.DataSituacao = CDate(al.DataSituacao).Date
                    If Not situacoesDatasObrigatorias.Contains(al.FK_Situacao) Then
                        al.FK_Situacao = 5
                    End If
                Else
                    dbo.DataSituacaoHasValue = False
                    If Not situacoesDatasObrigatorias.Contains(al.FK_Situacao) Then
                        al.FK_Situacao = 1
                    End If
                End If
                dbo.Fk_SituacaoMatricula = al.FK_Situacao
                ' Saving comes before the MatriculaService call because a new line has no
                ' Pk_LinhaMatricula until it is saved.
                dbo.Save(UtilService.BuildBySubSonic(user, ip, 50))
                mService.GravarSituacaoDataSituacaoDaLinhaMatricula(dbo.Pk_LinhaMatricula, user, ip)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the e-mail contact list for the class. Inner joins keep only enrolments with at least
    ''' one line on an offer of this class, and DISTINCT folds their several lines into one row.
    ''' </summary>
    Public Function DaListaAlunosTurmaParaEmail(pkTurma As Integer, data As Date) As List(Of DTOAlunoTurmaParaEmail)
        Dim listaAlunos As New List(Of DTOAlunoTurmaParaEmail)
         Dim sqlQuery As String = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " Pk_Matricula",
                                         Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                            Matricula.Columns.NumeroOrdemTurma,
                                              Matricula.Columns.Fk_EncarregadoEducacao,
                                              Matricula.Columns.Fk_SituacaoDaMatricula,
                                              Matricula.Columns.DataSituacaoDaMatricula) _
                                              .From(Matricula.Schema) _
                                              .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                              .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement &
                                              " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " &
                                              " ORDER BY " & Matricula.Columns.NumeroOrdemTurma
         Dim uService As New GLOBAL_.UtilService
         Dim alunos = SQL.Q(Basico, sqlQuery, Parameter(Of Integer)("pkTurma", pkTurma))
         ' Guardians and identities are looked up once from distinct keys rather than per row.
         Dim hashEncEdc = UtilService.HashEncEdc(alunos.Distinct(Matricula.Columns.Fk_EncarregadoEducacao).ToList)
         Dim hashAluno = UtilService.DaIdentAlunos(alunos.Distinct("Fk_Aluno"))
         Dim situacoesMatriculado As Integer() = New UtilService().GetSituacoesMatriculadoComEF
         ' Loads the configuration row whose Fk_Escola is 1. Its VerificaRF flag drives the status
         ' text below.
         Dim cfg As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
         For Each row As DataRow In alunos.Rows
             Dim aluno = hashAluno.Try(row.Try("Fk_Aluno", 0), New IdentAluno)
             Dim ee = hashEncEdc.Try(row.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0), New EncarregadoEducacao)
             Dim sitMatricula As Integer = row.Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0)
             Dim dataSitMatricula As Date = row.Try(Matricula.Columns.DataSituacaoDaMatricula, #1/1/1900#)
             ' An enrolment is skipped only when its situation is outside the matriculated set and
             ' its situation date is before data. A null date becomes 1900, so a non-matriculated
             ' enrolment with no date is always skipped.
             If Not sitMatricula.IsIn(situacoesMatriculado) AndAlso dataSitMatricula < data Then Continue For
             ' Age stays 0 when there is no birth date; otherwise it is computed at the current
             ' time.
             Dim idade = 0
             If aluno.NascimentoHasValue Then
                 idade = uService.CalculaIdade(aluno.Nascimento, Now)
             End If
             Dim estado As String = ""
             ' Situation 4 gets "RF " when VerificaRF is on and age is under 18, otherwise "EF ",
             ' followed by the situation date. With VerificaRF on, a student with no birth date
             ' has age 0 and so gets "RF ".
             If sitMatricula = 4 Then
                 estado = If(cfg.VerificaRF AndAlso idade < 18, "RF ", "EF ") & dataSitMatricula.To_ddmmyyyy_ZeroPadded()
             End If
             listaAlunos.Add(New DTOAlunoTurmaParaEmail(
                             row.Try(Matricula.Columns.NumeroOrdemTurma, 0),
                             row.Try("Fk_Aluno", 0),
                             aluno.Nome,
                             aluno.NumeroProcesso,
                             idade,
                             row.Try("Pk_Matricula", 0),
                             aluno.Email,
                             ee.Nome,
                             ee.Email,
                             pkTurma,
                             aluno.EmailInstitucional,
                             ee.EmailInstitucional, estado)
                 )
         Next
         ' The final order comes from ComparadorDTOAlunosTurmaEmail, not from the query's ORDER
         ' BY.
         listaAlunos.Sort(New ComparadorDTOAlunosTurmaEmail)
         Return listaAlunos
     End Function

    ''' <summary>
    ''' Builds the SMS contact list from enrolments whose Matricula.Fk_Turma is the class, with no
    ''' join to lines.
    ''' </summary>
    Public Function DaListaAlunosTurmaParaSMS(pkTurma As Integer) As List(Of DTOAlunoTurmaParaSMS)
        Dim listaAlunos As New List(Of DTOAlunoTurmaParaSMS)
        Dim matriculas = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load()
        Dim hashEncEdc = UtilService.HashEncEdc(matriculas.Select(Function(x) x.Fk_EncarregadoEducacao).ToList)
        Dim hashAluno = UtilService.DaIdentAlunos(matriculas.Select(Function(x) x.Fk_Aluno).ToList)
        Dim uService As New GLOBAL_.UtilService
        Dim situacoesMatriculado As Integer() = New UtilService().GetSituacoesMatriculado()
        For Each row In matriculas
            ' Unlike the e-mail list, a non-matriculated enrolment with no situation date is kept.
            ' Only one whose date is before today is skipped.
            If Not situacoesMatriculado.Contains(row.Fk_SituacaoDaMatricula) AndAlso row.DataSituacaoDaMatriculaHasValue = True AndAlso row.DataSituacaoDaMatricula.Date < Now.Date Then Continue For
            Dim aluno = hashAluno.Try(row.Fk_Aluno, New IdentAluno)
            Dim ee = hashEncEdc.Try(row.Fk_EncarregadoEducacao, New EncarregadoEducacao)
            ' An identity that was not found (a new default) is dropped. So is any student for
            ' whom neither the student nor the guardian has a mobile number.
            If aluno.IsNew OrElse (aluno.Telemovel.NullOrEmpty AndAlso ee.Telemovel.NullOrEmpty) Then Continue For
            Dim idade = 0
            If aluno.NascimentoHasValue Then
                idade = uService.CalculaIdade(aluno.Nascimento, Now)
            End If
            listaAlunos.Add(New DTOAlunoTurmaParaSMS(
                            row.NumeroOrdemTurma,
                             row.Fk_Aluno,
                             aluno.Nome,
                             aluno.NumeroProcesso,
                             idade,
                             row.Pk_Matricula,
                             aluno.Telemovel,
                             row.Fk_EncarregadoEducacao,
                             ee.Nome,
                             ee.Telemovel,
                             pkTurma)
                )
        Next
        listaAlunos.Sort(New ComparadorDTOAlunosTurmaSMS)
        Return listaAlunos
    End Function

    ''' <summary>
    ''' Returns the class's own lesson periods ordered by Tempo. Only when loadDefault is set and
    ''' the class has none does it return the defaults from AnoLectivoService.
    ''' </summary>
    Public Function DaTemposLectivosTurma(pkTurma As Integer, Optional loadDefault As Boolean = False) As List(Of DTOTempoLectivoTurma)
        Dim lista As List(Of DTOTempoLectivoTurma) = DB.Select.From(TempoLectivoTurma.Schema).Where(TempoLectivoTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).OrderAsc(TempoLectivoTurma.Columns.Tempo).ExecuteTypedList(Of DTOTempoLectivoTurma)
        If Not loadDefault Then Return lista
        If lista.Count > 0 Then
            Return lista
        End If
        Dim tempos As New List(Of DTOTempoLectivoTurma)
        'Ir buscar os tempos default
        Dim aLService As New AnoLectivoService
        For Each t In aLService.DaTemposLectivos(pkTurma)
            ' Default periods carry key 0 because they have no TempoLectivoTurma row.
            tempos.Add(New DTOTempoLectivoTurma(0, pkTurma, t.Tempo, t.HoraInicio, t.HoraTermo))
        Next
        Return tempos
    End Function

    ''' <summary>
    ''' Formats one period as "Tempo » HoraInicio - HoraTermo", using the first row found for the
    ''' key. It returns "" when the key matches no row.
    ''' </summary>
    Public Function DaDescricaoTempoLectivo(pkTempoLectivo As Integer) As String
        Dim listaT As List(Of DTOTempoLectivoTurma) = DB.Select().From(TempoLectivoTurma.Schema).Where(TempoLectivoTurma.Columns.Pk_TempoLectivoTurma).IsEqualTo(pkTempoLectivo).OrderAsc(TempoLectivoTurma.Columns.Tempo).ExecuteTypedList(Of DTOTempoLectivoTurma)
        If listaT.Count > 0 Then
            Return listaT(0).Tempo & " » " & listaT(0).HoraInicio & " - " & listaT(0).HoraTermo
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
