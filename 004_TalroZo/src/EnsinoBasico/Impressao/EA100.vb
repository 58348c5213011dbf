' Builds one report book with an EA100 page for each enrolment in a class, optionally limited to
' chosen students, and exports it in the requested content type. Print queries the enrolments,
' then for each one loads the student, postal code, photo, class and birthplace data. It shrinks
' wide photos, picks an identity document and fills a formula object, which becomes one page. The
' caller's Input options are copied unchanged into every page.
Imports System.Drawing.Imaging
Imports System.IO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports TalroZo.GLOBAL_
Imports Relatorios.Alunos
Imports Telerik.Reporting

Namespace EnsinoBasico.Impressao
    Public Class EA100
        ''' <summary>
        ''' Options for Print. An empty AlunosId means every enrolment of TurmaId is printed.
        ''' </summary>
        Public Class Input

            Public Property Id As String

            Public Property ContentType As DownloadContentType

            Public Property TurmaId As Integer

            ''' <summary>
            ''' Starts as an empty list, so the Count check in Print works when the caller never
            ''' sets it.
            ''' </summary>
            Public Property AlunosId As New List(Of Integer)

            Public Property Comentario As String

            Public Property BoletimNoTitulo As Boolean

            Public Property TituloObservacoes As String

            Public Property TextoRodape As String

            Public Property MostraAnoSeguinte As Boolean

            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
        End Class


        Public Function Print(data As Input) As Byte()
            Dim q = New SubSonic.SqlQuery(GalmelioDal.DALENSINOBASICO.DB.Select) _
                .From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
                .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)

            ' With an empty list there is no filter and the whole class prints. Otherwise an IN
            ' restriction on student ids is ANDed with the class condition.
            If data.AlunosId.Count > 0 Then
                q.And(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            End If
            ' The query sets no ordering, so pages follow the order of the returned collection.
            Dim matriculas = q.ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.MatriculaCollection)()


            ' Collects one page per enrolment and is exported only once, after the loop.
            Dim rbEB100 As New Telerik.Reporting.ReportBook
            Dim dtService As New TurmaService
            Dim matService As New MatriculaService
            Dim utilService As New UtilService
            Dim importService As New ImpressoesServiceNovoLayout

            For Each item In matriculas
                Dim aluno As New GalmelioDal.DALIDENT.IdentAluno(item.Fk_Aluno)
                Dim morada As New GalmelioDal.DALMISI.T_Codigos_Postai(aluno.Id_Codigo_Postal)

                Dim imgs As New GalmelioDal.DALIMAGENS.Imagem(GalmelioDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, item.Fk_Aluno)

                Dim turma As New GalmelioDal.DALENSINOBASICO.Turma(item.Fk_Turma)
                Dim naturalidadeService As New AlunoService
                Dim dto As DALDTOs.DTOMoradaNaturalidadeAluno = naturalidadeService.Get_DadosMoradaNaturalidade(item.Fk_Aluno)

                ' Photos that are Nothing or empty skip the resize block and are passed on as they
                ' are.
                Dim aFoto = imgs.ImagemX
                If aFoto IsNot Nothing AndAlso aFoto.Length > 0 Then
                    Using ms As New MemoryStream(aFoto)
                        Using fullImg As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                        ' Only images wider than 200 pixels are replaced. A 640-wide photo becomes
                        ' the ResizeAs output as JPEG with 200 and 0 passed as size arguments,
                        ' while a 150-wide photo keeps its original bytes.
                        If fullImg.Width > 200 Then
                            aFoto = Images.ResizeAs(ms, ImageFormat.Jpeg, 200, 0)
                        End If
                        End Using
                    End Using
                End If

                ' Document priority is OutroDocIdent, then Bi, then Cedula, then Passaporte. When
                ' none is present the field stays an empty string.
                Dim current_doc = ""
                If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then
                    current_doc = aluno.OutroDocIdent
                Else
                    If aluno.BiHasValue Then
                        current_doc = CStr(aluno.Bi)
                    ElseIf Not aluno.Cedula Is DBNull.Value Then
                        current_doc = aluno.Cedula
                    ElseIf Not aluno.Passaporte Is DBNull.Value Then
                        current_doc = aluno.Passaporte
                    End If
                End If
                Dim current_doc_validade = ""
                ' The validity date is shown only when its year is after 1900, so a default or
                ' sentinel date prints as blank.
                If aluno.ValidadeDocIdent.Year > 1900 Then
                    current_doc_validade = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
                End If

                ' The result is indexed by the keys "LEI" and "LEII", which fill the matching
                ' formula fields below.
                Dim daDados = importService.DaDadosParaEB017eEB100(item.Pk_Matricula)

                Dim rEb100 As New Relatorios.Alunos.EA100
                Dim instrumento = (New GalmelioDal.DALENSINOBASICO.Instrumento(item.Fk_Instrumento)).Descricao
                ' An AnoLectivo value of N gives AnoLetivo "N/N+1" and AnoLetivoSeguinte
                ' "N+1/N+2". The telephone uses Telemovel unless it is an empty string, in which
                ' case it falls back to TELEFONE1.
                Dim f As New Relatorios.Alunos.EA100.Formula() With {
                    .Foto = aFoto,
                    .Comentario = data.Comentario,
                    .NumProcesso = aluno.NumeroProcesso.ToString(),
                    .Naturalidade = dto.Naturalidade.Freguesia,
                    .ResidenciaAluno = aluno.Residencia,
                    .LocalidadeAluno = morada.Localidade,
                    .TelefoneAluno = If(aluno.Telemovel = "", aluno.TELEFONE1, aluno.Telemovel),
                    .Email = aluno.Email,
                    .NomeAluno = aluno.Nome,
                    .BoletimNoTitulo = data.BoletimNoTitulo,
                    .AnoLetivo = String.Join("/", turma.AnoLectivo, turma.AnoLectivo + 1),
                    .AnoLetivoSeguinte = String.Join("/", turma.AnoLectivo + 1, turma.AnoLectivo + 2),
                    .TituloObservacoes = data.TituloObservacoes,
                    .TurmaAnterior = turma.Designacao,
                    .Id = data.Id,
                    .NumBI = current_doc,
                    .DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded,
                    .NomePai = aluno.Pai,
                    .NomeMae = aluno.Mae,
                    .NEE = item.AlunoComNEE,
                    .DataValidadeBI = current_doc_validade,
                    .NIF = CStr(aluno.NFiscal),
                    .NISS = aluno.SubsidioNumero,
                    .LEI = daDados("LEI"),
                    .LEII = daDados("LEII"),
                    .MostrarDadosAnoSeguinte = data.MostraAnoSeguinte,
                    .AnoAnterior = dtService.DaNomeAnoTurma(item.Fk_Turma),
                    .Transitou = matService.VerificaAlunoTransitouPelaMatricula(item.Pk_Matricula),
                    .TextoRodape = data.TextoRodape,
                    .CodigoPostal4 = morada.Codigo,
                    .CodigoPostal3 = morada.CP3,
                    .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                    .Instrumento = instrumento
                }
                ' The formula must be set on the report before the report is added as a page, so
                ' the page carries this student's data.
                rEb100.SetFormula(f)
                rbEB100.AddPage(rEb100)
            Next
            ' Produces the bytes of the whole book in the format chosen by the caller. With no
            ' matching enrolments the book has no pages.
            Return rbEB100.Export(data.ContentType)
        End Function
    End Class
End Namespace
