Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports BriteRix.Sige3ws36
Imports TalroZo.DALDTOs

Namespace GLOBAL_
    ''' <summary>
    ''' What Sige3_36Service's exports do for each student sent to SIGE3: the user read (by external id)
    ''' or made and filled from the identification, the exit permissions of the enrolment, the SASE tier
    ''' and the photo.
    ''' </summary>
    Public Class Sige3_UserHelper

        ''' <summary>
        ''' The class's name in SIGE: the school's abbreviation, a space and the class's name ("ESX 7A");
        ''' only the class's name without an abbreviation.
        ''' </summary>
        Public Shared Function BuildNomeTurma(NomeTurma As String, AbreviaturaEscola As String) As String
            If Trim(AbreviaturaEscola) = "" Then Return NomeTurma
            Return AbreviaturaEscola & " " & NomeTurma
        End Function

        ''' <summary>
        ''' The SIGE user of that external id (Item2 True: it exists and is edited) or a new one (Item2
        ''' False), filled from the identification: the postal code from cpos, the school from
        ''' IDEscolaSige (when not 0) and, with ComEncarregado, the guardian's name.
        ''' </summary>
        Public Shared Function GetUtilizador(ws As SIGE3WebServiceSoap, I As IdentAluno, ExternalID As String, IDEscolaSige As Integer, NomeEncarregado As String, ComEncarregado As Boolean, cpos As Dictionary(Of Integer, InovarDal.DALMISI.T_Codigos_Postai)) As Tuple(Of WSUtilizador, Boolean)
            Dim u As WSUtilizador = ws.GetUtilizadorByExternalID(ExternalID)
            Dim IsEdit As Boolean = u IsNot Nothing
            If u Is Nothing Then u = New WSUtilizador
            If I.NascimentoHasValue Then u.DataNascimento = I.Nascimento
            u.Nome = I.Nome
            u.Processo = I.NumeroProcesso
            If I.NFiscalHasValue Then u.NContribuinte = I.NFiscal
            u.Sexo = (I.Sexo = "M")
            u.Morada = Replace(I.Residencia & "", vbCrLf, " ")
            u.BI = I.OutroDocIdent
            If cpos IsNot Nothing AndAlso I.Id_Codigo_PostalHasValue AndAlso cpos.ContainsKey(I.Id_Codigo_Postal) Then
                Dim CP As InovarDal.DALMISI.T_Codigos_Postai = cpos(I.Id_Codigo_Postal)
                u.CodigoPostal = CP.Codigo & ""
                u.CodigoPostalExtencao = CP.CP3 & ""
                u.CodigoPostalDesignacao = CP.Localidade & ""
                u.Localidade = CP.Localidade & ""
            End If
            If ComEncarregado Then u.EncEducacao = NomeEncarregado
            u.ExternalID = ExternalID
            If IDEscolaSige <> 0 Then u.EstablecimentoID = IDEscolaSige
            Return Tuple.Create(u, IsEdit)
        End Function

        ''' <summary>
        ''' The enrolment's exit permissions (a permission not set is sent as not given); the lunch exit
        ''' by weekday as the enrolment's extra data holds it.
        ''' </summary>
        Public Shared Sub SetAutorizacoesSaida(u As WSUtilizador, M As Matricula)
            SetAutorizacoesSaida(u, M.AutorizaSairLivreHasValue AndAlso M.AutorizaSairLivre, M.AutorizaSairTempoHasValue AndAlso M.AutorizaSairTempo,
                                 M.AutorizaSairAlmocoHasValue AndAlso M.AutorizaSairAlmoco, M.AutorizaSairAcompanhadoHasValue AndAlso M.AutorizaSairAcompanhado,
                                 M.AutorizaSairIntervalosHasValue AndAlso M.AutorizaSairIntervalos, M.Extra)
        End Sub

        ''' <summary>
        ''' The same from a row of the exports' enrolment query (AutorizaLivre, AutorizaUltimoTempo,
        ''' AutorizaAlmoco, AutorizaSairAcompanhado, AutorizaSairIntervalos, Extra).
        ''' </summary>
        Public Shared Sub SetAutorizacoesSaida(u As WSUtilizador, dr As DataRow)
            SetAutorizacoesSaida(u, Data.DataRows.Try(Of Boolean)(dr, "AutorizaLivre", False), Data.DataRows.Try(Of Boolean)(dr, "AutorizaUltimoTempo", False),
                                 Data.DataRows.Try(Of Boolean)(dr, "AutorizaAlmoco", False), Data.DataRows.Try(Of Boolean)(dr, "AutorizaSairAcompanhado", False),
                                 Data.DataRows.Try(Of Boolean)(dr, "AutorizaSairIntervalos", False), Data.DataRows.Try(Of String)(dr, "Extra", ""))
        End Sub

        Private Shared Sub SetAutorizacoesSaida(u As WSUtilizador, Livre As Boolean, UltimoTempo As Boolean, Almoco As Boolean, Acompanhado As Boolean, Intervalos As Boolean, Extra As String)
            u.SaidaLivre = Livre
            u.SaidaUltimoTempo = UltimoTempo
            u.SaidaAcompanhado = Acompanhado
            u.SaidaIntervalos = Intervalos
            u.AutorizaSaidaAlmoco = Almoco
            If Almoco Then
                Dim dias = New BriteRix.GLOBAL_.DadosMatriculaExtra(Extra).SaidasParaAlmoco
                Dim dia = Function(d As DayOfWeek) dias IsNot Nothing AndAlso dias.ContainsKey(d) AndAlso dias(d)
                u.AutorizaSaidaAlmocoSeg = dia(DayOfWeek.Monday)
                u.AutorizaSaidaAlmocoTer = dia(DayOfWeek.Tuesday)
                u.AutorizaSaidaAlmocoQua = dia(DayOfWeek.Wednesday)
                u.AutorizaSaidaAlmocoQui = dia(DayOfWeek.Thursday)
                u.AutorizaSaidaAlmocoSex = dia(DayOfWeek.Friday)
                u.AutorizaSaidaAlmocoSab = dia(DayOfWeek.Saturday)
            End If
        End Sub

        ''' <summary>
        ''' Sends the enrolment's SASE tier: an empty tier, or one with no SIGE match, gets the school's
        ''' normal tier of the regular courses; nothing is sent when that is 0 too or the user has no id.
        ''' </summary>
        Public Shared Sub SetEscalao(ws As SIGE3WebServiceSoap, EscalaoSASE As Object, IDUser As ResultOfInt64, Equiv As DTOConfigEscalaoSIGE3, EscaloesSige As List(Of WSEscalao))
            Dim IDEscalao As Long = 0
            Dim escalao As String = If(EscalaoSASE Is Nothing OrElse EscalaoSASE Is DBNull.Value, "", CStr(EscalaoSASE))
            If Trim(escalao) <> "" Then IDEscalao = DaEscalaoSige(escalao, Equiv, EscaloesSige).ID
            If IDEscalao = 0 AndAlso Equiv IsNot Nothing Then IDEscalao = Equiv.PK_EscalaoSIGENormal_Regular
            If IDEscalao <> 0 AndAlso IDUser.Value <> 0 Then ws.SetEscalao(IDUser.Value, IDEscalao)
        End Sub

        ''' <summary>
        ''' The SIGE tier of a SASE tier: the school's saved equivalence first; then A/B/C (and POPH A/B)
        ''' by the SIGE name without "Escalão"; any other tier the normal one; then the SIGE name itself;
        ''' then the normal tier by id; else an empty tier (id 0).
        ''' </summary>
        Public Shared Function DaEscalaoSige(Escalao As String, Equiv As DTOConfigEscalaoSIGE3, EscaloesSige As List(Of WSEscalao)) As WSEscalao
            Dim IDEscalaoNormal As Long = 0
            If Equiv IsNot Nothing Then
                For Each e In Equiv.Lista_Escaloes
                    If e.Nome_EscalaoInovar = Escalao Then
                        Dim s = EscaloesSige.FirstOrDefault(Function(x) x.ID = e.PK_EscalaoSIGE)
                        If s IsNot Nothing Then Return s
                    End If
                Next
                IDEscalaoNormal = Equiv.PK_EscalaoSIGENormal_Regular
            End If
            Dim semPrefixo = Function(s As WSEscalao) UCase(Trim(Replace(Replace(s.Nome & "", "Escalão", ""), "Escalao", "")))
            Select Case UCase(Trim(Escalao))
                Case "A", "B", "C", "POPHA", "POPHB", "POPH A", "POPH B"
                    For Each s In EscaloesSige
                        If semPrefixo(s) = UCase(Trim(Escalao)) Then Return s
                    Next
                Case Else
                    For Each s In EscaloesSige
                        If {"NORMAL", "ORDINÁRIO", "ORDINARIO"}.Contains(semPrefixo(s)) AndAlso (IDEscalaoNormal = 0 OrElse s.ID = IDEscalaoNormal) Then Return s
                    Next
            End Select
            For Each s In EscaloesSige
                If UCase(s.Nome) = UCase(Escalao) Then Return s
            Next
            For Each s In EscaloesSige
                If s.ID = IDEscalaoNormal Then Return s
            Next
            Return New WSEscalao
        End Function

        ''' <summary>
        ''' Sends the student's photo to the SIGE user; a student without a photo (or whose photo is not
        ''' an image) is left as is. Not valid, with the student's process and name, when SIGE refuses it.
        ''' </summary>
        Public Shared Function SetFoto(ws As SIGE3WebServiceSoap, IDAluno As Integer, IDUser As Long, NumeroProcesso As Integer, Nome As String) As ValidationResult
            Dim foto As Byte() = Nothing
            Using rd As IDataReader = New SASE.ImagensService().DaFotoAluno(IDAluno)
                If rd.Read() AndAlso Not rd.IsDBNull(0) Then foto = CType(rd(0), Byte())
            End Using
            If foto Is Nothing OrElse Not foto.IsValidImage Then Return ValidationResult.ValidResult()
            Dim res = ws.AlterarFoto(New AlterarFotoRequest(IDUser, foto)).AlterarFotoResult
            If res IsNot Nothing AndAlso Not res.Ok Then
                Return ValidationResult.NotValidResult("#### Processo » " & NumeroProcesso & "; Nome » " & Nome & " #### (foto)" & vbCrLf & res.Message)
            End If
            Return ValidationResult.ValidResult()
        End Function

    End Class
End Namespace
