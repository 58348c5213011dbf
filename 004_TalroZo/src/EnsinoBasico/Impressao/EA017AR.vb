' Produces one exported report per enrollment of a class, each filled with the student's identity,
' address, guardian, photo, school and discipline data plus options taken from the caller's Input.
' Print selects the enrollments of the requested class, optionally narrowed to a set of students,
' then loads the related records for each one. It builds a report formula from them and exports it
' in the requested content type. The exported bytes are collected in enumeration order and
' returned together, so the caller gets one entry per matching enrollment.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Impressao
    Public Class EA017AR

        ''' <summary>
        ''' Options for one print run; every flag and text here is copied unchanged onto each
        ''' student's report formula.
        ''' </summary>
        Public Class Input

            Public Property Id As String
            Public Property ContentType As MilaLia.Core.Shared.DownloadContentType
            Public Property TurmaId As Integer
            ''' <summary>
            ''' Starts as an empty list, which Print treats as no student filter rather than as a
            ''' filter matching nobody.
            ''' </summary>
            Public Property AlunosId As New List(Of Integer)
            Public Property Comentario As String
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloObservacoes As String

            Public Property TextoRodape As String
            Public Property MostraAnoSeguinte As Boolean
            Public Property MudancaEscola As Boolean
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean

            Public Property MostraAutorizacaoSaida As Boolean

            Public Property MostraAutorizacaoSaida_Livre As Boolean
            Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
            Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean

            Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
            Public Property MostraAutorizacaoSaida_Furos As Boolean
            Public Property MostraAutorizacaoSaida_Intervalos As Boolean
        End Class

        ''' <summary>
        ''' Returns one byte array per enrollment found; if the query matches no enrollments, the
        ''' list comes back empty and no report is created.
        ''' </summary>
        Public Function Print(data As Input) As List(Of Byte())
            Dim allPdf As New List(Of Byte())
            Dim ed As New GalmelioDal.DALENSINOBASICO.MatriculaCollection()

            Dim query = GalmelioDal.DALENSINOBASICO.DB.Select().From(GalmelioDal.DALENSINOBASICO.Matricula.Schema).Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)

            ' The student filter is only added when ids were supplied, so an empty list prints
            ' every enrollment of the class.
            If data.AlunosId.Count > 0 Then

                query.And(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(data.AlunosId)

            End If

            ed = query.ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.MatriculaCollection)()
            Dim matServ As New MatriculaService()
            Dim utilServ As New GLOBAL_.UtilService()
            Dim serv As New TurmaServiceNovoLayout
            Dim impServ As New ImpressoesServiceNovoLayout()
            Dim matArtServ As New EnsinoArtistico.MatriculaArtisticoServiceNew()
            Dim isEseb As Dictionary(Of NivelEnsino, Boolean) = serv.VerificaAnoTurmaPelaTurma(data.TurmaId)

            For Each m In ed

                Dim dadosenc = matServ.DaDadosEncarregadoEducacaoPelaMatricula(m.Pk_Matricula)

                Dim ident As New GalmelioDal.DALIDENT.IdentAluno(m.Fk_Aluno)
                Dim cod As New GalmelioDal.DALMISI.T_Codigos_Postai(ident.Id_Codigo_Postal)
                Dim imgs = New GalmelioDal.DALIMAGENS.Imagem(GalmelioDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, m.Fk_Aluno)
                Dim tur = New GalmelioDal.DALENSINOBASICO.Turma(m.Fk_Turma)
                ' The regular school name stays an empty string when the lookup returns no rows.
                Dim dtEscola As DataTable = matArtServ.DaEscolaMisi(m.Fk_EscolaRegular)
                Dim strNomeEscola As String = ""
                If dtEscola.Rows.Count > 0 Then
                    strNomeEscola = DataRows.Try(dtEscola.Rows(0), "Nome", "")
                End If
                Dim turmaregular As String = m.TurmaRegular
                Dim anoRegular As String = New GalmelioDal.DALIDENT.NomeAnoEscolar(m.Fk_AnoRegular).NomeAbreviadoParaTurma
                Dim instrumento As String = New GalmelioDal.DALENSINOBASICO.Instrumento(m.Fk_Instrumento).Descricao
                Dim moradaNatAluno As DALDTOs.DTOMoradaNaturalidadeAluno = (New AlunoService()).Get_DadosMoradaNaturalidade(m.Fk_Aluno)

                Dim foto = imgs.ImagemX

                ' Only photos wider than 200 pixels are resized, passing 200 as the width and 0 as
                ' the height in JPEG format. A photo 640 pixels wide is replaced by the resized
                ' bytes, while one 150 pixels wide keeps its stored bytes.
                If foto IsNot Nothing AndAlso foto.Length > 0 Then

                    Using ms As New IO.MemoryStream(foto)
                        Using im As Image = Image.FromStream(ms)

                        If im.Width > 200 Then

                            foto = Images.ResizeAs(ms, ImageFormat.Jpeg, 200, 0)

                        End If

                        End Using

                    End Using

                End If

                ' The identity number is taken from the first available source in priority order:
                ' other document, BI, Cedula, then Passaporte. When none has a value, the field
                ' prints empty.
                Dim num As String = ""
                If Not String.IsNullOrEmpty(ident.OutroDocIdent) Then
                    num = ident.OutroDocIdent
                ElseIf ident.BiHasValue = True Then
                    num = ident.Bi
                ElseIf ident.Cedula IsNot DBNull.Value Then
                    num = ident.Cedula
                ElseIf ident.Passaporte IsNot DBNull.Value Then
                    num = ident.Passaporte
                End If

                Dim dv As String = ""

                ' The validity date is printed only when its year is after 1900, so default or
                ' placeholder dates leave the field blank.
                If ident.ValidadeDocIdent.Year > 1900 Then

                    dv = ident.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded()

                End If

                ' The designation of the enrollment's current level is later converted into the
                ' AnoAnterior shown on the report.
                Dim ano As String = utilServ.Get_DesignacaoAnoEscolar(m.Fk_Nivel, False)

                Dim discp = CursoArtisticoHelper.daDisciplinasAlunoMatricula(m.Pk_Matricula).ToTypedList(Of Relatorios.Alunos.AE017AR.Formula.Disciplina)()

                Dim rep As New Relatorios.Alunos.AE017AR()

                ' The phone falls back to TELEFONE1 only when the mobile is exactly an empty
                ' string. The school years are derived from the class's start year: a start year N
                ' gives "N/N+1" for the current year and "N+1/N+2" for the following one.
                Dim f As New Relatorios.Alunos.AE017AR.Formula With
                {
                    .Foto = foto,
                    .Comentario = data.Comentario,
                    .NumProcesso = ident.NumeroProcesso.ToString(),
                    .Naturalidade = moradaNatAluno.Naturalidade.Freguesia,
                    .ResidenciaAluno = ident.Residencia,
                    .LocalidadeAluno = cod.Localidade,
                    .TelefoneAluno = If(ident.Telemovel = "", ident.TELEFONE1, ident.Telemovel),
                    .Email = ident.Email,
                    .NomeEE = dadosenc.Nome,
                    .TelefoneEE = dadosenc.Telefone,
                    .NomeAluno = ident.Nome,
                    .BoletimNoTitulo = data.BoletimNoTitulo,
                    .AnoLectivo = tur.AnoLectivo & "/" & (tur.AnoLectivo + 1),
                    .AnoLectivoSeguinte = (tur.AnoLectivo + 1) & "/" & (tur.AnoLectivo + 2),
                    .TituloObservacoes = data.TituloObservacoes,
                    .Observacoes = data.TextoRodape,
                    .TurmaAnterior = tur.Designacao,
                    .Id = data.Id,
                    .NumBI = num,
                    .DataNascimento = ident.Nascimento.To_ddmmyyyy_ZeroPadded(),
                    .NomePai = ident.Pai,
                    .NomeMae = ident.Mae,
                    .NEE = m.AlunoComNEE,
                    .DataValidade = dv,
                    .NIF = ident.NFiscal,
                    .NISS = ident.SubsidioNumero,
                    .AnoAnterior = CursoArtisticoHelper.ConverteAnosGrau(ano),
                    .MudarDeEscola = data.MudancaEscola,
                    .CodigoPostal4 = cod.Codigo,
                    .CodigoPostal3 = cod.CP3,
                    .Parentesco = dadosenc.Parentesco,
                    .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                    .MostraAnoTurma = data.MostraAnoSeguinte,
                    .Disciplinas = discp,
                    .TurmaRegular = turmaregular,
                    .AnoRegular = anoRegular,
                    .escolaRegular = strNomeEscola,
                    .Instrumento = instrumento
                    }
                ' The next level is computed only when the following year is requested. The level
                ' rises by one only for the four listed result texts, so Fk_Nivel 3 with
                ' "Aprovado" becomes 4, while any other result keeps it at 3.
                If data.MostraAnoSeguinte Then

                    Dim resultEsc = m.TransitaExtenso
                    Dim nivelEscDest = m.Fk_Nivel
                    If resultEsc.IsIn("Aprovado", "Transita", "Apto", "Desenvolveu") Then nivelEscDest += 1

                    Dim anoSeg As String = utilServ.Get_DesignacaoAnoEscolar(nivelEscDest, False)

                End If

                ' The second argument is true only when the requested content type is PDF.
                rep.SetFormula(f, data.ContentType = MilaLia.Core.Shared.DownloadContentType.PDF)

                ' Each export is appended inside the loop, so the output order follows the
                ' enrollment collection returned by the query.
                allPdf.Add(rep.Export(data.ContentType))

            Next

            Return allPdf


        End Function
    End Class

End Namespace
