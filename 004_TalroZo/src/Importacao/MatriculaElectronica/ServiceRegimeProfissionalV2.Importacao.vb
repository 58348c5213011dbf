Namespace Importacao.MatriculaElectronica
Partial Public Class ServiceRegimeProfissionalV2

    ''' <summary>
    ''' Imports the chosen applications (Matricular) into the vocational classes: each student's identification is
    ''' ensured, and an application not yet enrolled is enrolled in the 1st-year class of its course (CodCurso; an
    ''' application whose course has no class is left out) with its guardian, then its enrolment gets the
    ''' application's data (AtualizaMatricula).
    ''' </summary>
    Public Sub ImportV2(ByRef matriculas As List(Of DTO.Matricula), pkEscola As Integer, anoLectivo As Integer, pkAnoLectivo As Integer, fkAno As Integer, updateIdent As Boolean, ip As String, user As String, turmas As List(Of DTOTurmas), userId As Integer, alteraAbonoeASE As Boolean)
        Dim bySubSonic = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
        PreencheDicionarios(matriculas)
        Dim srvMatricula As New BriteRix.DAL.MatriculaService()

        For Each m As DTO.Matricula In matriculas.Where(Function(x) x.Matricular)
            Dim codCurso = m.CodCurso
            Dim turma = If(turmas, New List(Of DTOTurmas)).FirstOrDefault(Function(t) t.PK_Curso = codCurso)
            If turma Is Nothing Then Continue For

            GaranteIdentificacao(m, user, ip, pkEscola, updateIdent, userId, True)

            If m.Aluno_PK_Matricula = 0 Then
                Dim abonoAse = If(alteraAbonoeASE, GetAbono_E_ASE(m), Tuple.Create(0, ""))
                Dim nifEE As Integer
                Integer.TryParse(If(m.EncEdc_NIF, "").Trim(), nifEE)
                m.Aluno_PK_Matricula = srvMatricula.SaveMatriculaAluno_FromExternal(m.Aluno_PK_Aluno, m.Aluno_Processo, turma.PK_Turma,
                    m.EncEdc_Parentesco, m.EncEdc_NomeProprio, m.EncEdc_Residencia, DaIdCodigoPostal(m.EncEdc_CP4, m.EncEdc_CP3),
                    m.EncEdc_Telf, m.EncEdc_Telm, m.EncEdc_Email, m.Aluno_Observacao,
                    abonoAse.Item1, 0, 0, 0, 0, 0, nifEE, 0, 0,
                    bySubSonic, abonoAse.Item2, "", "", 0, ip)
                m.EncEdc_PK = New BriteRix.DAL.Matricula(m.Aluno_PK_Matricula).EncarregadoEducacao
            End If

            AtualizaMatricula(m, user, ip, alteraAbonoeASE)
        Next
    End Sub

    ''' <summary>
    ''' Updates, from the applications, the known students' identification and, for those enrolled, their guardian
    ''' and enrolment data; as ServiceRegimeRegularV2.AtualizaDadosIdentificacaoMaisEncEdu sorts them.
    ''' </summary>
    Public Function AtualizaDadosIdentificacaoMaisEncEdu(ByRef matriculas As List(Of DTO.Matricula), pkEscola As Integer, updateIdent As Boolean, ip As String, user As String, userId As Integer, alteraAbonoeASE As Boolean) As AtualizarDadosResult
        PreencheDicionarios(matriculas)
        Dim result As New AtualizarDadosResult

        For Each m As DTO.Matricula In matriculas
            If m.Aluno_PK_Aluno > 0 Then
                GaranteIdentificacao(m, user, ip, pkEscola, updateIdent, userId, True)
            End If
            If m.Aluno_PK_Matricula > 0 Then
                GaranteEncEdc(m, user, ip, updateIdent)
                AtualizaMatricula(m, user, ip, alteraAbonoeASE)
            End If

            If m.Aluno_PK_Matricula > 0 Then
                result.Identificacao_Filiacao_EE.Add(m)
            ElseIf m.Aluno_PK_Aluno > 0 Then
                result.Identificacao_Filiacao.Add(m)
            Else
                result.NaoAtualizados.Add(m)
            End If
        Next

        Return result
    End Function

End Class
End Namespace
