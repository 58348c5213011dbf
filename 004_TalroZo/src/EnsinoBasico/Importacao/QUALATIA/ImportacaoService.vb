Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA.DTO
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA.Identificacao

Namespace EnsinoBasico.Importacao.QUALATIA

    ''' <summary>
    ''' Imports the students' identification rows read by the importers (ImportadorDadosAlunosExcel, ...) into the
    ''' students' records (DALIDENT.IdentAluno).
    ''' </summary>
    Public Class ImportacaoService

        ''' <summary>
        ''' One line per row that was not imported (an error or a row not imported), as RegistoImportacao prints it;
        ''' "" when there is none.
        ''' </summary>
        Public Shared Function GetErrosRegistosPrettyPrint(registos As IEnumerable(Of RegistoImportacao)) As String
            ' A Nothing list gives "" instead of throwing; rows that are still to import or
            ' already imported are left out of the text.
            If registos Is Nothing Then Return ""
            Return String.Join(Environment.NewLine,
                               From r In registos
                               Where r.Estado = Status.Erro OrElse r.Estado = Status.NaoImportado
                               Select r.GetStatusPrettyPrint())
        End Function

        ''' <summary>
        ''' Imports each row still to import: the student is found by the field chosen (process number, archive number
        ''' - the row's process-number column -, name and birth date, or NIF); found, its identification is updated
        ''' with the row's filled values; not found, it is created with the next process number when criarSeNaoExistir
        ''' (else the row is not imported). Rows already in error are returned as they are.
        ''' </summary>
        Public Function ImportaRegistos(registos As IEnumerable(Of RegistoImportacao), actualizarPor As ActualizacaoPor, criarSeNaoExistir As Boolean,
                                        AnoLectivo As Integer, UserID As Integer, UserName As String, IP As String) As IEnumerable(Of RegistoImportacao)
            ' The audit string is built once and is used by every row's Save.
            Dim user As String = InovarDal.Utils.UtilService.BuildBySubSonic(UserName, IP)
            For Each r In registos
                ' Only rows still PorImportar and carrying data are touched; rows already
                ' Importado, NaoImportado or Erro keep their status and message, so a second call
                ' on the same rows does not import them again.
                If r.Estado <> Status.PorImportar OrElse r.Dados Is Nothing Then Continue For
                Try
                    ' ProcuraAluno throws when more than one student matches, and the Catch below
                    ' turns that into an Erro row, so one bad row does not stop the rows after it.
                    Dim aluno = ProcuraAluno(r.Dados, actualizarPor)
                    If aluno Is Nothing Then
                        If Not criarSeNaoExistir Then
                            r.Estado = Status.NaoImportado
                            r.Erro = "O aluno não existe."
                            Continue For
                        End If
                        aluno = New DALIDENT.IdentAluno()
                        ' Updating by process number with a row number of 1234 that found no
                        ' student creates the student with 1234. Updating by archive number, NIF
                        ' or name, or with a number of 0, takes ProximoNumeroProcesso (a highest
                        ' stored number of 870 gives 871).
                        aluno.NumeroProcesso = If(actualizarPor = ActualizacaoPor.Processo AndAlso r.Dados.NumeroProcesso > 0,
                                                  r.Dados.NumeroProcesso, ProximoNumeroProcesso())
                    End If
                    ' A new student has only its process number at this point; PreencheAluno
                    ' writes only the row's non-empty values, so an existing student keeps its
                    ' other stored values.
                    PreencheAluno(aluno, r.Dados)
                    aluno.Save(user)
                    r.Estado = Status.Importado
                    ' The message is cleared so that a row that failed earlier and then imported
                    ' shows no old error.
                    r.Erro = ""
                Catch ex As Exception
                    r.Estado = Status.Erro
                    r.Erro = ex.Message
                End Try
            Next
            ' The rows are changed in place and the same sequence is returned, ready for
            ' GetErrosRegistosPrettyPrint.
            Return registos
        End Function

        ''' <summary>
        ''' Returns Nothing when the chosen field is empty or 0, so a blank value never matches
        ''' every student with a blank field.
        ''' </summary>
        Private Shared Function ProcuraAluno(dados As Aluno, actualizarPor As ActualizacaoPor) As DALIDENT.IdentAluno
            Dim q = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).From(DALIDENT.IdentAluno.Schema)
            Select Case actualizarPor
                Case ActualizacaoPor.Processo
                    If dados.NumeroProcesso <= 0 Then Return Nothing
                    q.Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(dados.NumeroProcesso)
                Case ActualizacaoPor.Arquivo
                    ' Updating by archive number compares the row's process-number value with the
                    ' student's Id_Arquivo.
                    If dados.NumeroProcesso <= 0 Then Return Nothing
                    q.Where(DALIDENT.IdentAluno.Columns.Id_Arquivo).IsEqualTo(dados.NumeroProcesso)
                Case ActualizacaoPor.NIF
                    If dados.NIF <= 0 Then Return Nothing
                    q.Where(DALIDENT.IdentAluno.Columns.NFiscal).IsEqualTo(dados.NIF)
                Case Else
                    ' Name and birth date are both needed; the name is trimmed and only the date
                    ' part of the birth date is compared.
                    If String.IsNullOrWhiteSpace(dados.Nome) OrElse Not dados.DataNascimento.HasValue Then Return Nothing
                    q.Where(DALIDENT.IdentAluno.Columns.Nome).IsEqualTo(dados.Nome.Trim()) _
                     .And(DALIDENT.IdentAluno.Columns.Nascimento).IsEqualTo(dados.DataNascimento.Value.Date)
            End Select
            ' 0 rows gives Nothing (create or NaoImportado), 1 row loads that student, and more
            ' than 1 row throws.
            Dim dt = q.ExecuteDataSet().Tables(0)
            ' Two students matching the same row leave it to be resolved by hand.
            If dt.Rows.Count <> 1 Then
                If dt.Rows.Count > 1 Then Throw New InvalidOperationException("Existe mais do que um aluno com estes dados.")
                Return Nothing
            End If
            ' The full record is loaded by the key that the query returned.
            Return New DALIDENT.IdentAluno(dt.Rows(0).Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0))
        End Function

        Private Shared Function ProximoNumeroProcesso() As Integer
            ' The highest stored process number plus 1; ISNULL makes an empty table give 1.
            Return DALIDENT.DB.Select("ISNULL(MAX(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & "), 0) + 1").From(DALIDENT.IdentAluno.Schema).ExecuteScalar(Of Integer)()
        End Function

        ' The row's values that are the student's own identification columns; an empty value leaves the stored one.
        Private Shared Sub PreencheAluno(a As DALIDENT.IdentAluno, d As Aluno)
            ' Each helper writes only a value it accepts: text that is not blank (trimmed), a date
            ' that has a value and is after Date.MinValue, or a number above 0. Because of this an
            ' import can fill or change a stored value but never clear one.
            Dim texto = Sub(valor As String, atribui As Action(Of String))
                            If Not String.IsNullOrWhiteSpace(valor) Then atribui(valor.Trim())
                        End Sub
            Dim data = Sub(valor As Date?, atribui As Action(Of Date))
                           If valor.HasValue AndAlso valor.Value > Date.MinValue Then atribui(valor.Value)
                       End Sub
            Dim numero = Sub(valor As Integer, atribui As Action(Of Integer))
                             If valor > 0 Then atribui(valor)
                         End Sub
            texto(d.Nome, Sub(v) a.Nome = v)
            data(d.DataNascimento, Sub(v) a.Nascimento = v)
            texto(d.NumeroDocIdent, Sub(v) a.OutroDocIdent = v)
            data(d.ValidadeBI, Sub(v) a.ValidadeDocIdent = v)
            texto(d.Morada, Sub(v) a.Residencia = v)
            texto(d.Sexo, Sub(v) a.Sexo = v)
            numero(d.NIF, Sub(v) a.NFiscal = v)
            texto(d.Email, Sub(v) a.Email = v)
            texto(d.EmailInstitucional, Sub(v) a.EmailInstitucional = v)
            texto(d.Telefone, Sub(v) a.TELEFONE1 = v)
            texto(d.Telemovel, Sub(v) a.Telemovel = v)
            ' NumSigo goes through UtilService.CInteger first and is written only when the result
            ' is above 0.
            numero(UtilService.CInteger(d.NumSigo), Sub(v) a.NumSigo = v)
            texto(d.NumUnicoAluno, Sub(v) a.NumUnicoMISI = v)
            texto(d.NIB, Sub(v) a.Nib = v)
            texto(d.IBAN, Sub(v) a.Iban = v)
            texto(d.Swift_Bic, Sub(v) a.Swift_Bic = v)
            texto(d.N_Benef, Sub(v) a.N_Benef = v)
            texto(d.PaiNome, Sub(v) a.Pai = v)
            data(d.PaiDataNascimento, Sub(v) a.DataNascimento_Pai = v)
            texto(d.PaiNumeroDocIdent, Sub(v) a.DocIdent_Pai = v)
            texto(d.PaiMorada, Sub(v) a.MoradaPai = v)
            texto(d.PaiEmail, Sub(v) a.Email_Pai = v)
            texto(d.PaiTelemovel, Sub(v) a.Telemovel_Pai = v)
            numero(d.PaiNIF, Sub(v) a.NFiscalPAI = v)
            texto(d.MaeNome, Sub(v) a.Mae = v)
            data(d.MaeDataNascimento, Sub(v) a.DataNascimento_Mae = v)
            texto(d.MaeNumeroDocIdent, Sub(v) a.DocIdent_Mae = v)
            texto(d.MaeMorada, Sub(v) a.MoradaMae = v)
            texto(d.MaeEmail, Sub(v) a.Email_Mae = v)
            texto(d.MaeTelemovel, Sub(v) a.Telemovel_Mae = v)
            numero(d.MaeNIF, Sub(v) a.NFiscalMAE = v)
        End Sub

    End Class

End Namespace
