' Exports a list of teacher records as users to a SIGE3 SOAP web service at a caller-supplied URL
' and returns the error messages. It first probes the connection and finds the target user group,
' professor or staff type depending on the flag. Each record is then looked up by its NIF, filled
' in, saved, and linked to that group. The client is closed or aborted in the Finally block
' whatever the outcome.
Imports BriteRix.DAL.DTOS
Imports SubSonic
Imports System.Transactions
Imports BriteRix.Sige3ws36
Imports BriteRix.DALDTOs
Namespace DAL
Public Class ExpProfessoresSIGEService


    Public Function ExportacaoDocentesSIGE3(lDocentes As List(Of DTOProfessores), PrefixoSige As String, url As String, docente As Boolean) As List(Of String)
        Dim wsClient As New Sige3ws36.SIGE3WebServiceSoapClient
        Try
        wsClient.Endpoint.Address = New ServiceModel.EndpointAddress(url)
        Try
            ' The version value is not used; the call only checks that the endpoint answers before
            ' any real work starts.
            Dim version As String = wsClient.GetCodeVersion()
        Catch ex As Exception
            Return (New String() {"Erro na conexão com o SIGE3."}).ToList
        End Try

        Dim listGrupos As List(Of Sige3ws36.WSUtilizadorGrupo) = wsClient.GetAllGrupo.ToList
        Dim GrupoDocente As Sige3ws36.WSUtilizadorGrupo = Nothing
        If docente Then
            ' Find returns the first group of the requested type, so the docente flag alone
            ' decides between the professor group and the staff group.
            GrupoDocente = listGrupos.Find(Function(x) x.Tipo = Sige3ws36.UtilizadorGrupoTipos.professor)
        Else
            GrupoDocente = listGrupos.Find(Function(x) x.Tipo = Sige3ws36.UtilizadorGrupoTipos.funcionario)
        End If

        If GrupoDocente Is Nothing Then
            Return (New String() {"Não existe no SIGE o grupo docente."}).ToList
        End If
        Dim lErro As New List(Of String)
        For Each itemDocente As DTOProfessores In lDocentes
            ' A record without a NIF is reported and skipped, because the NIF is the key used to
            ' find the user in SIGE3.
            If itemDocente.NumeroContribuinte Is Nothing OrElse itemDocente.NumeroContribuinte = "" Then
                lErro.Add(itemDocente.Nome & " - Não tem o NIF preenchido.")
            Else
                ' Looking up by NIF as external ID means a repeated export updates the existing
                ' user, and only unknown NIFs create a new one.
                Dim Utilizador As Sige3ws36.WSUtilizador = wsClient.GetUtilizadorByExternalID(itemDocente.NumeroContribuinte)
                If Utilizador Is Nothing Then
                    Utilizador = New Sige3ws36.WSUtilizador()
                End If
                Utilizador.ExternalID = itemDocente.NumeroContribuinte
                Dim PkProfessor As Long = itemDocente.PK_Professor
                If Trim(PrefixoSige) <> "" Then
                    ' The prefix and the key are joined as text and then converted to Long, so
                    ' prefix "9" and key 123 give 9123.
                    PkProfessor = PrefixoSige & CStr(itemDocente.PK_Professor)
                End If
                ' When the key is 0, Processo is left untouched and an existing user keeps its
                ' current value.
                If itemDocente.PK_Professor <> 0 Then Utilizador.Processo = PkProfessor
                Utilizador.Email = itemDocente.Email
                Utilizador.Nome = itemDocente.Nome
                Utilizador.BI = itemDocente.NumeroIdentificacao
                Utilizador.NContribuinte = itemDocente.NumeroContribuinte
                Utilizador.Telemovel = itemDocente.Telefone

                Try
                    Dim retSigeSalvarUtilizador As ResultOfInt64 = wsClient.SalvarUtilzador2(Utilizador)
                    'Salvar o utilizador
                    If (Not retSigeSalvarUtilizador.Ok) Then
                        lErro.Add("Docente '" & itemDocente.Nome & "' - " & retSigeSalvarUtilizador.Message)
                        ' A failed save skips the group link, since there is no user ID to link.
                        Continue For
                    End If
                    Dim resultadoLigacao As ResultOfBoolean = wsClient.AddGroupToUser(retSigeSalvarUtilizador.Value, GrupoDocente.ID)
                    If (Not resultadoLigacao.Ok) Then
                        lErro.Add("Docente '" & itemDocente.Nome & "' - " & resultadoLigacao.Message)
                        Continue For
                    End If

                Catch ex As Exception
                    ' After any exception, the same save and link are attempted once more, and a
                    ' second exception is recorded with its message.
                    Try
                        Dim retSigeSalvarUtilizador As ResultOfInt64 = wsClient.SalvarUtilzador2(Utilizador)
                        'Salvar o utilizador
                        If (Not retSigeSalvarUtilizador.Ok) Then
                            lErro.Add("Docente '" & itemDocente.Nome & "' - " & retSigeSalvarUtilizador.Message)
                            Continue For
                        End If
                        Dim resultadoLigacao As ResultOfBoolean = wsClient.AddGroupToUser(retSigeSalvarUtilizador.Value, GrupoDocente.ID)
                        If (Not resultadoLigacao.Ok) Then
                            lErro.Add("Docente '" & itemDocente.Nome & "' - " & resultadoLigacao.Message)
                            Continue For
                        End If
                    Catch exx As Exception
                        lErro.Add("Docente '" & itemDocente.Nome & "' - " & exx.Message)
                        Continue For
                    End Try


                End Try
            End If
        Next
        ' An empty list means every record was saved and linked, while connection or group
        ' failures return a single message before the loop.
        Return lErro
        Finally
            ' Close is not attempted on a faulted channel, and a Close that throws falls back to
            ' Abort so the client is always released.
            If wsClient.State = ServiceModel.CommunicationState.Faulted Then
                wsClient.Abort()
            Else
                Try
                    wsClient.Close()
                Catch
                    wsClient.Abort()
                End Try
            End If
        End Try
    End Function

End Class
End Namespace
