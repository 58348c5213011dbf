' Produces one printable document for a class by building one AE007 report per enrolment and
' collecting them in a single ReportBook. Print first selects the class's Matricula rows,
' optionally narrowed to chosen students. For each row it loads the student, postal code, photo,
' class, level name, birthplace and guardian data, then fills the report's Formula with these
' values and the caller's options. The whole book is exported once, in the requested content type,
' after the loop.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarDal.DALMISI
Imports InovarDal.DALSEC
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Reporting
Imports Relatorios.Alunos
Imports SubSonic
Imports Telerik.Reporting

Namespace EnsinoBasico.Impressao
    Public Class EA007

        ''' <summary>
        ''' Caller options for one print run; an empty AlunosId means every student enrolled in
        ''' TurmaId, and MostraMoral reaches the report inverted as SuprimeMoral.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property ContentType As MilaLia.Core.Shared.DownloadContentType
            Public Property TurmaId As Integer
            Public Property AlunosId As New List(Of Integer)
            Public Property Comentario As String

            Public Property MostraMoral As Boolean
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloObservacoes As String
            Public Property TextoRodape As String
            Public Property MudarEscola As Boolean
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
        End Class


        Public Function Print(ByVal data As Input) As Byte()
            Dim qAlunos As SqlQuery = DALENSINOBASICO.DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)
            ' The extra IN filter is added only for a non-empty list, so an empty list leaves just
            ' the class filter.
            If data.AlunosId.Count > 0 Then
                qAlunos.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            End If
            Dim alunos = qAlunos.ExecuteAsCollection(Of DALENSINOBASICO.MatriculaCollection)()

            Dim _reportBook = New ReportBook
            Dim _alunoService = New AlunoService
            Dim turmaSVC As New TurmaServiceNovoLayout
            Dim matSVC As New MatriculaService

            ' Evaluated once per class outside the loop because every enrolment shares TurmaId;
            ' the result is indexed by NivelEnsino for the PreEscolar flag.
            Dim _PorFaseAno = turmaSVC.VerificaAnoTurmaPelaTurma(data.TurmaId)
            For Each item In alunos
                ' Guardian data is looked up by the enrolment key, not by the student key.
                Dim EncEdnc = matSVC.DaDadosEncarregadoEducacaoPelaMatricula(item.Pk_Matricula)

                Dim aluno = New DALIDENT.IdentAluno(item.Fk_Aluno)
                Dim cpostal = New T_Codigos_Postai(aluno.Id_Codigo_Postal)
                Dim foto = New Imagem(Imagem.Columns.Fk_Aluno, item.Fk_Aluno)
                Dim turmaAluno = New Turma(item.Fk_Turma)

                Dim nome_AnoEscolar = New NomeAnoEscolar(item.Fk_Nivel)

                Dim n = _alunoService.Get_DadosMoradaNaturalidade(item.Fk_Aluno)
                Dim naturalidade = n.Naturalidade

                Dim imagemBytes = foto.ImagemX
                ' A missing or zero-length photo skips resizing and reaches the report unchanged.
                If imagemBytes IsNot Nothing AndAlso imagemBytes.Length > 0 Then
                    Using ms = New IO.MemoryStream(imagemBytes)
                        Using py = System.Drawing.Image.FromStream(ms)
                            ' Only photos wider than 200 pixels are re-encoded as JPEG through
                            ' ResizeAs with width 200 and height argument 0; narrower images keep
                            ' their original bytes and format.
                            If py.Width > 200 Then
                                imagemBytes = ms.ResizeAs(System.Drawing.Imaging.ImageFormat.Jpeg, 200, 0)
                            End If
                        End Using
                    End Using
                End If

                ' A fresh report object per enrolment, so Formula values never carry over between
                ' students.
                Dim report = New Relatorios.Alunos.AE007
                Dim disciplinas As List(Of Relatorios.Alunos.AE007.Formula.Disciplina) = CursoArtisticoHelper.daDisciplinasAlunoMatricula(item.Pk_Matricula).ToTypedList(Of Relatorios.Alunos.AE007.Formula.Disciplina)()

                Dim _instrumento As String = New DALENSINOBASICO.Instrumento(item.Fk_Instrumento).Descricao
                ' School years are rendered from the class's AnoLectivo; for AnoLectivo = 10, the
                ' current year is "10/11" and the next is "11/12".
                report.SetFormula(New Relatorios.Alunos.AE007.Formula() With {
                    .Foto = imagemBytes,
                    .Comentario = data.Comentario,
                    .NumProcesso = aluno.NumeroProcesso.ToString(),
                    .DistritoNaturalidade = naturalidade.Distrito,
                    .ConcelhoNaturalidade = naturalidade.Concelho,
                    .FreguesiaNaturalidade = naturalidade.Freguesia,
                    .ResidenciaAluno = aluno.Residencia,
                    .LocalidadeAluno = cpostal.Localidade,
                    .AlunoNEE = item.AlunoComNEE,
                    .TelefoneAluno = aluno.TELEFONE1,
                    .TelemovelAluno = aluno.Telemovel,
                    .EmailAluno = aluno.Email,
                    .NomeEE = EncEdnc.Nome,
                    .ResidenciaEE = EncEdnc.Residencia,
                    .LocalidadeEE = EncEdnc.Localidade,
                    .TelefoneEE = EncEdnc.Telefone,
                    .TelemovelEE = EncEdnc.Telemovel,
                    .EmailEE = EncEdnc.Email,
                    .NomeAluno = aluno.Nome,
                    .SuprimeMoral = Not data.MostraMoral,
                    .BoletimNoTitulo = data.BoletimNoTitulo,
                    .AnoLectivoCorrente = String.Join(Of Integer)("/", {turmaAluno.AnoLectivo, turmaAluno.AnoLectivo + 1}),
                    .AnoLectivoSeguinte = String.Join(Of Integer)("/", {turmaAluno.AnoLectivo + 1, turmaAluno.AnoLectivo + 2}),
                    .TituloObservacoes = data.TituloObservacoes,
                    .TextoRodape = data.TextoRodape,
                    .AnoAnterior = nome_AnoEscolar.NomeAbreviadoParaTurma,
                    .TurmaAnterior = turmaAluno.Designacao,
                    .Id = data.Id,
                    .NIFEE = EncEdnc.Nif.ToString(),
                    .PreEscolar = _PorFaseAno(EnsinoBasico.NivelEnsino.Pre),
                    .PriAno = item.Fk_Nivel = 5,
                    .SegAno = item.Fk_Nivel = 6,
                    .TerAno = item.Fk_Nivel = 7,
                    .MudarDeEscola = data.MudarEscola,
                    .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                    .instrumento = _instrumento,
                    .Disciplinas = disciplinas
                    })
                ' Pages follow the order in which the enrolment query returned its rows.
                _reportBook.AddPage(report)
            Next

            ' Export happens once for the whole book; with no matching enrolments the book has no
            ' pages.
            Return _reportBook.Export(data.ContentType)
        End Function
    End Class
End Namespace
