' Builds per-subject evaluation DTOs for one enrollment and works out final scores from period
' grades and exam scores. GetDisciplinasIntercalar turns each row of the enrollment's subject
' table into a DTO tied to a fixed intermediate moment. It resolves situation abbreviations and
' descriptions through a dictionary built once per call. GetFinalScoreByLinhaMatricula picks one
' period grade with DaUltimaNotaPeriodo and passes it, with both exam-call scores, to
' ExamesService. GetAvaliacaoFinalDaDisciplina loads the student's evaluations for the class's
' last moment through the V3 API and, outside secondary level, fills in the final and exam grades.
Imports ICSharpCode.SharpZipLib
Imports InovarDal.IniciarDados
Imports InovarDal.DALENSINOBASICO
Imports Ionic.Zip
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Helpers
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared
Imports ServiceStack.Text
Imports System.Collections.Generic.Dictionary(Of System.Int32, InovarDal.DALENSINOBASICO.ProcessoAvaliacaoAluno)

Namespace Semestres
Partial Public Class AvaliacaoService

    Public Shared Function GetDisciplinasIntercalar(pkMatricula As Integer, fkAluno As Integer, fkTurma As Integer) As List(Of DTOAlunoNotasFaltasDisciplina)
        Dim result As New List(Of DTOAlunoNotasFaltasDisciplina)

        Dim _Matr As New Matricula(pkMatricula)
        Dim d = Secundario_GetDatatableDisciplinasParaAvaliacoes(pkMatricula, fkTurma)

        ' The enrollment's own situation is added to the distinct row situations, so a single
        ' dictionary resolves both the per-row situations and the current one.
        Dim uniqueSituations = MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Integer)(d, "Fk_SituacaoMatricula")
        uniqueSituations.Add(_Matr.Fk_SituacaoDaMatricula)

        Dim hSituacao = EnsinoBasico.UtilService.HashSituacao(uniqueSituations)

        Dim currentSituationId As Integer = _Matr.Fk_SituacaoDaMatricula
        ' The current situation is looked up once, outside the loop, and repeated on every DTO.
        Dim currentSituationTuple = GetAbreviaturaEDescricaoSituacao(currentSituationId, hSituacao)

        For Each row As DataRow In d.Rows

            Dim idDisp = row.Try("Fk_Disciplina", 0)
            Dim nomeDisciplinaExtenso = row.Try("NomeExtenso")
            Dim nomeDisciplinaNumero = row.Try("Numero")
            Dim idTipoDisciplina = row.Try("Fk_TipoDisciplina", 0)
            Dim dtSituacao = (New GLOBAL_.UtilService).TryGetValue(row("DataSituacao"), New Date(1900, 1, 1))
            Dim idGrupoOpcao As Integer = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim linhaMatriculaId As Integer = row.Try("Pk_LinhaMatricula", 0)
            ' A row with no situation value falls back to id 1.
            Dim SituationId As Integer = row.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 1)
            Dim situationTuple = GetAbreviaturaEDescricaoSituacao(SituationId, hSituacao)

            Const HasAvals As Boolean = True
            Const MultipleAvals As Boolean = False
            ' Every DTO from this method shares this moment id, is marked as having evaluations,
            ' and is marked as not having multiple evaluations.
            Const IdMomentoIntercalar As Integer = 5 'generalizável se a escola definir nova prova de intercalar

            ' The tuple's Item2 (description) is passed before its Item1 (abbreviation), for both
            ' the row situation and the current situation.
            Dim finalDisciplina = New DTOAlunoNotasFaltasDisciplina(idDisp, idGrupoOpcao, idTipoDisciplina, fkAluno, pkMatricula, linhaMatriculaId, HasAvals, _Matr.AlunoPIEF, _Matr.AlunoComNEE, _Matr.Cei, _Matr.CurriculoAlternativo, IdMomentoIntercalar, _Matr.Fk_Nivel, SituationId, situationTuple.Item2, situationTuple.Item1, currentSituationId, currentSituationTuple.Item2, currentSituationTuple.Item1, "", "", MultipleAvals, _Matr.AdmitidoExameCasosEspeciais)


            finalDisciplina.NomeDisciplina = row.Try("NomeExtenso")

            result.Add(finalDisciplina)

        Next

        Return result

    End Function

    ''' <summary>
    ''' Returns the situation's description, or an empty string when the id is not a key of the
    ''' dictionary.
    ''' </summary>
    Private Shared Function GetDescricaoSituacao(idSituacao As Integer, hSituacao As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula)) As String

        If hSituacao.ContainsKey(idSituacao) Then
            Return hSituacao(idSituacao).Descricao
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Returns (abbreviation, description) for the situation, or ("", "") for an unknown id, so
    ''' callers can read Item1 and Item2 without a null check.
    ''' </summary>
    Private Shared Function GetAbreviaturaEDescricaoSituacao(idSituacao As Integer, hSituacao As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula)) As Tuple(Of String, String)

        If hSituacao.ContainsKey(idSituacao) Then
            With hSituacao(idSituacao)
                Return Tuple.Create(Of String, String)(.Abreviatura, .Descricao)
            End With
        End If

        Return Tuple.Create(Of String, String)("", "")

    End Function


    Public Shared Function GetFinalScoreByLinhaMatricula(firstCallScore As String, secondCallScore As String, acoresSchool As Boolean,
                                                         levelID As Integer, unkownStudent As Boolean,
                                                         idAluno As Integer, idDisciplina As Integer, anoLetivo As Integer, cei As Boolean, pief As Boolean, nee As Boolean,
                                                         curAlternativo As Boolean, admitidoExameCasosEspeciais As Boolean,
                                                         avals As List(Of DTONotasFaltasMomento)) As String

        ' Only one period grade is passed on, chosen by the rules in DaUltimaNotaPeriodo; the
        ' exam-call scores and flags go through unchanged.
        Dim d = DaUltimaNotaPeriodo(pief, avals)

        ' Subject id and student id are passed last, in that order, which is the reverse of this
        ' method's parameter order.
        Return (New EnsinoBasico.ExamesService).GetFinalScoreParaEncerramento(d, firstCallScore, secondCallScore, acoresSchool,
                                                                 levelID, unkownStudent, anoLetivo, cei, pief, nee, curAlternativo, admitidoExameCasosEspeciais, idDisciplina, idAluno)
    End Function

    Private Shared Function DaUltimaNotaPeriodo(pief As Boolean, notas As List(Of DTONotasFaltasMomento)) As String
        ' Without the pief flag, the grade comes from the first moment whose classic period is 3.
        ' It is returned as stored, even if empty or "--", and an empty string is returned when no
        ' such moment exists.
        If Not pief Then
            Dim f = notas.Find(Function(x) x.Periodo.PeriodoClassico = 3) ' aqui não é feita distinção entre o ano terminal da extinção de um ciclo
            Return If(f Is Nothing, "", f.Nota)
        End If
        ' With pief, moments are scanned from the latest period end backwards and the first real
        ' grade is returned. For example, with June "", March "--" and December "12", June and
        ' March are skipped and "12" is returned. VB string comparison treats Nothing as "", so a
        ' null grade is skipped too.
        For Each _n In notas.OrderByDescending(Function(x) x.Periodo.Fim)
            If _n.Nota <> "" AndAlso _n.Nota <> "--" Then
                Return _n.Nota
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Holds period, enrollment, subject and option-group ids plus three integer totals; the public
    ''' setters allow changes after construction.
    ''' </summary>
    Private Class TotaisFaltasFinal
        Public Property IdPeriodo As Integer

        Public Property IdMatricula As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupoOpcao As Integer

        Public Property FI As Integer
        Public Property FJ As Integer
        Public Property FD As Integer

        Public Sub New(idPeriodo As Integer, idMatric As Integer, idDiscip As Integer, idGrupo As Integer,
                       totalFI As Integer, totalFJ As Integer, totalFD As Integer)


            ' Me. is required here because VB names are case-insensitive, so the parameter
            ' idPeriodo hides the property IdPeriodo.
            Me.IdPeriodo = idPeriodo
            IdMatricula = idMatric
            IdDisciplina = idDiscip
            IdGrupoOpcao = idGrupo
            FI = totalFI
            FJ = totalFJ
            FD = totalFD
        End Sub
    End Class

    Partial Private Class TotaisFaltas

        Public Property IdMatricula As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupoOpcao As Integer
        Public Property DataFalta As Date
        Public Property IdTipo As Integer
        Public Property Faltas As Integer


        Public Sub New(idMatric As Integer, idDiscip As Integer, idGrupo As Integer, data As Date, idTipoFalta As Integer, faltas As Integer)

            IdMatricula = idMatric
            IdDisciplina = idDiscip
            IdGrupoOpcao = idGrupo
            DataFalta = data
            IdTipo = idTipoFalta

            ' Me. is needed because the parameter faltas hides the property Faltas, since VB names
            ' are case-insensitive.
            Me.Faltas = faltas
        End Sub
    End Class

    Public Shared Function GetAvaliacaoFinalDaDisciplina(idMatricula As Integer, idDisciplina As Integer) As DTOAlunoNotasFaltasDisciplina

        ' Only the subject id is set; this object is serialized to JSON to filter the API query.
        Dim dtoDisciplina As New DTODisciplina(idDisciplina, 0, 0)

        Dim dMatricula As New Matricula(idMatricula)
        Dim dAno As InovarDal.DALIDENT.AnoLectivo = (New EnsinoBasico.TurmaService).Get_AnoLectivo(dMatricula.Fk_Turma)

        Dim dtoCursoTurma = (New EnsinoBasico.CurriculosService).DaCursoDaTurma(dMatricula.Fk_Turma)

        Dim utils As New GLOBAL_.UtilService
        Dim srvExame As New EnsinoBasico.ExamesService

        Dim niveis = (New EnsinoBasico.TurmaServiceNovoLayout).VerificaNivel(dtoCursoTurma.FK_NivelEnsino)

        ' The level flags come from the class's course and decide, at the end, whether final and
        ' exam grades are computed.
        Dim isSecundario = niveis(EnsinoBasico.NivelEnsino.Secundario)

        Dim apiAvals As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), MilaLia.Core.Shared.AppItem.Inovar)

        Dim momento = MomentosAvaliacaoHelper.GetLastMomento(dMatricula.Fk_Turma)

        ' The query is narrowed to this class, this single student, the class's last moment, this
        ' subject, and the Avaliacao type only.
        Dim avs = apiAvals.ListarAvaliacoesDosAlunosDisciplinaAtividadesMomentos(dMatricula.Fk_Turma.ToString,
                                                                                                  {dMatricula.Fk_Aluno.ToString}.ToList,
                                                                                                  {momento.Id.ToString}.ToList(),
                                                                                                  dtoDisciplina.ToJson,
                                                                                                  {TiposDeAvaliacaoAPI.Avaliacao.ToString}.ToList).ToList()

        ' Apart from subject, student and enrollment, the DTO is built with zero, false and empty
        ' values.
        Dim n As New DTOAlunoNotasFaltasDisciplina(idDisciplina, 0, 0, dMatricula.Fk_Aluno, dMatricula.Pk_Matricula, 0, False, False, False, False, False, 0, 0, 0, "", "", 0, "", "", "", "", False, False)

        ' Exactly one moment is added, built from the fetched evaluations with an empty item
        ' table.
        n.Avaliacoes.Add(GetDTONotasFaltasMomento(momento, avs, New Dictionary(Of Integer, TabelaAvaliacaoAlinea)))

        ' At secondary level the DTO is returned without final or exam grades being filled in.
        If Not isSecundario Then
            UpdateNotaFinalENotaExame(n, dAno.Ano, False, idDisciplina, dtoCursoTurma.FK_NivelEnsino)
        End If

        Return n

    End Function


End Class
End Namespace
