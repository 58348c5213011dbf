Imports TalroZo.EnsinoBasico

Namespace Importacao.MatriculaElectronica
Public Class ServiceRegimeProfissionalV2
    Inherits ServiceRegimeProfissional

    ''' <summary>
    ''' Updates an existing enrolment record and stops when the key is 0 or the record is not found.
    ''' Computer and internet flags are copied only when they have a value. The portal number and
    ''' the notes are always overwritten, even with empty values.
    ''' </summary>
    Private Sub AtualizaMatricula(m As DTO.Matricula, user As String, ip As String, alteraAbonoeASE As Boolean)
        If m.Aluno_PK_Matricula = 0 Then Exit Sub

        Dim relAluno As New BriteRix.DAL.Matricula(m.Aluno_PK_Matricula)
        If relAluno.IsNew Then Exit Sub

        If m.Aluno_TemComputador.HasValue Then relAluno.TemComputador = m.Aluno_TemComputador.Value
        If m.Aluno_AcessoInternet.HasValue Then relAluno.TemInternet = m.Aluno_AcessoInternet.Value

        ' The family allowance and social support levels change only when requested and when
        ' EscalaoAbonoFamilia is present. Each level is applied only if it holds a value (greater
        ' than 0, or non-blank).
        If alteraAbonoeASE Then
            If Not String.IsNullOrEmpty(m.EscalaoAbonoFamilia) Then
                Dim aes = GetAbono_E_ASE(m)
                If aes.Item1 > 0 Then relAluno.EscalaoAbonoFamilia = aes.Item1
                If Not String.IsNullOrWhiteSpace(aes.Item2) Then relAluno.EscalaoAse = aes.Item2
            End If
        End If

        relAluno.NumeroALPortalMatriculas = m.Aluno_ID_Matricula_Str
        relAluno.Observacoes = m.Aluno_Observacao
        relAluno.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

End Class
End Namespace
