' Builds one combined report for the enrolments (matriculas) of a class. Print queries the
' matriculas, and for each one gathers student, guardian, address, photo, instrument and
' regular-school data into a Relatorios.Alunos.EA007AR.Formula. Each filled report is added as a
' page to a single Telerik ReportBook. The book is exported once at the end in the requested
' content type. The nested Input class carries the class id, the optional student filter, and the
' texts and flags copied into every page.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALPROCESSOS
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarDal.DALMISI
Imports MilaLia.Utilizadores
Imports System.Data
Imports System.Linq
Imports TalroZo.Enums_
Imports MilaLia.Avaliacoes
Imports System.Collections.Generic
Imports SubSonic
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.ReciboUtil
Imports TalroZo.DALDTOs
Imports InovarDal.DALAPOIOS.CONTABILIDADE
Imports InovarDal.DALPROCESSOS.MENSALIDADES
Imports TalroZo.DADOS_
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Auxilio
Imports TalroZo.FATURACAO.DTOs
Imports TalroZo.DayZero
Imports InovarDal.DALAPOIOS
Imports TalroZo.Utilizadores
Imports i9.Services
Imports InovarDal.DALAVALIACOES
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo._Enums
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Threading
Imports MilaLia.Reporting
Imports InovarDal

Namespace EnsinoBasico.Impressao


    Public Class EA007AR

        ''' <summary>
        ''' Returns the bytes of one exported document holding a page per matricula, in the order
        ''' the query returns them; when no matricula matches, the loop does not run and the book is
        ''' exported with no pages.
        ''' </summary>
        Public Function Print(data As Input) As Byte()
            '==================================================================================
            '1. OBTEM DADOS
            '==================================================================================
            Dim qy As SqlQuery = DALENSINOBASICO.DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)
            ' An empty AlunosId means every matricula of the class; otherwise a Fk_Aluno IN filter
            ' is ANDed to the class condition, so ids of students outside the class match nothing.
            If data.AlunosId.Count > 0 Then
                qy.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            End If
            Dim matriculas As MatriculaCollection = qy.ExecuteAsCollection(Of MatriculaCollection)()

            Dim resBook = New Telerik.Reporting.ReportBook

            Dim servTurma As New TurmaServiceNovoLayout
            Dim servMatricula As New MatriculaService

            Dim anovalidade As Dictionary(Of NivelEnsino, Boolean) = servTurma.VerificaAnoTurmaPelaTurma(data.TurmaId)

            Dim _matriculaArtisticoService = New EnsinoArtistico.MatriculaArtisticoServiceNew()

            '==================================================================================
            '2. CRIA RELATÓRIO
            '==================================================================================

            For Each mat As Matricula In matriculas

                Dim dtoEe As DTOEncEducacao = servMatricula.DaDadosEncarregadoEducacaoPelaMatricula(mat.Pk_Matricula)
                Dim aluno As IdentAluno = New IdentAluno(mat.Fk_Aluno)
                Dim codPos As New T_Codigos_Postai(aluno.Id_Codigo_Postal)
                Dim imagemAluno As New Imagem(Imagem.Columns.Fk_Aluno, mat.Fk_Aluno)
                Dim turmaMatricula As Turma = New Turma(mat.Fk_Turma)
                Dim designacao As New NomeAnoEscolar(mat.Fk_Nivel)

                Dim servAluno As New AlunoService
                Dim dtoMoradaNaturalidade As DTOMoradaNaturalidadeAluno = servAluno.Get_DadosMoradaNaturalidade(mat.Fk_Aluno)
                Dim naturalidade As DTOMoradaNaturalidadeAluno_Naturalidade = dtoMoradaNaturalidade.Naturalidade

                Dim foto As Byte() = imagemAluno.ImagemX
                ' The photo is re-encoded only when its width exceeds 200 pixels; narrower or
                ' missing photos pass through unchanged. The resize reads from the same
                ' MemoryStream, so it must run inside both Using blocks, before the stream is
                ' disposed.
                If Not foto Is Nothing AndAlso foto.Length > 0 Then
                    Using ms As IO.MemoryStream = New IO.MemoryStream(foto)
                        Using telerikImage As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                        If telerikImage.Width > 200 Then
                            foto = MilaLia.Core.Extensions.Images.ResizeAs(ms, System.Drawing.Imaging.ImageFormat.Jpeg, 200, 0)
                        End If
                        End Using
                    End Using
                End If

                '"Cria PDF Report"
                Dim rptBoletim As New Relatorios.Alunos.EA007AR
                Dim formula As Relatorios.Alunos.EA007AR.Formula

                'Os cursos de música devem mostrar sempre o instrumento e não o da escola regular (caso haja)

                Dim listaDisciplinas As List(Of Relatorios.Alunos.EA007AR.Formula.Disciplina) = CursoArtisticoHelper.daDisciplinasAlunoMatricula(mat.Pk_Matricula).ToTypedList(Of Relatorios.Alunos.EA007AR.Formula.Disciplina)()
                ' Loads the Instrumento row for the matricula's Fk_Instrumento only to read its
                ' Descricao, which fills the instrumento field of the page.
                Dim _instrumentoDescricao As String = New DALENSINOBASICO.Instrumento(mat.Fk_Instrumento).Descricao
                Dim listaConta As DataTable = _matriculaArtisticoService.DaEscolaMisi(mat.Fk_EscolaRegular)
                Dim escolaDescricao As String = ""
                ' The regular school name is read from the Nome column of the first row only, with
                ' "" passed to Try as the fallback; when there are no rows, the field stays an
                ' empty string.
                If listaConta.Rows.Count > 0 Then
                    escolaDescricao = listaConta.Rows(0).Try("Nome", "")
                End If
                Dim turmaRegular As String = mat.TurmaRegular
                Dim anoRegular As String = New NomeAnoEscolar(mat.Fk_AnoRegular).NomeAbreviadoParaTurma

                ' AnoLectivoCorrente and AnoLectivoSeguinte are built from the class's AnoLectivo:
                ' for a value N they read "N/N+1" and "N+1/N+2". The matricula's current class
                ' goes into TurmaAnterior. AnoAnterior is the level's abbreviated name converted
                ' by CursoArtisticoHelper.ConverteAnosGrau. NIFEE calls ToString on the guardian's
                ' Nif.
                formula = New Relatorios.Alunos.EA007AR.Formula With {
                       .Foto = foto,
                       .Comentario = data.Comentario,
                       .NumProcesso = aluno.NumeroProcesso.ToString,
                       .DistritoNaturalidade = naturalidade.Distrito,
                       .ConcelhoNaturalidade = naturalidade.Concelho,
                       .FreguesiaNaturalidade = naturalidade.Freguesia,
                       .ResidenciaAluno = aluno.Residencia,
                       .LocalidadeAluno = codPos.Localidade,
                       .AlunoNEE = mat.AlunoComNEE,
                       .TelefoneAluno = aluno.TELEFONE1,
                       .TelemovelAluno = aluno.Telemovel,
                       .EmailAluno = aluno.Email,
                       .NomeEE = dtoEe.Nome,
                       .ResidenciaEE = dtoEe.Residencia,
                       .LocalidadeEE = dtoEe.Localidade,
                       .TelefoneEE = dtoEe.Telefone,
                       .TelemovelEE = dtoEe.Telemovel,
                       .EmailEE = dtoEe.Email,
                       .NomeAluno = aluno.Nome,
                       .BoletimNoTitulo = data.BoletimNoTitulo,
                       .AnoLectivoCorrente = String.Join("/", turmaMatricula.AnoLectivo, turmaMatricula.AnoLectivo + 1),
                       .AnoLectivoSeguinte = String.Join("/", turmaMatricula.AnoLectivo + 1, turmaMatricula.AnoLectivo + 2),
                       .TituloObservacoes = data.TituloObservacoes,
                       .TextoRodape = data.TextoRodape,
                       .AnoAnterior = CursoArtisticoHelper.ConverteAnosGrau(designacao.NomeAbreviadoParaTurma),
                       .TurmaAnterior = turmaMatricula.Designacao,
                       .Id = data.Id,
                       .NIFEE = dtoEe.Nif.ToString,
                       .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                       .instrumento = _instrumentoDescricao,
                       .escolaRegular = escolaDescricao,
                       .TurmaRegular = turmaRegular,
                       .AnoRegular = anoRegular,
                       .Disciplinas = listaDisciplinas
                   }

                ' Each student gets a fresh report instance and formula, so no field carries over
                ' from one page to the next.
                rptBoletim.SetFormula(formula)
                resBook.AddPage(rptBoletim)
            Next

            ' Export runs once, after the loop, producing a single file with all pages in
            ' data.ContentType.
            Return resBook.Export(data.ContentType)
        End Function



        ''' <summary>
        ''' Request options; Print copies Comentario, BoletimNoTitulo, TituloObservacoes,
        ''' TextoRodape, Id and ApenasDadosDoAlunoEEncEdc into every page.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Public Property TurmaId As Int32
            ''' <summary>
            ''' Initialised to an empty list so Print can test Count without a null check; leaving
            ''' it empty selects the whole class.
            ''' </summary>
            Public Property AlunosId As List(Of Int32) = New List(Of Int32)()
            Public Property Comentario As String
            Public Property MostraMoral As Boolean      'se retirar a disciplina de Formação moral, por lei de religião ou Cidadania!
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloObservacoes As String
            Public Property TextoRodape As String
            Public Property MudarEscola As Boolean
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
        End Class

    End Class

End Namespace
