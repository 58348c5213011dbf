Imports ServiceStack

Namespace Importacao.MatriculaElectronica
    ''' <summary>
    ''' What the imports of electronic enrolments share: the log of the students an import created or updated, and
    ''' whether it also set their family allowance and support levels.
    ''' </summary>
    Public Class ServiceBase

        Public Shared Sub SetLogImportacaoEscalao(dados As LogImportacaoComAbonoEscalao, user As String, ip As String)
            Dim log As New EnsinoBasico.LogService(user, ip)
            log.SetLog("5B0E2C71-8F3A-4D6E-A1C9-7E4B2D9F6A35", dados.ToJson, Nothing, "")
        End Sub

        ''' <summary>
        ''' The family allowance level (Item1, 0 when none) and the school social support level it gives (Item2: A for
        ''' the 1st level, B for the 2nd, C for the 3rd, "" otherwise, as the school support rules tie them) of the
        ''' portal's allowance text ("1", "2.º escalão", "Escalão 3", ...).
        ''' </summary>
        Public Shared Function GetAbono_E_ASE(m As DTO.Matricula) As Tuple(Of Integer, String)
            Dim texto = If(m.EscalaoAbonoFamilia, "")
            Dim digitos = New String(texto.SkipWhile(Function(c) Not Char.IsDigit(c)).TakeWhile(Function(c) Char.IsDigit(c)).ToArray())
            Dim escalao As Integer = 0
            Integer.TryParse(digitos, escalao)
            Dim ase = ""
            Select Case escalao
                Case 1 : ase = "A"
                Case 2 : ase = "B"
                Case 3 : ase = "C"
            End Select
            Return Tuple.Create(escalao, ase)
        End Function

        ''' <summary>
        ''' The portal's photo (base64 text, or a data URL) as image bytes, checked to be an image; not valid, with the
        ''' reason, when it is not.
        ''' </summary>
        Public Shared Function AjustarFoto(fotoBase64 As String) As ValidationResult(Of Byte())
            Dim texto = If(fotoBase64, "").Trim()
            Dim virgula = texto.IndexOf(","c)
            If texto.StartsWith("data:", StringComparison.OrdinalIgnoreCase) AndAlso virgula > 0 Then texto = texto.Substring(virgula + 1)
            Dim bytes As Byte()
            Try
                bytes = Convert.FromBase64String(texto)
            Catch ex As FormatException
                Return ValidationResult(Of Byte()).NotValidResult("A fotografia recebida não é válida.", Nothing)
            End Try
            Try
                Using ms As New IO.MemoryStream(bytes)
                    Using img = Drawing.Image.FromStream(ms)
                    End Using
                End Using
            Catch ex As ArgumentException
                Return ValidationResult(Of Byte()).NotValidResult("A fotografia recebida não é uma imagem.", Nothing)
            End Try
            Return ValidationResult(Of Byte()).ValidResult(bytes)
        End Function

        ''' <summary>The portal's dates (dd/MM/yyyy, dd-MM-yyyy or yyyy-MM-dd); 1 January 1900 (no date) otherwise.</summary>
        Public Shared Function ParseData(texto As String) As Date
            Dim d As Date
            If Date.TryParseExact(If(texto, "").Trim(), {"dd/MM/yyyy", "dd-MM-yyyy", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "dd/MM/yyyy HH:mm:ss"},
                                  Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
            Return New Date(1900, 1, 1)
        End Function

        ''' <summary>The postal code's id (CP4-CP3) in the MISI table; 0 when it is not there.</summary>
        Protected Shared Function DaIdCodigoPostal(cp4 As String, cp3 As String) As Integer
            If String.IsNullOrWhiteSpace(cp4) Then Return 0
            Dim cp = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.T_Codigos_Postai.Schema) _
                     .Where(InovarDal.DALMISI.T_Codigos_Postai.Columns.Codigo).IsEqualTo(cp4.Trim()) _
                     .And(InovarDal.DALMISI.T_Codigos_Postai.Columns.CP3).IsEqualTo(If(cp3, "").Trim()) _
                     .ExecuteSingle(Of InovarDal.DALMISI.T_Codigos_Postai)()
            Return If(cp Is Nothing, 0, cp.Pk_T_Codigos_Postais)
        End Function

        Protected _hTipoDoc As Dictionary(Of Integer, Integer)

        ''' <summary>Loads what the identification of the applications reads for all of them (the document types).</summary>
        Protected Sub PreencheDicionarios(ByRef matriculas As List(Of DTO.Matricula))
            _hTipoDoc = MatriculasBaseBase.DaTipoDoc()
        End Sub

        ''' <summary>The identity document type of the portal's id (0 when unknown).</summary>
        Protected Function DaIdTipoDoc(idDocPortal As Integer) As Integer
            If _hTipoDoc Is Nothing Then _hTipoDoc = MatriculasBaseBase.DaTipoDoc()
            Return If(_hTipoDoc.ContainsKey(idDocPortal), _hTipoDoc(idDocPortal), 0)
        End Function

        ''' <summary>
        ''' The application's student in the identification records: a known student (Aluno_PK_Aluno) gets the
        ''' application's data when updateIdent is set; an unknown one is created with it (and Aluno_PK_Aluno set). A
        ''' new student takes the next process number (the highest plus one) when atribuiNumeroProcesso is set, and
        ''' otherwise keeps the one the application gives (the years whose students are told apart by it).
        ''' </summary>
        Protected Sub GaranteIdentificacao(ByRef m As DTO.Matricula, user As String, ip As String, pkEscola As Integer, updateIdent As Boolean, userId As Integer, atribuiNumeroProcesso As Boolean)
            Dim aluno As InovarDal.DALIDENT.IdentAluno
            If m.Aluno_PK_Aluno > 0 Then
                If Not updateIdent Then Exit Sub
                aluno = New InovarDal.DALIDENT.IdentAluno(m.Aluno_PK_Aluno)
                If aluno.IsNew Then Exit Sub
            Else
                aluno = New InovarDal.DALIDENT.IdentAluno()
                aluno.Fk_Escola = pkEscola
                If atribuiNumeroProcesso OrElse m.Aluno_Processo <= 0 Then
                    aluno.NumeroProcesso = InovarDal.DALIDENT.DB.Select("MAX(" & InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso & ")") _
                                           .From(InovarDal.DALIDENT.IdentAluno.Schema).ExecuteScalar(Of Integer)() + 1
                Else
                    aluno.NumeroProcesso = m.Aluno_Processo
                End If
            End If

            If Not String.IsNullOrWhiteSpace(m.Aluno_NomeProprio) Then aluno.Nome = m.Aluno_NomeProprio.Trim()
            If Not String.IsNullOrWhiteSpace(m.Aluno_Sexo) Then aluno.Sexo = m.Aluno_Sexo.Trim()
            Dim nascimento = ParseData(m.Aluno_DataNascimento)
            If nascimento.Year > 1900 Then aluno.Nascimento = nascimento
            If Not String.IsNullOrWhiteSpace(m.Aluno_Residencia) Then aluno.Residencia = m.Aluno_Residencia
            Dim idCp = DaIdCodigoPostal(m.Aluno_CP4, m.Aluno_CP3)
            If idCp > 0 Then aluno.Id_Codigo_Postal = idCp
            If Not String.IsNullOrWhiteSpace(m.Aluno_Doc) Then aluno.OutroDocIdent = m.Aluno_Doc.Trim()
            Dim idTipoDoc = DaIdTipoDoc(m.Aluno_ID_Doc)
            If idTipoDoc > 0 Then aluno.Id_TipoDocIdent = idTipoDoc
            Dim validade = ParseData(m.Aluno_ValidadeDoc)
            If validade.Year > 1900 Then aluno.ValidadeDocIdent = validade
            If m.Aluno_NIF > 0 Then aluno.NFiscal = m.Aluno_NIF
            If Not String.IsNullOrWhiteSpace(m.Aluno_NumBeneficiario) Then aluno.N_Benef = m.Aluno_NumBeneficiario
            If Not String.IsNullOrWhiteSpace(m.Aluno_NumSubsidio) Then aluno.SubsidioNumero = m.Aluno_NumSubsidio
            If Not String.IsNullOrWhiteSpace(m.Aluno_Email) Then aluno.Email = m.Aluno_Email
            If Not String.IsNullOrWhiteSpace(m.Aluno_Telf) Then aluno.TELEFONE1 = m.Aluno_Telf
            If Not String.IsNullOrWhiteSpace(m.Aluno_Telm) Then aluno.Telemovel = m.Aluno_Telm

            aluno.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            m.Aluno_PK_Aluno = aluno.Pk_IdentAluno
            If m.Aluno_Processo <= 0 Then m.Aluno_Processo = aluno.NumeroProcesso
        End Sub

    End Class
End Namespace
