' Checks whether absences may be marked for a lesson, loads the students of a lesson summary with
' per-student permission flags, saves absence records and lists recorded absences of a class over
' a date range. Permission runs through an IP check, then the edit-window check, then an
' extended-limit check, stopping at the first decisive result. The student list comes from the
' professor service, and each student's enrollment and subject situation is compared with the
' lesson date. The three GetFaltas overloads all end in the last one, which groups database rows
' by student and joins them with identification data.
Imports System.Collections.Concurrent
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace Faltas
    Public Class FaltasSumariosNormal

        ''' <summary>
        ''' Admins skip every check, and an IP failure returns at once. A passing edit-window check
        ''' is enough on its own; otherwise an extended limit can still allow marking. If neither
        ''' passes, the edit-window failure is returned, so the caller sees that message rather than
        ''' one from the limit check.
        ''' </summary>
        Public Shared Function PodeMarcarFaltas(isAdmin As Boolean, dataFalta As Date, horaInicio As String, horaTermo As String, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, anoLetivo As Integer, idTipoDisciplina As Integer, numeroTurno As Integer, ip As String, idEscola As Integer) As ValidationResult
            Dim res As ValidationResult
            If isAdmin Then Return ValidationResult.ValidResult()
            res = TalroZo.EnsinoBasico.SumariosService.VerificaSeIPValido(idTurma, ip, idEscola)
            If (Not res.IsValid) Then Return res

            Dim currentDate As Date
            ' Joins the lesson date with its start time string, so the edit-window check and the
            ' limit check both use the exact moment the lesson begins.
            currentDate = TalroZoExtensions.AddTime(dataFalta.Date, horaInicio)
            res = TalroZo.EnsinoBasico.SumariosService.VerificaPodeEditarFalta(currentDate, idTurma, idDisciplina, anoLetivo)
            If res.IsValid Then Return ValidationResult.ValidResult()

            Dim temNovoLimite As Boolean = TalroZo.Faltas.FaltasHelper.GetTemNovoLimiteParaSumariosFaltas(idProfessor, idTurma, idDisciplina, idTipoDisciplina, numeroTurno, currentDate, horaInicio, horaTermo, ModalidadeDeEnsino.Regular)
            If temNovoLimite Then Return ValidationResult.ValidResult()
            Return res
        End Function


        ''' <summary>
        ''' An absent or empty list returns True without creating the service. Any failure while
        ''' writing can only reach the caller as an exception from GravaFaltaAluno, since True is
        ''' returned in every case.
        ''' </summary>
        Public Shared Function SaveFaltas(faltas As List(Of DTOAlunoFaltas), user As String, ip As String, VeSeAlunoJaTemSumario As Boolean) As Boolean

            If (faltas Is Nothing OrElse Not faltas.Any) Then
                Return True
            End If

            Dim s As New FaltasServiceNovoLayout
            s.GravaFaltaAluno(faltas, user, ip, VeSeAlunoJaTemSumario)
            Return True

        End Function

        Public Shared Function GetFaltasbySumario(idTurma As Integer, idDiscip As Integer, idOfertaTurno As Integer, dataSumario As Date, horaInicio As String,
                                                  horaTermo As String, sumarioAulasConjuntas As String, ofertasTurno As List(Of Tuple(Of Integer, Integer)), idModulo As Integer) As List(Of DTOAlunoFaltas)

            Dim res As New List(Of DTOAlunoFaltas)

            Dim pser As New ProfessorServiceNovoLayout
            Dim tServiceNovo As New TurmaServiceNovoLayout
            Dim tservico As New TurmaService
            Dim aSer As New GLOBAL_.AlunoService
            Dim util As New GLOBAL_.UtilService

            Dim lstSituMatriulados As New List(Of Integer)

            Dim sitMat = util.GetSituacoesMatriculado()

            ' This is the same list object as ofertasTurno, so the fallback tuple added below also
            ' lands in the caller's list and in the later ofertasTurno.Select projection.
            Dim ofertas = ofertasTurno

            If (Not ofertas.Any) Then
                ofertas.Add(Tuple.Create(idTurma, idOfertaTurno))
            End If

            Dim ConcurrentDTo As New ConcurrentBag(Of DTOAlunoFaltas)

            ' The joint-lessons flag is true whenever sumarioAulasConjuntas holds any non-blank
            ' text.
            For Each aluno In pser.GetAlunosDisciplinaComFaltas(ofertas, idDiscip, dataSumario, horaInicio, horaTermo, ofertasTurno.Select(Function(x) x.Item2).ToList, Not String.IsNullOrWhiteSpace(sumarioAulasConjuntas), idOfertaTurno)

                ''regras para aluno poder ser marcado falta
                ''Anuladas ou desistetes apenas para data desiatencia no caso da matricula (no enasio)
                ''justificado ou nao aproveitado pode ser marcado data mateixa ou inferior a data de modificação
                Dim podeMarcar As Boolean = True
                Dim mensagemDisable As String = ""

                Dim idadeEsc As Boolean = False


                ' A situation outside the enrolled set gets its abbreviation appended to the name.
                ' Situation 4 allows marking only if the compulsory-schooling age check passes for
                ' the lesson date. Any other such situation blocks only lessons strictly after the
                ' situation date: with a situation date of 10 March, a lesson on 11 March is
                ' blocked and one on 10 March is still allowed.
                If (Not sitMat.Contains(aluno.FK_SituacaoMatricula)) Then

                    aluno.Nome &= " (" + aluno.AbreviaturaSituacaoMatricula + ")"

                    If (aluno.FK_SituacaoMatricula = 4) Then
                        'se for estornada, o processo é igual ao da transferida
                        'entao faz a verificaçao da escolaridade

                        idadeEsc = util.VerificaIdade_EscolaridadeObrigatoria(aluno.DataNascimento, dataSumario)
                        'fazer a verificação se pode ou nao marcar faltas

                        podeMarcar = idadeEsc
                    ElseIf (dataSumario.Date > aluno.DataSituacaoMatricula) Then
                        podeMarcar = False
                    End If
                End If


                If (podeMarcar) Then
                    ' Subject situations 2 and 3 get the same name suffix and the same date
                    ' cut-off. They are checked only when the enrollment situation has not already
                    ' blocked marking.
                    If (New Integer() {2, 3}.Contains(aluno.FK_SituacaoDisciplina)) Then
                        aluno.Nome &= " (" + aluno.AbreviaturaSituacaoDisciplina + ")"
                        If (dataSumario.Date > aluno.DataSituacaoDisciplina) Then
                            podeMarcar = False
                        End If
                    End If
                End If

                If (Not podeMarcar) Then
                    mensagemDisable = "A situação do aluno, à data da aula, não permite a marcação de faltas."
                End If

                aluno.IsEnabled = podeMarcar
                aluno.DisabledMessage = mensagemDisable
                ' This is True only for situation 4 with the age check passing; every other
                ' student keeps False.
                aluno.EF_EscObrigatoria = idadeEsc

                aluno.FK_MatrizModuloVocacional = idModulo

                ' ConcurrentBag keeps no insertion order, so the returned list may not follow the
                ' order in which the service returned students.
                ConcurrentDTo.Add(aluno)
            Next


            res = ConcurrentDTo.ToList
            Return res
        End Function

        ''' <summary>
        ''' Uses only the main class and no enrollment filter, since the list passed is empty.
        ''' </summary>
        Public Shared Function GetFaltas(dataInicio As Date, dataFim As Date, idturma As Integer, idTipoFalta As Integer?) As List(Of DTOAlunoFaltas)
            Return GetFaltas(dataInicio, dataFim, idturma, True, New List(Of Integer), idTipoFalta)
        End Function

        ''' <summary>
        ''' The enrollment filter has one entry when idMatricula is given and is empty otherwise.
        ''' </summary>
        Public Shared Function GetFaltas(dataInicio As Date, dataFim As Date, idturma As Integer, idTipoFalta As Integer?, idMatricula As Integer?) As List(Of DTOAlunoFaltas)
            Dim idsMatriculas As New List(Of Integer)
            If idMatricula.HasValue Then
                idsMatriculas.Add(idMatricula.Value)
            End If
            Return GetFaltas(dataInicio, dataFim, idturma, True, idsMatriculas, idTipoFalta)
        End Function

        Public Shared Function GetFaltas(dataInicio As Date, dataFim As Date, idTurma As Integer, apenasTurmaPrincipal As Boolean, idsMatriculas As List(Of Integer), idTipoFalta As Integer?) As List(Of DTOAlunoFaltas)
            Dim res As New List(Of DTOAlunoFaltas)
            Dim fserv As New FaltasService
            Dim dbRes = fserv.DaFaltasDaTurma(dataInicio, dataFim, idTurma, apenasTurmaPrincipal, idTipoFalta, idsMatriculas)
            If Not dbRes.Any Then Return res
            ' Grouping by student lets each identification record find all of its absence rows
            ' with a single lookup.
            Dim fsDict = dbRes.GroupBy(Function(x) x.IdAluno).ToDictionary(Function(x) x.Key, Function(z) z.ToList)
            Dim aser As New GLOBAL_.AlunoService
            ' Identifications for all students are fetched in one call. Returned records with no
            ' entry in the dictionary are skipped below.
            Dim sDtos = aser.GetIdentificacoesSimples(fsDict.Keys.ToList())
            For Each s In sDtos
                Dim id As Integer = s.IdAluno
                If (fsDict.ContainsKey(id) = False) Then
                    Continue For
                End If
                Dim falts = fsDict(id)
                For Each f In falts
                    ' Rows with a negative module id produce no DTO.
                    If f.Id_MatrizModuloVocacional < 0 Then
                        Continue For
                    End If
                    ' Every DTO built here is enabled and typed as a regular lesson; name and
                    ' process number come from the identification record, and all other fields
                    ' come from the absence row.
                    Dim dto As New DTOAlunoFaltas With {
                    .Nome = s.Nome,
                    .Processo = s.Processo,
                    .FK_Aluno = f.IdAluno,
                    .FK_Matricula = f.Id_Matricula,
                    .FK_Disciplina = f.Id_Disciplina,
                    .NomeDisciplina = f.Disciplina,
                    .FK_LinhaMatricula = f.Id_LinhaMatricula,
                    .Data = f.Data,
                    .IsEnabled = True,
                    .HoraInicio = f.HoraInicio,
                    .HoraTermo = f.HoraTermo,
                    .FK_MatrizModuloVocacional = f.Id_MatrizModuloVocacional,
                    .Faltas = FaltasHelper.GetDTOsFalta(f.Faltas),
                    .FK_Turma = f.IdTurma,
                    .IdMotivoFJ = f.GetMotiveId(),
                    .TipoAtividade = FaltaTipoAtividade.Aula
                }
                    res.Add(dto)
                Next
            Next
            Return res
        End Function

    End Class
End Namespace
