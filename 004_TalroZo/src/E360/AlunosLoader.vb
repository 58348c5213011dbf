Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports RestSharp

Namespace E360

    ''' <summary>
    ''' The client of the E360 platform's student records (AuxiliosServiceNew.UpdateDrataZaMatriculasE360):
    ''' it asks E360, at the address, login and password of the SASE configuration (EnderecoE360, LoginE360,
    ''' PasswordE360), for the students of a school and year by identity document, and writes the enrolment
    ''' and class E360 returns into the student's subsidy application and insurance claim. Rests on its
    ''' caller's use (a communication error in ErroComunicacao, the students in alunos, the application and
    ''' claim columns FK_Matricula/FK_Turma its queries read) and the SASE configuration's E360 columns;
    ''' TipoWs names the E360 service asked.
    ''' </summary>
    Public Class AlunosLoader

        ''' <summary>
        ''' E360's answer: the students found, or the communication error (empty when none).
        ''' </summary>
        Public Class E360
            Public Property ErroComunicacao As String = ""
            Public Property alunos As New List(Of AlunoE360)
        End Class

        ''' <summary>
        ''' One student as E360 knows it: the identity document asked for and the enrolment and class
        ''' of the year.
        ''' </summary>
        Public Class AlunoE360
            Public Property DocIdentificacao As String
            Public Property IDMatricula As Integer
            Public Property IDTurma As Integer
        End Class

        ''' <summary>
        ''' The student's identity document number ("" when the student has no record).
        ''' </summary>
        Public Shared Function GetDocIdentificacaoAluno(ByVal IDAluno As Integer) As String
            Dim ia As New DALIDENT.IdentAluno(IDAluno)
            If ia.IsNew Then Return ""
            Return Trim(If(ia.OutroDocIdent, ""))
        End Function

        ''' <summary>
        ''' Never Nothing: a failed request comes back with its error in ErroComunicacao. SoAtivos asks for
        ''' the students with an active enrolment only.
        ''' </summary>
        Public Shared Function GetDados(ByVal AnoLetivo As Integer, ByVal CodEscola As String, ByVal DocsIdentificacao As List(Of String), ByVal SoAtivos As Boolean, ByVal TipoWs As String) As E360
            Dim res As New E360
            Try
                Dim q As String = "SELECT " & DALSASE.Configuraco.EnderecoE360Column.QualifiedName & ", " & DALSASE.Configuraco.LoginE360Column.QualifiedName & ", " &
                                  DALSASE.Configuraco.PasswordE360Column.QualifiedName & " FROM " & DALSASE.Tables.Configuraco & " " &
                                  "WHERE ISNULL(" & DALSASE.Configuraco.EnderecoE360Column.QualifiedName & ", '') <> ''"
                Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, q)
                If dt.Rows.Count = 0 Then
                    res.ErroComunicacao = "Não existe ligação ao E360"
                    Return res
                End If
                Dim r As DataRow = dt.Rows(0)
                Dim client As New RestClient(Trim(r.Try("EnderecoE360", "")).TrimEnd("/"c) & "/")
                client.Authenticator = New Authenticators.HttpBasicAuthenticator(r.Try("LoginE360", ""), r.Try("PasswordE360", ""))
                Dim request As New RestRequest(TipoWs, Method.POST)
                request.AddJsonBody(New With {.AnoLetivo = AnoLetivo, .CodEscola = CodEscola, .DocsIdentificacao = DocsIdentificacao, .SoAtivos = SoAtivos})
                Dim response = client.Execute(Of List(Of AlunoE360))(request)
                If response.StatusCode <> Net.HttpStatusCode.OK Then
                    res.ErroComunicacao = If(Not String.IsNullOrEmpty(response.ErrorMessage), response.ErrorMessage, If(Not String.IsNullOrEmpty(response.Content), response.Content, "E360: HTTP " & CInt(response.StatusCode)))
                    Return res
                End If
                res.alunos = If(response.Data, New List(Of AlunoE360))
            Catch ex As Exception
                res.ErroComunicacao = ex.Message
            End Try
            Return res
        End Function

        ''' <summary>
        ''' Writes the first student's enrolment and class into the application (PkCandidatura) and the claim
        ''' (PkSinistro); a key of 0 means that record is absent. Chave1 and Chave4 are passed as 0 by the one
        ''' caller and no file names their records, so they write nothing. With Gravar False only the
        ''' messages are returned.
        ''' </summary>
        Public Shared Function UpdateInfoMatriculaAluno(ByVal Chave1 As Integer, ByVal PkCandidatura As Integer, ByVal PkSinistro As Integer, ByVal Chave4 As Integer,
                                                        ByVal Fichas As E360, ByVal AnoLetivo As Integer, ByVal Gravar As Boolean, ByVal TipoWs As String) As List(Of String)
            Dim L As New List(Of String)
            If Fichas Is Nothing OrElse Fichas.alunos Is Nothing OrElse Fichas.alunos.Count = 0 Then Return L
            Dim a As AlunoE360 = Fichas.alunos(0)
            If a.IDMatricula = 0 AndAlso a.IDTurma = 0 Then
                L.Add("- Doc. " & a.DocIdentificacao & ": sem matrícula em " & AnoLetivo)
                Return L
            End If
            If PkCandidatura <> 0 Then
                If Gravar Then SQL.X(ConnString.SubsonicProviderHelpers.Sase, "UPDATE S_Candidaturas SET FK_Matricula = @Matricula, FK_Turma = @Turma WHERE PK_Candidatura = @Pk",
                                     SQL.Parameter("Matricula", a.IDMatricula), SQL.Parameter("Turma", a.IDTurma), SQL.Parameter("Pk", PkCandidatura))
                L.Add("- Candidatura " & PkCandidatura & ": matrícula " & a.IDMatricula & ", turma " & a.IDTurma)
            End If
            If PkSinistro <> 0 Then
                If Gravar Then SQL.X(ConnString.SubsonicProviderHelpers.Sase, "UPDATE SE_Sinistro SET FK_Matricula = @Matricula, FK_Turma = @Turma WHERE Pk_Sinistro = @Pk",
                                     SQL.Parameter("Matricula", a.IDMatricula), SQL.Parameter("Turma", a.IDTurma), SQL.Parameter("Pk", PkSinistro))
                L.Add("- Sinistro " & PkSinistro & ": matrícula " & a.IDMatricula & ", turma " & a.IDTurma)
            End If
            Return L
        End Function

    End Class

End Namespace
